<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSStowageDelivery" %>
<form id="Form1" runat="server">
</form>
