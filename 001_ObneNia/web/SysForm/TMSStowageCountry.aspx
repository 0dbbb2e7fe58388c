<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSStowageCountry" %>
<form id="Form1" runat="server">
</form>
