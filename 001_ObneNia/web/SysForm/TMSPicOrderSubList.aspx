<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSPicOrderSubList" %>
<form id="Form1" runat="server">
</form>
