<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSStowageCityOrder" %>
<form id="Form1" runat="server">
</form>
