<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOutPreAllocItemDtl" %>
<form id="Form1" runat="server">
<cc1:CtlQuery id="CtlQuery1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlListView id="Ctllistview1" runat="server" FormIndex="3102" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
