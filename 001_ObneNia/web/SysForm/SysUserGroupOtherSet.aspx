<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysUserGroupOtherSet" %>
<form id="form1" runat="server">
<cc1:CtlListView id="Ctllistview1" runat="server" FormIndex="3303" />
<cc1:CtlListView id="Ctllistview2" runat="server" FormIndex="3304" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
