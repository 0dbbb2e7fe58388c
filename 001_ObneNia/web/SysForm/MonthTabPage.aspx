<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MonthTabPage" %>
<form id="Form1" runat="server">
</form>
