<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.PG_WMS_OP" %>
<form id="Form1" runat="server">
</form>
