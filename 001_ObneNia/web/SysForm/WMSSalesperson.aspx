<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSSalesperson" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtSalesNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSalesNo1" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
