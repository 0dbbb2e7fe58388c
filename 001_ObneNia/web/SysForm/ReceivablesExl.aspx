<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ReceivablesExl" %>
<form id="form1" runat="server">
</form>
