<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysLogin" %>
<form id="Form1" runat="server">
<input type="text" id="txtUID" runat="server" />
<input type="password" id="txtPWD" runat="server" />
<input type="button" id="BtnLogin" runat="server" />
<asp:Label id="lblMsg" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
