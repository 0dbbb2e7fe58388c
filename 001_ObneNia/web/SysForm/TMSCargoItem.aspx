<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSCargoItem" %>
<form id="Form1" runat="server">
<input type="file" id="SelectFile" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlListViewMy id="Ctllistview1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
