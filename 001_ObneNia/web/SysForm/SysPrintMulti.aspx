<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysPrintMulti" %>
<form id="Form1" runat="server">
</form>
