<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSCarLinerRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtLinerSiteNo" runat="server" Width="300" />
<cc1:CtlConst id="ctLinerkLocType" runat="server" Width="300" />
<cc1:CtlDate id="dtLinerPreArrDate" runat="server" Width="300" />
<cc1:CtlDate id="dtLinerActArrDate" runat="server" Width="300" />
<cc1:CtlDate id="dtLinerPreIssueDate" runat="server" Width="300" />
<cc1:CtlDate id="dtLinerActIssueDate" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnNew1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
