<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSPayTaxesExl" %>
<form id="form1" runat="server">
</form>
