<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.OMSBokingRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtLSOrderCode" runat="server" Width="300" />
<cc1:CtlText id="txtPOSONo" runat="server" Width="300" />
<cc1:CtlMT id="mtOPDep1No" runat="server" Width="300" />
<cc1:CtlCheckList id="chkObjTypeIdx" runat="server" />
<cc1:CtlText id="txtShiprevotionNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtHOPNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlDate id="dtDeliveryDate" runat="server" Width="300" />
<cc1:CtlText id="txtShpAddress" runat="server" Width="300" />
<cc1:CtlMT id="mtContactor" runat="server" Width="300" />
<cc1:CtlText id="txtTel" runat="server" Width="300" />
<cc1:CtlText id="txtFax" runat="server" Width="300" />
<cc1:CtlText id="txtMail" runat="server" Width="300" />
<cc1:CtlMT id="mtAgentNo" runat="server" Width="300" />
<cc1:CtlConst id="ctLineFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctSuperFlag" runat="server" Width="300" />
<cc1:CtlMT id="mtContactor1" runat="server" Width="300" />
<cc1:CtlText id="txtTel1" runat="server" Width="300" />
<cc1:CtlText id="txtFax1" runat="server" Width="300" />
<cc1:CtlText id="txtMail1" runat="server" Width="300" />
<cc1:CtlMT id="mtActShipperNo" runat="server" Width="300" />
<cc1:CtlConst id="ctSupplyType" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerCode" runat="server" Width="300" />
<cc1:CtlMT id="mtContactor2" runat="server" Width="300" />
<cc1:CtlText id="txtTel2" runat="server" Width="300" />
<cc1:CtlText id="txtFax2" runat="server" Width="300" />
<cc1:CtlText id="txtMail2" runat="server" Width="300" />
<cc1:CtlConst id="ctAirSeaType" runat="server" Width="300" />
<cc1:CtlConst id="ctImExType" runat="server" Width="300" />
<cc1:CtlConst id="ctCargoType" runat="server" Width="300" />
<cc1:CtlCheckList id="chkRadomFile" runat="server" />
<cc1:CtlConst id="ctAsignType" runat="server" Width="300" />
<cc1:CtlConst id="ctArrCargoType" runat="server" Width="300" />
<cc1:CtlMT id="mtOPSessionNo" runat="server" Width="300" />
<cc1:CtlMT id="mtLodportNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMiddlePortNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDevportNo" runat="server" Width="300" />
<cc1:CtlDate id="dtETDDate" runat="server" Width="300" />
<cc1:CtlDate id="dtETADate" runat="server" Width="300" />
<cc1:CtlConst id="ctInsurance" runat="server" Width="300" />
<cc1:CtlNumber id="nmQtyCount" runat="server" Width="300" />
<cc1:CtlMT id="mtPackageNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmWeightCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmVolCount" runat="server" Width="300" />
<cc1:CtlMT id="mtLSOPNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSalesNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtOPDepNo" runat="server" Width="300" />
<cc1:CtlConst id="ctHBLPayType" runat="server" Width="300" />
<cc1:CtlConst id="ctTradeModeType" runat="server" Width="300" />
<cc1:CtlConst id="ctHMstPayModeType" runat="server" Width="300" />
<cc1:CtlText id="txtTepNote" runat="server" Width="300" />
<cc1:CtlConst id="ctRadomFileFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctCustomType" runat="server" Width="300" />
<cc1:CtlConst id="ctOverType" runat="server" Width="300" />
<cc1:CtlNumber id="nmSmallNum" runat="server" Width="300" />
<cc1:CtlConst id="ctFCLFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctOMSTransModeType" runat="server" Width="300" />
<cc1:CtlText id="txtAllContainerChar" runat="server" Width="300" />
<cc1:CtlText id="txtCustomsNote" runat="server" Width="300" />
<cc1:CtlText id="txtTrkNote" runat="server" Width="300" />
<cc1:CtlText id="txtWMSNote" runat="server" Width="300" />
<cc1:CtlText id="txtBookingNote" runat="server" Width="300" />
<cc1:CtlText id="txtOPNote" runat="server" Width="300" />
<cc1:CtlText id="txtPerSize" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnCopy" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
