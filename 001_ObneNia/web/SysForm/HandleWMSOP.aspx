<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleWMSOP" %>
<form id="Form1" runat="server">
</form>
