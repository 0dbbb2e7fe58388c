<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSFeeRecCopy" %>
<form id="Form1" runat="server">
<cc1:CtlListView id="ctllistview1" runat="server" FormIndex="3001" />
<cc1:CtlListView id="Ctllistview2" runat="server" FormIndex="3002" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
