<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysApi" %>
<form id="form1" runat="server">
</form>
