<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FeeShared" %>
<form id="Form1" runat="server">
</form>
