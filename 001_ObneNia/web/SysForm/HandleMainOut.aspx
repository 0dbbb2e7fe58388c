<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleMainOut" %>
<form id="Form2" runat="server">
</form>
