<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.BMSCancellation" %>
<form id="form1" runat="server">
</form>
