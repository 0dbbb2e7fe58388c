<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.PG_WMS_OUT" %>
<form id="Form1" runat="server">
<%= strURLBase %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
