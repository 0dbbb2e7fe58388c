<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSWMSInmainRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtInMainFlowNo" runat="server" Width="300" />
<cc1:CtlText id="txtOBLCode" runat="server" Width="300" />
<input type="button" id="BtnSel" runat="server" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtWareHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtLatestPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLatestDate" runat="server" Width="300" />
<cc1:CtlConst id="ctAirSeaType" runat="server" Width="300" />
<cc1:CtlConst id="ctImExType" runat="server" Width="300" />
<cc1:CtlConst id="ctFCLLCLFalg" runat="server" Width="300" />
<cc1:CtlConst id="ctInMainType" runat="server" Width="300" />
<cc1:CtlDate id="dtManifestDate" runat="server" Width="300" />
<cc1:CtlDate id="dtInMainDate" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalWt" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalVol" runat="server" Width="300" />
<cc1:CtlText id="txtMark" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlDate id="dtATADate" runat="server" Width="300" />
<cc1:CtlDate id="dtSuckerDate" runat="server" Width="300" />
<cc1:CtlText id="txtInMainNote" runat="server" Width="300" />
<cc1:CtlEditGrid id="CtlGridEdit1" runat="server" GridIdx="2453" Width="900" Height="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
