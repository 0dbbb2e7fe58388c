<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleMainIn" %>
<form id="Form2" runat="server">
</form>
