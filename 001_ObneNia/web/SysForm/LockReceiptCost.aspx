<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.LockReceiptCost" %>
<form id="form1" runat="server">
</form>
