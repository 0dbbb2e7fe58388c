<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysPrvRegHWCodeNew" %>
<form id="Form1" runat="server">
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlMT id="mtEmployeeNo" runat="server" Width="300" />
<cc1:CtlText id="txtHWCode" runat="server" Width="300" />
<cc1:CtlText id="txtHardWareNote" runat="server" Width="300" />
<%= strMsg %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
