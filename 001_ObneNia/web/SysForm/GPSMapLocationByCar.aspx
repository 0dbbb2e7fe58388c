<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.GPSMapLocationByCar" %>
<form id="Form1" runat="server">
</form>
