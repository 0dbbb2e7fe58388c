<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSTransportList" %>
<form id="Form1" runat="server">
<cc1:CtlListView id="Ctllistview1" runat="server" FormIndex="3004" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
