<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSOpenFinvoucher" %>
<form id="Form1" runat="server">
</form>
