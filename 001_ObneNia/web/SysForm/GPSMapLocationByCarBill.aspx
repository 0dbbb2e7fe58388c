<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.GPSMapLocationByCarBill" %>
<form id="Form1" runat="server">
</form>
