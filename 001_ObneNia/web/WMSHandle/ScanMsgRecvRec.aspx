<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ScanMsgRecvRec" %>
<head id="Head1" runat="server"></head>
<form id="Form1" runat="server">
<cc1:CtlText id="txtSubstract" runat="server" Width="300" />
<cc1:CtlText id="txtContent" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlDate id="dtValidFromDate" runat="server" Width="300" />
<cc1:CtlDate id="dtValidToDate" runat="server" Width="300" />
<cc1:CtlMT id="mtToPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctReadFlag" runat="server" Width="300" />
<%= strUrlBase %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
