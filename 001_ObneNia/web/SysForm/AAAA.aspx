<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.AAAA" %>
<form id="form1" runat="server">
</form>
