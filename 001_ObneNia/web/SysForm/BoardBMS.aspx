<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.BoardBMS" %>
<form id="Form1" runat="server">
<%= strDay1 %><%= strDay2 %><%= strDay3 %><%= strDay4 %><%= strDay5 %><%= strDay6 %><%= strDay7 %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
