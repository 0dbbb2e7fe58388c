<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSOrderPickUpNotice" %>
<form id="form1" runat="server">
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
