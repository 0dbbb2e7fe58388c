<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleOperate" %>
<form id="form1" runat="server">
</form>
