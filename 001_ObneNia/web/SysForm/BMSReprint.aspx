<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.BMSReprint" %>
<head id="Head1" runat="server"></head>
<form id="form1" runat="server">
</form>
