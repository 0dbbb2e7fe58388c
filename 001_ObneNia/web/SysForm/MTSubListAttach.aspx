<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTSubListAttach" %>
<form id="Form1" runat="server">
<cc1:CtlListView id="Ctllistview1" runat="server" FormIndex="3201" />
<cc1:CtlMT id="mtPicDocumentNo" runat="server" Width="300" />
<cc1:CtlConst id="ctPicFromType" runat="server" Width="300" />
<cc1:CtlCheckList id="chkPicShowType" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
