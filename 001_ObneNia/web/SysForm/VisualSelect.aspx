<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.VisualSelect" %>
<form id="Form1" runat="server">
</form>
