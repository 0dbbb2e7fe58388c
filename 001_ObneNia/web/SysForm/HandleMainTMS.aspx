<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleMainTMS" %>
<form id="Form2" runat="server">
</form>
