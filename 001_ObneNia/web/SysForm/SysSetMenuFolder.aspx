<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysSetMenuFolder" %>
<form id="Form1" runat="server">
<%= strAllFolderImgs %><%= strParaArr %>
<cc1:CtlListViewMy id="CtlListViewMy1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
