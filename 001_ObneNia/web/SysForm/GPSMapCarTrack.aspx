<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.GPSMapCarTrack" %>
<form id="Form1" runat="server">
</form>
