<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ScanHBill" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtOrderBillCode" runat="server" Width="300" />
<cc1:CtlDate id="dtShippingDate" runat="server" Width="300" />
<cc1:CtlText id="txtVessleName" runat="server" Width="300" />
<cc1:CtlText id="txtVoyage" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerContactor" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerTel" runat="server" Width="300" />
<asp:HyperLink id="HyperLink1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
