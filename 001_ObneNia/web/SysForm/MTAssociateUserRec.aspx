<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTAssociateUserRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtEmployeeNo" runat="server" Width="300" />
<cc1:CtlMT id="mtWXPublicOpenID" runat="server" Width="300" />
<cc1:CtlMT id="mtWXProgramOpenID" runat="server" Width="300" />
<cc1:CtlButton id="BtnSend1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSend" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
