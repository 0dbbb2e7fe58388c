<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ScanLCByPallet" %>
<form id="Form1" runat="server">
<cc1:CtlListHTML id="CtlListview2" runat="server" FormIndex="3405" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
