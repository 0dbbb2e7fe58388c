<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ShpWithDetailMain" %>
<form id="Form1" runat="server">
</form>
