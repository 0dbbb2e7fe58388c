<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.CRMProObjectRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtCRMProObjectNo" runat="server" Width="300" />
<cc1:CtlText id="txtCRMProObjectName" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctDiscussStagFlag" runat="server" Width="300" />
<cc1:CtlMT id="mtCRMBaseNo" runat="server" Width="300" />
<cc1:CtlCheckList id="chkCRMProObjectType" runat="server" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingdate" runat="server" Width="300" />
<cc1:CtlMT id="mtlastpersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLastDate" runat="server" Width="300" />
<cc1:CtlText id="txtBillingInformation" runat="server" Width="300" />
<cc1:CtlMT id="mtResponsiblePerNo" runat="server" Width="300" />
<cc1:CtlText id="txtProtocolNote" runat="server" Width="300" />
<cc1:CtlMT id="mtProfitPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtCRMProObjectNote" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnProCon" runat="server" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
