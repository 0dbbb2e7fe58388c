<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.Board" %>
<form id="Form1" runat="server">
</form>
