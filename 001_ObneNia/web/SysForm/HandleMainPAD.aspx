<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleMainPAD" %>
<form id="Form2" runat="server">
</form>
