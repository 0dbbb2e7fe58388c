<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSStowageCountryOrder" %>
<form id="Form1" runat="server">
</form>
