<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FinFlatAccountfee" %>
<form id="Form1" runat="server">
<cc1:CtlListView id="Ctllistview1" runat="server" FormIndex="3006" />
<cc1:CtlListView id="CtlLVYF" runat="server" FormIndex="3007" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
