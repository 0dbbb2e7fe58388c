<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysUserGroupControlSetRec" %>
<form id="form1" runat="server">
</form>
