<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.GPSTestAmap" %>
<form id="Form1" runat="server">
</form>
