<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ShpFrame" %>
<form id="Form1" runat="server">
</form>
