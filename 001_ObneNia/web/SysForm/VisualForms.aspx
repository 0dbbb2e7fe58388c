<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.VisualForms" %>
<form id="Form1" runat="server">
</form>
