<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.DeclareCustomRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtPreEntryCode" runat="server" Width="300" />
<cc1:CtlText id="txtEntryCode" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtTradeCorpNo" runat="server" Width="300" />
<cc1:CtlText id="txtExPortNo" runat="server" Width="300" />
<cc1:CtlDate id="dtExportDate" runat="server" Width="300" />
<cc1:CtlDate id="dtOrderDate" runat="server" Width="300" />
<cc1:CtlMT id="mtOwnCorpNo" runat="server" Width="300" />
<cc1:CtlText id="txtTransNo" runat="server" Width="300" />
<cc1:CtlText id="txtVessleVoyage" runat="server" Width="300" />
<cc1:CtlText id="txtMBLCode" runat="server" Width="300" />
<cc1:CtlMT id="mtAgentNo" runat="server" Width="300" />
<cc1:CtlText id="txtCargoSource" runat="server" Width="300" />
<cc1:CtlText id="txtCutModeNo" runat="server" Width="300" />
<cc1:CtlText id="txtBackCode" runat="server" Width="300" />
<cc1:CtlMT id="mtTradeModeNo" runat="server" Width="300" />
<cc1:CtlText id="txtAgentName" runat="server" Width="300" />
<cc1:CtlText id="txtOwnCorpName" runat="server" Width="300" />
<cc1:CtlText id="txtTradeCorpName" runat="server" Width="300" />
<cc1:CtlText id="txtLicenseCode" runat="server" Width="300" />
<cc1:CtlConst id="ctPayWayNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmFrtFee" runat="server" Width="300" />
<cc1:CtlNumber id="nmOtherFee" runat="server" Width="300" />
<cc1:CtlText id="txtContractCode" runat="server" Width="300" />
<cc1:CtlNumber id="nmQuantity" runat="server" Width="300" />
<cc1:CtlMT id="mtPackageNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmGrossWt" runat="server" Width="300" />
<cc1:CtlText id="txtContainerCode" runat="server" Width="300" />
<cc1:CtlText id="txtAttDocument" runat="server" Width="300" />
<cc1:CtlConst id="ctFrtCurrNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmNetWt" runat="server" Width="300" />
<cc1:CtlNumber id="nmInsurFee" runat="server" Width="300" />
<cc1:CtlListView id="listview1" runat="server" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<cc1:CtlButton id="BtnPrint" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
