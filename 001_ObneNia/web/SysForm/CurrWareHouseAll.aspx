<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.CurrWareHouseAll" %>
<form id="Form1" runat="server">
</form>
