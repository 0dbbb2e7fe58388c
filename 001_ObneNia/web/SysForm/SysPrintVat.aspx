<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysPrintVat" %>
<form id="Form1" runat="server">
</form>
