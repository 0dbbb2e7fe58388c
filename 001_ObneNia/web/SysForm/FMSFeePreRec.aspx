<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSFeePreRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtFeeObjectNo" runat="server" Width="300" />
<cc1:CtlDate id="dtFeeMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtFeeTypeNo" runat="server" Width="300" />
<cc1:CtlConst id="ctAccountType" runat="server" Width="300" />
<cc1:CtlMT id="mtFeeMakingPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctCreditDebitType" runat="server" Width="300" />
<cc1:CtlConst id="ctTaxRateType" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmUnitPrice" runat="server" Width="300" />
<cc1:CtlNumber id="nmUnit" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalFeeAmount" runat="server" Width="300" />
<cc1:CtlConst id="ctCurrencyType" runat="server" Width="300" />
<cc1:CtlNumber id="nmExchangeRate" runat="server" Width="300" />
<cc1:CtlText id="txtOrderFeeNote" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
