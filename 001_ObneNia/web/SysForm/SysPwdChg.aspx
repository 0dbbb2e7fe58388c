<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysPwdChg" %>
<form id="Form1" runat="server">
<asp:TextBox id="txtUID" runat="server" />
<asp:TextBox id="txtPwdOld" runat="server" />
<asp:TextBox id="txtPwdNew" runat="server" />
<asp:TextBox id="txtPwdConfirm" runat="server" />
<input type="button" id="BtnOK" runat="server" />
<%= strMsg %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
