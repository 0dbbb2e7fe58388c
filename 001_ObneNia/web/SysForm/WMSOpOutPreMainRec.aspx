<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOpOutPreMainRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtBarCode" runat="server" Width="300" />
<asp:ImageButton id="ImgBtnSearch" runat="server" />
<cc1:CtlText id="txtOutPreMainFlowNo" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreMainCode" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerCode" runat="server" Width="300" />
<cc1:CtlText id="txtTransportCode" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreMainOrder" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreBarCode" runat="server" Width="300" />
<cc1:CtlMT id="mtOutPrePersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreMainTime" runat="server" Width="300" />
<cc1:CtlDate id="dtOrderOutDate" runat="server" Width="300" />
<cc1:CtlMT id="mtPreOutCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDeparmentNo" runat="server" Width="300" />
<cc1:CtlConst id="ctOutPreMainStatus" runat="server" Width="300" />
<cc1:CtlConst id="ctOutPreMainType" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerContactor" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerTel" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerFax" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerEmail" runat="server" Width="300" />
<cc1:CtlMT id="mtPreBuyerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtOutWareHouseNo" runat="server" Width="300" />
<cc1:CtlText id="txtPreBuyerName" runat="server" Width="300" />
<cc1:CtlMT id="mtVenderContactor" runat="server" Width="300" />
<cc1:CtlText id="txtVenderContactorName" runat="server" Width="300" />
<cc1:CtlText id="txtVenderTel" runat="server" Width="300" />
<cc1:CtlText id="txtVenderFax" runat="server" Width="300" />
<cc1:CtlText id="txtVenderEmail" runat="server" Width="300" />
<cc1:CtlMT id="mtBuyAgentNo" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreContractCode" runat="server" Width="300" />
<cc1:CtlText id="txtBuyAgentContactorName" runat="server" Width="300" />
<cc1:CtlText id="txtBuyAgentTel" runat="server" Width="300" />
<cc1:CtlText id="txtBuyAgentName" runat="server" Width="300" />
<cc1:CtlText id="txtTruckCompanyName" runat="server" Width="300" />
<cc1:CtlMT id="mtBuyAgentContactor" runat="server" Width="300" />
<cc1:CtlText id="txtBuyAgentFax" runat="server" Width="300" />
<cc1:CtlText id="txtBuyAgentEmail" runat="server" Width="300" />
<cc1:CtlText id="txtPreSendAddr" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPreMainPkgQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPreMainQuantity" runat="server" Width="300" />
<cc1:CtlDate id="dtOutPreMainDate" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreMainNote" runat="server" Width="300" />
<asp:GridView id="grdMessage" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
