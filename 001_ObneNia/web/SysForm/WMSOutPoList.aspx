<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOutPoList" %>
<form id="Form1" runat="server">
<cc1:CtlQuery id="CtlQuery1" runat="server" />
<cc1:CtlListView id="Ctllistview1" runat="server" FormIndex="3109" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
