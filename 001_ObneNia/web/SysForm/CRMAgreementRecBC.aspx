<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.CRMAgreementRecBC" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtCRMAgreementNo" runat="server" Width="300" />
<cc1:CtlMT id="mtAgreementTitle" runat="server" Width="300" />
<cc1:CtlText id="txtCRMAgreementName" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerContractNo" runat="server" Width="300" />
<cc1:CtlConst id="ctAgreementNameType" runat="server" Width="300" />
<cc1:CtlConst id="ctCRMAgreementType" runat="server" Width="300" />
<cc1:CtlText id="txtCRMOriginalAgreementNo" runat="server" Width="300" />
<cc1:CtlDate id="dtDeadlineDate" runat="server" Width="300" />
<cc1:CtlDate id="dtDeadlineEndDate" runat="server" Width="300" />
<cc1:CtlDate id="dtDelayDate" runat="server" Width="300" />
<cc1:CtlText id="txtAgreementIndexNew" runat="server" Width="300" />
<cc1:CtlText id="txtAgreementIndex" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctAgreementCategory" runat="server" Width="300" />
<cc1:CtlMT id="mtCRMBaseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCRMProObjectNo" runat="server" Width="300" />
<cc1:CtlText id="txtUnifiedsocialCode" runat="server" Width="300" />
<cc1:CtlText id="txtContactor" runat="server" Width="300" />
<cc1:CtlText id="txtTel" runat="server" Width="300" />
<cc1:CtlText id="txtMail" runat="server" Width="300" />
<cc1:CtlConst id="ctContractStates" runat="server" Width="300" />
<cc1:CtlText id="txtAddress" runat="server" Width="300" />
<cc1:CtlConst id="ctPaymentMethod" runat="server" Width="300" />
<cc1:CtlConst id="ctRates" runat="server" Width="300" />
<cc1:CtlText id="txtAnticipatedProfit" runat="server" Width="300" />
<cc1:CtlMT id="mtSalesAffiliatedNo" runat="server" Width="300" />
<cc1:CtlConst id="ctAgreementRange" runat="server" Width="300" />
<cc1:CtlMT id="mtCompanyNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSessionNo" runat="server" Width="300" />
<cc1:CtlText id="txtIntroductory" runat="server" Width="300" />
<cc1:CtlText id="txtApecialRequirements" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtLastpersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLastDate" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
