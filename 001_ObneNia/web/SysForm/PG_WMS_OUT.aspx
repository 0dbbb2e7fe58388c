<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.PG_WMS_OUT" %>
<form id="Form1" runat="server">
</form>
