<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleMainWP" %>
<form id="Form2" runat="server">
</form>
