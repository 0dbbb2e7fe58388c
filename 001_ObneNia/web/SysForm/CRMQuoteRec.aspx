<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.CRMQuoteRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtQuotedPriceCode" runat="server" Width="300" />
<cc1:CtlText id="txtQuotedPriceTitle" runat="server" Width="300" />
<cc1:CtlMT id="mtCRMAgreementNo" runat="server" Width="300" />
<cc1:CtlConst id="ctQuotedPriceStatus" runat="server" Width="300" />
<cc1:CtlMT id="mtCRMBaseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCRMProObjectNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSalesContactsNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCompanyNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCRMContactNo" runat="server" Width="300" />
<cc1:CtlText id="txtPosition" runat="server" Width="300" />
<cc1:CtlDate id="dtQuotedPriceDate" runat="server" Width="300" />
<cc1:CtlDate id="dtValidityDate" runat="server" Width="300" />
<cc1:CtlMT id="mtApprovalPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtAuditContent" runat="server" Width="300" />
<cc1:CtlNumber id="nmVATTaz" runat="server" Width="300" />
<cc1:CtlConst id="ctQuotationType" runat="server" Width="300" />
<cc1:CtlMT id="mtPortNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSiteNo" runat="server" Width="300" />
<cc1:CtlMT id="mtConsignee" runat="server" Width="300" />
<cc1:CtlText id="txtQuotedPriceContent" runat="server" Width="300" />
<cc1:CtlText id="txtQuotationNote" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
