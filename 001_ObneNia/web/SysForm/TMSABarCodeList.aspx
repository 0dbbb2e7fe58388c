<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSABarCodeList" %>
<form id="Form1" runat="server">
<cc1:CtlListViewMy id="Ctllistview1" runat="server" />
<input type="button" id="btnDownLoad" runat="server" />
<%= strDepNo %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
