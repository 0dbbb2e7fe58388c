<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysPrint" %>
<form id="Form1" runat="server">
</form>
