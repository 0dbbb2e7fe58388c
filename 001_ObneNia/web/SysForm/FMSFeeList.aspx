<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSFeeList" %>
<form id="Form1" runat="server">
<cc1:CtlListView id="Ctllistview1" runat="server" />
<cc1:CtlConst id="ctTotalProfit" runat="server" Width="300" />
<cc1:CtlConst id="ctIncomeRMB" runat="server" Width="300" />
<cc1:CtlConst id="ctCostRMB" runat="server" Width="300" />
<cc1:CtlConst id="ctProfitRMB" runat="server" Width="300" />
<cc1:CtlConst id="ctUSDExchangeRate" runat="server" Width="300" />
<cc1:CtlConst id="ctIncomeUSD" runat="server" Width="300" />
<cc1:CtlConst id="ctCostUSD" runat="server" Width="300" />
<cc1:CtlConst id="ctProfitUSD" runat="server" Width="300" />
<cc1:CtlDate id="dtOverDate" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
