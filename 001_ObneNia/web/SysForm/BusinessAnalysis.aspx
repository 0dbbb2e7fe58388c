<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.BusinessAnalysis" %>
<form id="form1" runat="server">
</form>
