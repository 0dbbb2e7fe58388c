<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSSubOPChgStkType" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctStockItemStkType" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<%= strFunExec %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
