<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.PG_WMS_QRY" %>
<form id="Form1" runat="server">
</form>
