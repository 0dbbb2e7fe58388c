<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSFeeInvoiceRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtAccountCode" runat="server" Width="300" />
<cc1:CtlConst id="ctAccountType" runat="server" Width="300" />
<cc1:CtlConst id="ctStatusInvoiceType" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtAccountObjectNo" runat="server" Width="300" />
<cc1:CtlText id="txtInvoiceCode" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlMT id="mtTitleObjectNo" runat="server" Width="300" />
<cc1:CtlText id="txtCheckCode" runat="server" Width="300" />
<cc1:CtlText id="txtSubAccountCode" runat="server" Width="300" />
<cc1:CtlText id="txtObjectName" runat="server" Width="300" />
<cc1:CtlText id="txtCallCode" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalFeeAmount" runat="server" Width="300" />
<cc1:CtlConst id="ctCreditDebitType" runat="server" Width="300" />
<cc1:CtlConst id="ctTaxRate" runat="server" Width="300" />
<cc1:CtlText id="txtVATTypeName" runat="server" Width="300" />
<cc1:CtlNumber id="nmOverFeeAmount" runat="server" Width="300" />
<cc1:CtlConst id="ctCurrencyType" runat="server" Width="300" />
<cc1:CtlConst id="ctAccountPayType" runat="server" Width="300" />
<cc1:CtlMT id="mtSalesNo" runat="server" Width="300" />
<cc1:CtlText id="txtTaxCode" runat="server" Width="300" />
<cc1:CtlText id="txtEmail3" runat="server" Width="300" />
<cc1:CtlText id="txtMBLCode" runat="server" Width="300" />
<cc1:CtlText id="txtRMBBankCode" runat="server" Width="300" />
<cc1:CtlText id="txtRMBBankName" runat="server" Width="300" />
<cc1:CtlText id="txtInvoHBLCode" runat="server" Width="300" />
<cc1:CtlText id="txtVessleName" runat="server" Width="300" />
<cc1:CtlText id="txtVoyage" runat="server" Width="300" />
<cc1:CtlDate id="dtShippingDate" runat="server" Width="300" />
<cc1:CtlText id="txtAllContainerChar" runat="server" Width="300" />
<cc1:CtlText id="txtCargoNameC" runat="server" Width="300" />
<cc1:CtlText id="txtLoadingPortName" runat="server" Width="300" />
<cc1:CtlText id="txtDeliveryPortName" runat="server" Width="300" />
<cc1:CtlNumber id="nmQuantityCount" runat="server" Width="300" />
<cc1:CtlText id="txtPackage" runat="server" Width="300" />
<cc1:CtlNumber id="nmWeightCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmVolumnCount" runat="server" Width="300" />
<cc1:CtlText id="txtInvoiceNote" runat="server" Width="300" />
<cc1:CtlText id="txtVATNote" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
