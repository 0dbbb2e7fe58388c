<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysMonthTabDtlAdd" %>
<form id="Form1" runat="server">
<cc1:CtlListView id="Ctllistview1" runat="server" />
<input type="button" id="BtnAdd" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
