<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.GPSTestAmap1" %>
<form id="Form1" runat="server">
</form>
