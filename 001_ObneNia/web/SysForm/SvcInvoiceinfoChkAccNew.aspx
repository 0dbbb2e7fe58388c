<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SvcInvoiceinfoChkAccNew" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctInvoiceType" runat="server" Width="300" />
<cc1:CtlConst id="ctInvoiceSpecies" runat="server" Width="300" />
<cc1:CtlConst id="ctCurrencyType" runat="server" Width="300" />
<cc1:CtlNumber id="nmUSDExchangeRate" runat="server" Width="300" />
<cc1:CtlConst id="ctTaxRate" runat="server" Width="300" />
<cc1:CtlMT id="mtKPDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSectionNo" runat="server" Width="300" />
<cc1:CtlText id="txtAccountCode" runat="server" Width="300" />
<cc1:CtlDate id="dtInvoiceDate" runat="server" Width="300" />
<cc1:CtlMT id="mtAccountObjectNo" runat="server" Width="300" />
<cc1:CtlMT id="mtoverobject" runat="server" Width="300" />
<cc1:CtlText id="txtobjectname" runat="server" Width="300" />
<cc1:CtlMT id="MTswh" runat="server" Width="300" />
<cc1:CtlConst id="ctCumulativesum" runat="server" Width="300" />
<cc1:CtlText id="txtTaxCode" runat="server" Width="300" />
<cc1:CtlText id="txtEMail3" runat="server" Width="300" />
<cc1:CtlText id="txtRMBBankCode" runat="server" Width="300" />
<cc1:CtlText id="txtRMBBankName" runat="server" Width="300" />
<cc1:CtlText id="txtInvoiceNote" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<%= strChkAccID %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
