<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSOrderFeeLoad" %>
<form id="Form1" runat="server">
</form>
