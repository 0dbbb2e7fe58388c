<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOutPreItemDtlViewLst" %>
<form id="Form1" runat="server">
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<cc1:CtlListView id="Ctllistview1" runat="server" FormIndex="3103" />
<cc1:CtlListView id="Ctllistview2" runat="server" FormIndex="3104" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
