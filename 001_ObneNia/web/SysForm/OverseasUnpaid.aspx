<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.OverseasUnpaid" %>
<form id="form1" runat="server">
</form>
