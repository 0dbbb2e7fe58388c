<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.B2CScanCheck" %>
<head id="Head1" runat="server"></head>
<form id="Form1" runat="server">
</form>
