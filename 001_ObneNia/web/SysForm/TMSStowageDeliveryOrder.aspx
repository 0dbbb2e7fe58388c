<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSStowageDeliveryOrder" %>
<form id="Form1" runat="server">
</form>
