<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSTransportRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtTruckBillCode" runat="server" Width="300" />
<cc1:CtlConst id="ctStatusTruckFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctCargoType" runat="server" Width="300" />
<cc1:CtlConst id="ctTransportType" runat="server" Width="300" />
<cc1:CtlText id="txtMasterCode" runat="server" Width="300" />
<cc1:CtlText id="txtBLCode" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlConst id="ctAirSeaType" runat="server" Width="300" />
<cc1:CtlConst id="ctImExType" runat="server" Width="300" />
<cc1:CtlMT id="mtLatestPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLatestDate" runat="server" Width="300" />
<cc1:CtlMT id="mtTrkCustomerNo" runat="server" Width="300" />
<cc1:CtlText id="txtLoadingAddress" runat="server" Width="300" />
<cc1:CtlMT id="mtCusWearHouseNo" runat="server" Width="300" />
<cc1:CtlText id="txtSendingAddress" runat="server" Width="300" />
<cc1:CtlMT id="mtDisPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtDisDate" runat="server" Width="300" />
<cc1:CtlDate id="dtProcessFrmDate" runat="server" Width="300" />
<cc1:CtlDate id="dtProcessToDate" runat="server" Width="300" />
<cc1:CtlDate id="dtSendBegDate" runat="server" Width="300" />
<cc1:CtlDate id="dtActDepDate" runat="server" Width="300" />
<cc1:CtlNumber id="nmTrkQtyCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmCarQtyCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmBadQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmTrkWeightCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmTrkVolumnCount" runat="server" Width="300" />
<cc1:CtlConst id="ctOverFlag" runat="server" Width="300" />
<cc1:CtlText id="txtTrkLinkMan" runat="server" Width="300" />
<cc1:CtlText id="txtTrkTel" runat="server" Width="300" />
<cc1:CtlMT id="mtTrkOPNo" runat="server" Width="300" />
<cc1:CtlDate id="dtOverDate" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst7" runat="server" Width="300" />
<cc1:CtlText id="CtlText12" runat="server" Width="300" />
<cc1:CtlText id="txtTrkSendName" runat="server" Width="300" />
<cc1:CtlText id="txtWMSNote" runat="server" Width="300" />
<cc1:CtlText id="txtTrkResultDoc" runat="server" Width="300" />
<cc1:CtlText id="txtTruckNote" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
