<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSInvoiceRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtInvoiceCode" runat="server" Width="300" />
<cc1:CtlConst id="ctInvoiceType" runat="server" Width="300" />
<cc1:CtlConst id="ctStatusInvoiceType" runat="server" Width="300" />
<cc1:CtlMT id="mtLTPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLTDate" runat="server" Width="300" />
<cc1:CtlMT id="mtAccountObjectNo" runat="server" Width="300" />
<cc1:CtlText id="txtAccountCode" runat="server" Width="300" />
<cc1:CtlDate id="dtInvoiceDate" runat="server" Width="300" />
<cc1:CtlText id="txtObjectName" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlText id="txtInvoSales" runat="server" Width="300" />
<cc1:CtlConst id="ctCreditDebitType" runat="server" Width="300" />
<cc1:CtlConst id="ctCurrencyType" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalFeeAmount" runat="server" Width="300" />
<cc1:CtlText id="txtDRCode" runat="server" Width="300" />
<cc1:CtlText id="txtVessleName" runat="server" Width="300" />
<cc1:CtlText id="txtVoyage" runat="server" Width="300" />
<cc1:CtlDate id="dtVoyageDate" runat="server" Width="300" />
<cc1:CtlText id="txtJOBNO" runat="server" Width="300" />
<cc1:CtlText id="txtInvoiceNote" runat="server" Width="300" />
<cc1:CtlText id="txtLoadingPortName" runat="server" Width="300" />
<cc1:CtlText id="txtDeliveryPortName" runat="server" Width="300" />
<cc1:CtlConst id="ctTaxRate" runat="server" Width="300" />
<cc1:CtlNumber id="nmOverFeeAmount" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
