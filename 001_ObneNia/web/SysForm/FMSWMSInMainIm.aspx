<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSWMSInMainIm" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtInMainFlowNo" runat="server" Width="300" />
<cc1:CtlText id="txtHBillCode" runat="server" Width="300" />
<cc1:CtlText id="txtInItemCode" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtWareHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtLatestPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLatestDate" runat="server" Width="300" />
<cc1:CtlConst id="ctAirSeaType" runat="server" Width="300" />
<cc1:CtlConst id="ctImExType" runat="server" Width="300" />
<cc1:CtlConst id="ctFCLLCLFalg" runat="server" Width="300" />
<cc1:CtlConst id="ctInMainType" runat="server" Width="300" />
<cc1:CtlDate id="dtManifestDate" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemWT" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemVol" runat="server" Width="300" />
<cc1:CtlText id="txtLocationNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmPreQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmPreWT" runat="server" Width="300" />
<cc1:CtlNumber id="nmPreVol" runat="server" Width="300" />
<cc1:CtlConst id="ctInOutFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtInMainDate" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalWt" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalVol" runat="server" Width="300" />
<cc1:CtlMT id="mtPackageNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmBadQtyCount" runat="server" Width="300" />
<cc1:CtlDate id="dtATADate" runat="server" Width="300" />
<cc1:CtlText id="txtMark" runat="server" Width="300" />
<cc1:CtlText id="txtInMainNote" runat="server" Width="300" />
<cc1:CtlText id="txtWearHouseSize" runat="server" Width="300" />
<cc1:CtlText id="txtPackageNote" runat="server" Width="300" />
<cc1:CtlText id="txtBadQtyNote" runat="server" Width="300" />
<cc1:CtlText id="txtWHDescNote" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
