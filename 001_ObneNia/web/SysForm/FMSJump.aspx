<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSJump" %>
<form id="Form1" runat="server">
</form>
