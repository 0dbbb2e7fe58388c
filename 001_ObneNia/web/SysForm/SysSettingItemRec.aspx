<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysSettingItemRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtItemFeeTypeNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmItemOrderIdx" runat="server" Width="300" />
<cc1:CtlMT id="mtUserNo" runat="server" Width="300" />
<cc1:CtlConst id="ctItemTaxRate" runat="server" Width="300" />
<cc1:CtlConst id="ctItemCurrency" runat="server" Width="300" />
<cc1:CtlConst id="ctItemPrepayFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctItemAccType" runat="server" Width="300" />
<cc1:CtlConst id="ctAccInnerType" runat="server" Width="300" />
<cc1:CtlConst id="ctItemAccCdtDbtType" runat="server" Width="300" />
<cc1:CtlConst id="CtItemCdtDbtType" runat="server" Width="300" />
<cc1:CtlConst id="ctItemCacuType" runat="server" Width="300" />
<cc1:CtlMT id="mtCostCenterNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSectionNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtItemBankNo" runat="server" Width="300" />
<cc1:CtlConst id="ctSumByDepartment" runat="server" Width="300" />
<cc1:CtlConst id="ctSumByCostcenter" runat="server" Width="300" />
<cc1:CtlConst id="ctSumBySession" runat="server" Width="300" />
<cc1:CtlConst id="ctSumByUser" runat="server" Width="300" />
<cc1:CtlConst id="ctSumByBillTo" runat="server" Width="300" />
<cc1:CtlConst id="ctSumByStdCurr" runat="server" Width="300" />
<cc1:CtlMT id="mtItemACCFeeTypeNo" runat="server" Width="300" />
<cc1:CtlText id="txtItemFeeNote" runat="server" Width="300" />
<cc1:CtlText id="txtRemark" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
