<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTTsInputFee" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctFeeObjectType" runat="server" Width="300" />
<cc1:CtlMT id="mtDefObjectNo" runat="server" Width="300" />
<cc1:CtlConst id="ctInputFeeType" runat="server" Width="300" />
<cc1:CtlMT id="mtFeeTypeNo" runat="server" Width="300" />
<cc1:CtlConst id="ctCurrencyType" runat="server" Width="300" />
<cc1:CtlConst id="ctCarType" runat="server" Width="300" />
<cc1:CtlNumber id="nmUnitPrice" runat="server" Width="300" />
<cc1:CtlConst id="ctUnitType" runat="server" Width="300" />
<cc1:CtlConst id="ctAccountType" runat="server" Width="300" />
<cc1:CtlNumber id="nmUnitPriceCC" runat="server" Width="300" />
<cc1:CtlConst id="ctCreditDebitType" runat="server" Width="300" />
<cc1:CtlConst id="ctTaxAmount" runat="server" Width="300" />
<cc1:CtlNumber id="nmStkFromDayCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmStkToDayCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmDiscount" runat="server" Width="300" />
<cc1:CtlNumber id="nmMinFee" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<cc1:CtlConst id="ctUnitType1" runat="server" Width="300" />
<cc1:CtlConst id="ctFeePayType" runat="server" Width="300" />
<cc1:CtlText id="txtFeeRule" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
