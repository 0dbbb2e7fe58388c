<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WXSendNotiMsg" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtTempletID" runat="server" Width="300" />
<cc1:CtlText id="txtLinkUrl" runat="server" Width="300" />
<cc1:CtlText id="txtMSG0" runat="server" Width="300" />
<cc1:CtlText id="txtMSG1" runat="server" Width="300" />
<cc1:CtlText id="txtMSG2" runat="server" Width="300" />
<cc1:CtlText id="txtMSG3" runat="server" Width="300" />
<cc1:CtlText id="txtMSG4" runat="server" Width="300" />
<cc1:CtlText id="txtMSG5" runat="server" Width="300" />
<cc1:CtlButton id="BtnSend1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSend" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
