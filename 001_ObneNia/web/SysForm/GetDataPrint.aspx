<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.GetDataPrint" %>
<form id="Form1" runat="server">
</form>
