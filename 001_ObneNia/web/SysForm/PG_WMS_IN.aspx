<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.PG_WMS_IN" %>
<form id="Form1" runat="server">
</form>
