<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleMainWMS" %>
<form id="Form2" runat="server">
</form>
