<%@ Page Language="C#" AutoEventWireup="true" Inherits="ObneNia.ScanOrderBill" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtOrderBillCode" runat="server" Width="300" />
<cc1:CtlDate id="dtShippingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlDate id="dtArriveDate" runat="server" Width="300" />
<cc1:CtlNumber id="nmTrkQtyCount" runat="server" Width="300" />
<cc1:CtlMT id="mtDeliveryCityNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDeliveryAreaNo" runat="server" Width="300" />
<cc1:CtlText id="txtDeliveryDestination" runat="server" Width="300" />
<cc1:CtlConst id="ctTransferResult" runat="server" Width="300" />
<cc1:CtlDate id="dtTrkResultDate" runat="server" Width="300" />
<cc1:CtlText id="txtTrkResultNote" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
<asp:HyperLink id="HyperLink1" runat="server" />
<asp:HyperLink id="HyperLink2" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
