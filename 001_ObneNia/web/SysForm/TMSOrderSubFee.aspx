<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSOrderSubFee" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtFeeObjectNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlMT id="mtFeeTypeNo" runat="server" Width="300" />
<cc1:CtlConst id="ctCreditDebitType" runat="server" Width="300" />
<cc1:CtlConst id="ctCurrencyType" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlConst id="ctFeePayType" runat="server" Width="300" />
<cc1:CtlNumber id="nmUnitPrice" runat="server" Width="300" />
<cc1:CtlConst id="ctInitCurrType" runat="server" Width="300" />
<cc1:CtlNumber id="nmUnit" runat="server" Width="300" />
<cc1:CtlNumber id="nmInitAmount" runat="server" Width="300" />
<cc1:CtlNumber id="nmFeeAmount" runat="server" Width="300" />
<cc1:CtlNumber id="nmExchangeRate" runat="server" Width="300" />
<cc1:CtlConst id="ctAccountType" runat="server" Width="300" />
<cc1:CtlConst id="ctTaxAmount" runat="server" Width="300" />
<cc1:CtlConst id="CtUnitType" runat="server" Width="300" />
<cc1:CtlText id="txtFeeNote" runat="server" Width="300" />
<cc1:CtlText id="txtPrintFeeName" runat="server" Width="300" />
<cc1:CtlNumber id="nmPrintAmount" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnNew1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
