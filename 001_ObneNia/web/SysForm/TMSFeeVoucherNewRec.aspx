<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSFeeVoucherNewRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtVoucherCode" runat="server" Width="300" />
<cc1:CtlConst id="ctVoucherType" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtSubVoucherCode" runat="server" Width="300" />
<cc1:CtlConst id="ctVoucherStatus" runat="server" Width="300" />
<cc1:CtlMT id="mtVoucherObjNo" runat="server" Width="300" />
<cc1:CtlMT id="mtVoucherBankNo" runat="server" Width="300" />
<cc1:CtlConst id="ctVCdtDbtType" runat="server" Width="300" />
<cc1:CtlNumber id="txtVInitFeeAmount" runat="server" Width="300" />
<cc1:CtlConst id="ctVInitCurrType" runat="server" Width="300" />
<cc1:CtlNumber id="nmUSDExchangRate" runat="server" Width="300" />
<cc1:CtlConst id="ctVoucherFinType" runat="server" Width="300" />
<cc1:CtlNumber id="nmVPayFeeAmount" runat="server" Width="300" />
<cc1:CtlConst id="ctVoucherBizType" runat="server" Width="300" />
<cc1:CtlNumber id="nmPrePayAmount1" runat="server" Width="300" />
<cc1:CtlNumber id="nmVOverFeeAmount" runat="server" Width="300" />
<cc1:CtlNumber id="nmVPayMakeAmount1" runat="server" Width="300" />
<cc1:CtlNumber id="txtVPayMakeCreditAmount1" runat="server" Width="300" />
<cc1:CtlNumber id="nmVBankFeeAmount" runat="server" Width="300" />
<cc1:CtlConst id="ctVBankFeeCurrType" runat="server" Width="300" />
<cc1:CtlDate id="dtVoucherDate" runat="server" Width="300" />
<cc1:CtlConst id="ctBalanceType" runat="server" Width="300" />
<cc1:CtlMT id="mtSessionNo" runat="server" Width="300" />
<cc1:CtlConst id="ctVTaxRate" runat="server" Width="300" />
<cc1:CtlText id="txtVoucherNote" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnOK" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
