<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.OMSLogiOrderRecNew" %>
<form id="form1" runat="server">
</form>
