<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.GPSMapFrameGPSHis" %>
<form id="Form1" runat="server">
</form>
