<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.BoardBMS" %>
<form id="Form1" runat="server">
</form>
