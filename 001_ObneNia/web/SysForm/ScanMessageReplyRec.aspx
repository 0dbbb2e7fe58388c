<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ScanMessageReplyRec" %>
<head id="Head1" runat="server"></head>
<form id="Form1" runat="server">
<cc1:CtlText id="txtSubstract" runat="server" Width="300" />
<cc1:CtlText id="txtContent" runat="server" Width="300" />
<cc1:CtlText id="txtMsgNote" runat="server" Width="300" />
<asp:ImageButton id="ImageButton1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
