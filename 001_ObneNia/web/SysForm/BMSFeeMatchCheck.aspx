<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.BMSFeeMatchCheck" %>
<form id="Form1" runat="server">
</form>
