<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.VisualWMSOp" %>
<form id="Form1" runat="server">
</form>
