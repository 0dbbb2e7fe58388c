<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysAllOperate" %>
<form id="form1" runat="server">
</form>
