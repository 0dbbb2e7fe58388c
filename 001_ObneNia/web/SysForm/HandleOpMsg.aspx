<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleOpMsg" %>
<form id="form1" runat="server">
</form>
