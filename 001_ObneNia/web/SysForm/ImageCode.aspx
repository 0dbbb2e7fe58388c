<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ImageCode" %>
<form id="form1" runat="server">
</form>
