<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.VisualLocation" %>
<form id="form1" runat="server">
</form>
