<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.Test_M" %>
<form id="Form1" runat="server">
</form>
