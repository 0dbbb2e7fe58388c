<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSMBLSI" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtOrderBillCode" runat="server" Width="300" />
<cc1:CtlText id="txtDRCode" runat="server" Width="300" />
<cc1:CtlConst id="cWholePartType" runat="server" Width="300" />
<cc1:CtlMT id="mtLatestPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLatestDate" runat="server" Width="300" />
<cc1:CtlConst id="cAirSeaType" runat="server" Width="300" />
<cc1:CtlConst id="cImExType" runat="server" Width="300" />
<cc1:CtlText id="txtMBLNote" runat="server" Width="300" />
<cc1:CtlMT id="mtOPDepNo" runat="server" Width="300" />
<cc1:CtlMT id="mtOpNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtLoadingPortNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMiddlePortNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMiddlePort1No" runat="server" Width="300" />
<cc1:CtlMT id="mtMiddlePort2No" runat="server" Width="300" />
<cc1:CtlMT id="mtDeliveryPortNo" runat="server" Width="300" />
<cc1:CtlMT id="mtVessleNo" runat="server" Width="300" />
<cc1:CtlText id="txtVessleName" runat="server" Width="300" />
<cc1:CtlMT id="mtCarrierNo" runat="server" Width="300" />
<cc1:CtlDate id="dtShippingDate" runat="server" Width="300" />
<cc1:CtlDate id="dtArriveDate" runat="server" Width="300" />
<cc1:CtlDate id="dtATDDate" runat="server" Width="300" />
<cc1:CtlDate id="dtATADate" runat="server" Width="300" />
<cc1:CtlConst id="cSingleType" runat="server" Width="300" />
<cc1:CtlConst id="ctTransModeType" runat="server" Width="300" />
<cc1:CtlConst id="cFCLFlag" runat="server" Width="300" />
<cc1:CtlConst id="cMstPayModeType" runat="server" Width="300" />
<cc1:CtlNumber id="nmPreQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmPreWT" runat="server" Width="300" />
<cc1:CtlNumber id="nmPreVol" runat="server" Width="300" />
<cc1:CtlNumber id="nmPreFeeWeightCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmSubQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmSubWT" runat="server" Width="300" />
<cc1:CtlNumber id="nmSubVol" runat="server" Width="300" />
<cc1:CtlMT id="mtPackageNo" runat="server" Width="300" />
<cc1:CtlText id="txtTurnoffNo" runat="server" Width="300" />
<cc1:CtlText id="txtAllContainerChar" runat="server" Width="300" />
<cc1:CtlMT id="mtBookingAgentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtAgentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtShipperNo" runat="server" Width="300" />
<cc1:CtlMT id="mtConsigneeNo" runat="server" Width="300" />
<cc1:CtlText id="txtShipper" runat="server" Width="300" />
<cc1:CtlText id="txtConsignee" runat="server" Width="300" />
<cc1:CtlMT id="mtNotifierNo" runat="server" Width="300" />
<cc1:CtlText id="txtOBLFeeNote" runat="server" Width="300" />
<cc1:CtlText id="txtNotifier" runat="server" Width="300" />
<cc1:CtlText id="txtCargoName" runat="server" Width="300" />
<cc1:CtlText id="txtMark" runat="server" Width="300" />
<cc1:CtlMT id="mtWearHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnCopy" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
