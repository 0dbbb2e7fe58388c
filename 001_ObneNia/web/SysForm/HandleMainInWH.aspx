<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleMainInWH" %>
<form id="Form2" runat="server">
</form>
