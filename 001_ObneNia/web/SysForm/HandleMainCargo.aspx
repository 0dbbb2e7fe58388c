<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleMainCargo" %>
<form id="Form2" runat="server">
</form>
