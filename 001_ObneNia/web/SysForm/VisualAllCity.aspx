<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.VisualAllCity" %>
<form id="Form1" runat="server">
</form>
