<%@ Page Language="C#" AutoEventWireup="true" Inherits="ObneNia.CRMBaseRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtCRMBaseNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlText id="txtCRMBaseAltek" runat="server" Width="300" />
<cc1:CtlConst id="ctDiscussStagFlag" runat="server" Width="300" />
<cc1:CtlText id="txtCRMBaseNameC" runat="server" Width="300" />
<input type="button" id="Btncheck" runat="server" />
<cc1:CtlConst id="ctCRMBaseBelongFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctCRMBaseSourceFlag" runat="server" Width="300" />
<cc1:CtlText id="txtCRMBaseNameE" runat="server" Width="300" />
<cc1:CtlConst id="ctCRMBaseLevelFlag" runat="server" Width="300" />
<cc1:CtlCheckList id="chkCRMBaseClassFlag" runat="server" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingPersonDate" runat="server" Width="300" />
<cc1:CtlCheckList id="chkCRMBaseModule" runat="server" />
<cc1:CtlText id="txtCRMBaseWebURL" runat="server" Width="300" />
<cc1:CtlConst id="ctCRMBaseType" runat="server" Width="300" />
<cc1:CtlText id="txtEnterpriseScale" runat="server" Width="300" />
<cc1:CtlConst id="ctObjectType" runat="server" Width="300" />
<cc1:CtlCheckList id="chkCustomerFocus" runat="server" />
<cc1:CtlText id="txtUnifiedsocialCode" runat="server" Width="300" />
<cc1:CtlText id="txtRegisteredCapital" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlMT id="mtSalesAffiliatedNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSalesSessionNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSalesNo" runat="server" Width="300" />
<cc1:CtlMT id="mtLastPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLastDate" runat="server" Width="300" />
<cc1:CtlConst id="ctApprovalFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtApprovalDate" runat="server" Width="300" />
<cc1:CtlMT id="mtApprovalPersonNo" runat="server" Width="300" />
<cc1:CtlCheckList id="chkObjectVariable" runat="server" />
<cc1:CtlConst id="ctReviewFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtReviewDate" runat="server" Width="300" />
<cc1:CtlMT id="mtReviewPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtTaxCode" runat="server" Width="300" />
<cc1:CtlText id="txtEMail3" runat="server" Width="300" />
<cc1:CtlMT id="mtObjectNo" runat="server" Width="300" />
<cc1:CtlText id="txtRMBBankCode" runat="server" Width="300" />
<cc1:CtlText id="txtRMBBankName" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtReviewnote" runat="server" Width="300" />
<cc1:CtlText id="txtCRMBaseNote" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
