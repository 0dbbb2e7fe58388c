<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSInPreMainRecNew" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtInPreMainFlowNo" runat="server" Width="300" />
<cc1:CtlText id="txtInPreMainCode" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerCode" runat="server" Width="300" />
<cc1:CtlText id="txtTransportCode" runat="server" Width="300" />
<cc1:CtlText id="txtInPreMainOrder" runat="server" Width="300" />
<cc1:CtlText id="txtInPreBarCode" runat="server" Width="300" />
<cc1:CtlText id="txtInvoiceCode" runat="server" Width="300" />
<cc1:CtlMT id="mtInFeeGrpNo" runat="server" Width="300" />
<cc1:CtlMT id="mtInPreCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlConst id="ctInPreMainType" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerContactor" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerTel" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerFax" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerEmail" runat="server" Width="300" />
<cc1:CtlMT id="mtPreVenderNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtPreVenderName" runat="server" Width="300" />
<cc1:CtlMT id="mtWareHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtVenderContactor" runat="server" Width="300" />
<cc1:CtlText id="txtVenderContactorName" runat="server" Width="300" />
<cc1:CtlText id="txtVenderTel" runat="server" Width="300" />
<cc1:CtlText id="txtVenderFax" runat="server" Width="300" />
<cc1:CtlText id="txtVenderEmail" runat="server" Width="300" />
<cc1:CtlMT id="mtBuyAgentNo" runat="server" Width="300" />
<cc1:CtlText id="txtInPreContractCode" runat="server" Width="300" />
<cc1:CtlDate id="dtOrderInDate" runat="server" Width="300" />
<cc1:CtlText id="txtInPreMainDriveName" runat="server" Width="300" />
<cc1:CtlText id="txtInPreMainDriveTel" runat="server" Width="300" />
<cc1:CtlText id="txtBuyAgentName" runat="server" Width="300" />
<cc1:CtlText id="txtTruckCompanyName" runat="server" Width="300" />
<cc1:CtlMT id="mtBuyAgentContactor" runat="server" Width="300" />
<cc1:CtlText id="txtBuyAgentContactorName" runat="server" Width="300" />
<cc1:CtlText id="txtBuyAgentTel" runat="server" Width="300" />
<cc1:CtlText id="txtBuyAgentFax" runat="server" Width="300" />
<cc1:CtlText id="txtBuyAgentEmail" runat="server" Width="300" />
<cc1:CtlText id="txtInPreMainNote" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreMainQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreMainPkgQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreMainWT" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreMainVol" runat="server" Width="300" />
<cc1:CtlText id="txtInPreMainCarNum" runat="server" Width="300" />
<cc1:CtlNumber id="txtInPreMainFeeWT" runat="server" Width="300" />
<cc1:CtlConst id="ctInFeePayType" runat="server" Width="300" />
<cc1:CtlConst id="ctInPreMainCarType" runat="server" Width="300" />
<cc1:CtlMT id="mtInCostGrpNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreMainPalletCount" runat="server" Width="300" />
<cc1:CtlText id="txtInPreMainPOCode" runat="server" Width="300" />
<cc1:CtlEditGrid id="CtlGridEdit1" runat="server" GridIdx="2401" Width="900" Height="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
