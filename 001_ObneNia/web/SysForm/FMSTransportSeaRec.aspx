<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSTransportSeaRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtTruckBillCode" runat="server" Width="300" />
<cc1:CtlText id="txtMasterCode" runat="server" Width="300" />
<cc1:CtlConst id="ctStatusTruckFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctCargoType" runat="server" Width="300" />
<cc1:CtlConst id="ctTransportType" runat="server" Width="300" />
<cc1:CtlConst id="ctTruckCarType" runat="server" Width="300" />
<cc1:CtlMT id="mtRetCompanyNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlText id="txtDRcode" runat="server" Width="300" />
<cc1:CtlText id="txtCusBLCode" runat="server" Width="300" />
<cc1:CtlMT id="mtLatestPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLatestDate" runat="server" Width="300" />
<cc1:CtlText id="txtBLCode" runat="server" Width="300" />
<cc1:CtlConst id="ctAirSeaType" runat="server" Width="300" />
<cc1:CtlConst id="ctImExType" runat="server" Width="300" />
<cc1:CtlMT id="mtTruckCompanyNo" runat="server" Width="300" />
<cc1:CtlMT id="mtTrkCustomerNo" runat="server" Width="300" />
<cc1:CtlText id="txtTruckCode" runat="server" Width="300" />
<cc1:CtlText id="txtTruckDriverName" runat="server" Width="300" />
<cc1:CtlText id="txtTruckCompanyTel" runat="server" Width="300" />
<cc1:CtlText id="txtTruckCompanyFax" runat="server" Width="300" />
<cc1:CtlText id="txtTruckCompanyEmail" runat="server" Width="300" />
<cc1:CtlText id="txtGettingAddress" runat="server" Width="300" />
<cc1:CtlText id="txtSendingAddress" runat="server" Width="300" />
<cc1:CtlMT id="mtLoadCompanyNo" runat="server" Width="300" />
<cc1:CtlText id="txtTrkLinkMan" runat="server" Width="300" />
<cc1:CtlText id="txtTrkTel" runat="server" Width="300" />
<cc1:CtlDate id="dtProcessFrmDate" runat="server" Width="300" />
<cc1:CtlDate id="dtProcessToDate" runat="server" Width="300" />
<cc1:CtlDate id="dtTrkResultDate" runat="server" Width="300" />
<cc1:CtlConst id="ctUnloadingType" runat="server" Width="300" />
<cc1:CtlText id="txtAllContainerChar" runat="server" Width="300" />
<cc1:CtlNumber id="nmTrkWeightCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmTrkQtyCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmTrkVolumnCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmOilCount" runat="server" Width="300" />
<cc1:CtlText id="txtCargoAddress" runat="server" Width="300" />
<cc1:CtlText id="txtTruckNote" runat="server" Width="300" />
<cc1:CtlText id="txtLoadingAddress" runat="server" Width="300" />
<cc1:CtlText id="txtLinkTel2" runat="server" Width="300" />
<cc1:CtlText id="txtLinkFax2" runat="server" Width="300" />
<cc1:CtlText id="txtReturnAddress" runat="server" Width="300" />
<cc1:CtlText id="txtLinkMail2" runat="server" Width="300" />
<cc1:CtlMT id="mtSendCompanyNo" runat="server" Width="300" />
<cc1:CtlMT id="mtReturnCompanyNo" runat="server" Width="300" />
<cc1:CtlMT id="mtLinkManNo3" runat="server" Width="300" />
<cc1:CtlText id="txtLinkTel3" runat="server" Width="300" />
<cc1:CtlText id="txtLinkFax3" runat="server" Width="300" />
<cc1:CtlText id="txtLinkMail3" runat="server" Width="300" />
<cc1:CtlMT id="mtDisPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtDisDate" runat="server" Width="300" />
<cc1:CtlDate id="dtLoadBegDate" runat="server" Width="300" />
<cc1:CtlDate id="dtActDepDate" runat="server" Width="300" />
<cc1:CtlConst id="ctOverFlag" runat="server" Width="300" />
<cc1:CtlMT id="mtTrkOPNo" runat="server" Width="300" />
<cc1:CtlDate id="dtOverDate" runat="server" Width="300" />
<cc1:CtlText id="txtTrkSendName" runat="server" Width="300" />
<cc1:CtlText id="CtlText28" runat="server" Width="300" />
<cc1:CtlText id="txtTrkResultDoc" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnPrint" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
