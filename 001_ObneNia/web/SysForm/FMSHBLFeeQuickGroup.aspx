<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSHBLFeeQuickGroup" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtFeeGroupNo" runat="server" Width="300" />
<cc1:CtlGridEdit id="CtlGridEdit1" runat="server" GridIdx="2006" NewRowCount="5" />
<cc1:CtlNumber id="nmIncomeRMB" runat="server" Width="300" />
<cc1:CtlNumber id="nmCostRMB" runat="server" Width="300" />
<cc1:CtlNumber id="nmRMBProfit" runat="server" Width="300" />
<cc1:CtlNumber id="nmIncomeUSD" runat="server" Width="300" />
<cc1:CtlNumber id="nmCostUSD" runat="server" Width="300" />
<cc1:CtlNumber id="nmUSDProfit" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
