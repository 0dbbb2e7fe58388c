<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysAction" %>
<form id="Form1" runat="server">
</form>
