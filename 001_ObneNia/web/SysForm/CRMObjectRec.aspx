<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.CRMObjectRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtObjectNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlMT id="MtProfitCenterNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSalesNo" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtObjectNameC" runat="server" Width="300" />
<cc1:CtlText id="txtCheckCode" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlCheckList id="chkObjTypeIdx" runat="server" />
<cc1:CtlText id="txtObjectNameE" runat="server" Width="300" />
<cc1:CtlText id="txtFinCode" runat="server" Width="300" />
<cc1:CtlText id="txtCustomCode" runat="server" Width="300" />
<cc1:CtlText id="txtWebSite" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlCheckList id="chkMTAppType" runat="server" />
<cc1:CtlText id="txtAddress" runat="server" Width="300" />
<cc1:CtlMT id="mtCoutryNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCityNo" runat="server" Width="300" />
<cc1:CtlText id="txtObjectNote" runat="server" Width="300" />
<cc1:CtlMT id="mtAgentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSectionNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDefLocationNo" runat="server" Width="300" />
<cc1:CtlMT id="mtAffiliatedNo" runat="server" Width="300" />
<cc1:CtlText id="txtCompanyNote" runat="server" Width="300" />
<cc1:CtlText id="txtLinkMan3" runat="server" Width="300" />
<cc1:CtlText id="txtTel3" runat="server" Width="300" />
<cc1:CtlText id="txtFax3" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<cc1:CtlText id="txtLinkMan1" runat="server" Width="300" />
<cc1:CtlText id="txtTel1" runat="server" Width="300" />
<cc1:CtlText id="txtFax1" runat="server" Width="300" />
<cc1:CtlText id="txtEMail1" runat="server" Width="300" />
<cc1:CtlText id="txtLinkMan2" runat="server" Width="300" />
<cc1:CtlText id="txtTel2" runat="server" Width="300" />
<cc1:CtlText id="txtFax2" runat="server" Width="300" />
<cc1:CtlText id="txtEMail2" runat="server" Width="300" />
<cc1:CtlConst id="ctBLIssueType" runat="server" Width="300" />
<cc1:CtlNumber id="nmBLOriCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmBLCopyCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmFreeStockDays" runat="server" Width="300" />
<cc1:CtlText id="txtContractCode" runat="server" Width="300" />
<cc1:CtlDate id="dtContractBeginDate" runat="server" Width="300" />
<cc1:CtlDate id="dtContractDate" runat="server" Width="300" />
<cc1:CtlText id="txtZipCode" runat="server" Width="300" />
<cc1:CtlConst id="ctGiftType" runat="server" Width="300" />
<cc1:CtlText id="txtSubtractName" runat="server" Width="300" />
<cc1:CtlNumber id="nmSalesRate" runat="server" Width="300" />
<cc1:CtlCheckList id="chkVatNote" runat="server" />
<cc1:CtlText id="txtOrgCode" runat="server" Width="300" />
<cc1:CtlMT id="mtMTMKPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMTMKDate" runat="server" Width="300" />
<cc1:CtlText id="txtLicenseCode" runat="server" Width="300" />
<cc1:CtlMT id="mtMTLastPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMTLastDate" runat="server" Width="300" />
<cc1:CtlText id="txtFeeSeperate" runat="server" Width="300" />
<cc1:CtlConst id="ctClassType" runat="server" Width="300" />
<cc1:CtlNumber id="nmDebitCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmAccPayDay" runat="server" Width="300" />
<cc1:CtlConst id="ctAccPayType" runat="server" Width="300" />
<cc1:CtlConst id="ctAccPayMonType" runat="server" Width="300" />
<cc1:CtlNumber id="nmAccCutDay" runat="server" Width="300" />
<cc1:CtlConst id="ctPayObjType" runat="server" Width="300" />
<cc1:CtlConst id="ctOutPutType" runat="server" Width="300" />
<cc1:CtlText id="txtTaxCode" runat="server" Width="300" />
<cc1:CtlText id="txtEMail3" runat="server" Width="300" />
<cc1:CtlText id="txtUSDBankCode" runat="server" Width="300" />
<cc1:CtlText id="txtUSDBankName" runat="server" Width="300" />
<cc1:CtlText id="txtRMBBankCode" runat="server" Width="300" />
<cc1:CtlText id="txtRMBBankName" runat="server" Width="300" />
<cc1:CtlMT id="mtDistributeNo" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlMT id="nmFatherNo" runat="server" Width="300" />
<cc1:CtlConst id="mtClassNo" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
