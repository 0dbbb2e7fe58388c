<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTFeeType" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtFeeTypeNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctBizType" runat="server" Width="300" />
<cc1:CtlText id="txtFeeTypeNameC" runat="server" Width="300" />
<cc1:CtlText id="txtFeeTypeNameE" runat="server" Width="300" />
<cc1:CtlConst id="ctDefCdtDbt" runat="server" Width="300" />
<cc1:CtlConst id="ctInnerType" runat="server" Width="300" />
<cc1:CtlConst id="ctDefAccType" runat="server" Width="300" />
<cc1:CtlConst id="ctTaxAmount" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlConst id="ctSubLevel" runat="server" Width="300" />
<cc1:CtlText id="txtOPSubjectCode" runat="server" Width="300" />
<cc1:CtlConst id="ctUseType" runat="server" Width="300" />
<cc1:CtlConst id="ctDefCurrType" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<cc1:CtlCheckList id="chkInnerType" runat="server" />
<cc1:CtlConst id="ctDefUnitType" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
