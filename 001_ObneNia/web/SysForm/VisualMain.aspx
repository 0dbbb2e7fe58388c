<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.VisualMain" %>
<form id="Form1" runat="server">
</form>
