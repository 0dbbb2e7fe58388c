<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSJXCOurPreMainRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtOutPreMainFlowNo" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerCode" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreMainCode" runat="server" Width="300" />
<cc1:CtlMT id="mtPreOutCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtPreOutCustomerNo1" runat="server" Width="300" />
<cc1:CtlMT id="mtPreBuyerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtOutWareHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerContactor" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerTel" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerFax" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerEmail" runat="server" Width="300" />
<cc1:CtlConst id="ctOutPreMainType" runat="server" Width="300" />
<cc1:CtlDate id="dtOutPreMainDate" runat="server" Width="300" />
<cc1:CtlMT id="mtOutPrePersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPreMainQuantity" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPreMainAmount" runat="server" Width="300" />
<cc1:CtlMT id="mtDeparmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreMainNote" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
