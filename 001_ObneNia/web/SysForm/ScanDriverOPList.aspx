<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ScanDriverOPList" %>
<head id="Head1" runat="server"></head>
<form id="Form1" runat="server">
<cc1:CtlListHTML id="Ctllistview1" runat="server" FormIndex="3401" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
