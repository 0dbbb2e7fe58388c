<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTFeeGroupWMS" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtMainNo" runat="server" Width="300" />
<cc1:CtlText id="txtSubNo" runat="server" Width="300" />
<cc1:CtlDate id="dtBeginDate" runat="server" Width="300" />
<cc1:CtlDate id="dtOverDate" runat="server" Width="300" />
<cc1:CtlConst id="ctSubLevel" runat="server" Width="300" />
<cc1:CtlText id="txtMainName" runat="server" Width="300" />
<cc1:CtlText id="txtSubName" runat="server" Width="300" />
<cc1:CtlConst id="ctFeeGroupType" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSectionNo" runat="server" Width="300" />
<cc1:CtlMT id="mtAgentNo" runat="server" Width="300" />
<cc1:CtlConst id="ctInnerType" runat="server" Width="300" />
<cc1:CtlNumber id="nmSubLevel" runat="server" Width="300" />
<cc1:CtlConst id="ctAirSeaType" runat="server" Width="300" />
<cc1:CtlConst id="ctImExType" runat="server" Width="300" />
<cc1:CtlMT id="mtLinerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDeliveryPortNo" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlConst id="ctCreditDebitType" runat="server" Width="300" />
<cc1:CtlConst id="ctCurrencyType" runat="server" Width="300" />
<cc1:CtlConst id="ctFeeGroupObjType" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<cc1:CtlMT id="mtClassNo" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
