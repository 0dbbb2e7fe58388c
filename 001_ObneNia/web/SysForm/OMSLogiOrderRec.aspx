<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.OMSLogiOrderRec" %>
<form id="Form1" runat="server">
<asp:CustomValidator id="CustomValidator2" runat="server" />
<cc1:CtlText id="txtWWLNO" runat="server" Width="300" />
<cc1:CtlText id="txtPONO" runat="server" Width="300" />
<cc1:CtlText id="txtShipmentNO" runat="server" Width="300" />
<input type="checkbox" id="CheckdtRecBillDate" runat="server" />
<cc1:CtlDate id="dtRecBillDate" runat="server" Width="300" />
<cc1:CtlMT id="mtPLTCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtPLTForwarderNo" runat="server" Width="300" />
<cc1:CtlMT id="mtPLTWareHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtPLTCustomNo" runat="server" Width="300" />
<cc1:CtlMT id="mtPLTTruckNo" runat="server" Width="300" />
<cc1:CtlDate id="CtlDateETD" runat="server" Width="300" />
<cc1:CtlDate id="CtlDateETA" runat="server" Width="300" />
<cc1:CtlConst id="ctAirSeaType" runat="server" Width="300" />
<cc1:CtlConst id="ctImExType" runat="server" Width="300" />
<cc1:CtlConst id="ctBLType" runat="server" Width="300" />
<cc1:CtlConst id="ctShipmentModelType" runat="server" Width="300" />
<cc1:CtlMT id="MTCarrierNO" runat="server" Width="300" />
<cc1:CtlMT id="mtCarrier" runat="server" Width="300" />
<cc1:CtlText id="txtCarrierNumber" runat="server" Width="300" />
<cc1:CtlConst id="ctRGType" runat="server" Width="300" />
<cc1:CtlMT id="mtPOL" runat="server" Width="300" />
<cc1:CtlMT id="mtPOD" runat="server" Width="300" />
<cc1:CtlDate id="dtRETD" runat="server" Width="300" />
<cc1:CtlDate id="dtRETA" runat="server" Width="300" />
<cc1:CtlText id="txtPOLName" runat="server" Width="300" />
<cc1:CtlText id="txtPODName" runat="server" Width="300" />
<cc1:CtlConst id="ctIncotermType" runat="server" Width="300" />
<cc1:CtlConst id="ctCusSpType" runat="server" Width="300" />
<cc1:CtlConst id="ctComodityType" runat="server" Width="300" />
<cc1:CtlText id="txtDGClassfication" runat="server" Width="300" />
<cc1:CtlText id="txtUNCode" runat="server" Width="300" />
<input type="checkbox" id="CheckdtCOONO" runat="server" />
<cc1:CtlDate id="dtCOONO" runat="server" Width="300" />
<cc1:CtlNumber id="nmGW" runat="server" Width="300" />
<cc1:CtlNumber id="nmNW" runat="server" Width="300" />
<cc1:CtlNumber id="nmVolume" runat="server" Width="300" />
<cc1:CtlDate id="dtCargoReadyDate" runat="server" Width="300" />
<cc1:CtlText id="txtContainerType" runat="server" Width="300" />
<cc1:CtlText id="txtTempConNote" runat="server" Width="300" />
<cc1:CtlDate id="dtReceiveBKGDate" runat="server" Width="300" />
<input type="checkbox" id="CheckdtInPutData" runat="server" />
<cc1:CtlDate id="dtInPutData" runat="server" Width="300" />
<cc1:CtlText id="txtFATName" runat="server" Width="300" />
<cc1:CtlText id="txtFATDutyCode" runat="server" Width="300" />
<cc1:CtlText id="txtOriCountryName" runat="server" Width="300" />
<cc1:CtlText id="txtOutCountryName" runat="server" Width="300" />
<cc1:CtlMT id="mtSalesNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlMT id="mtOPNo" runat="server" Width="300" />
<cc1:CtlCheckList id="chkShipmentType" runat="server" />
<cc1:CtlText id="txtShprNo" runat="server" Width="300" />
<cc1:CtlText id="txtZCReMark" runat="server" Width="300" />
<cc1:CtlText id="txtConsiGneeNo" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<%= PLTCustomerNos %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
