<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FormCargoInLC" %>
<%@ Register TagPrefix="dotnetCHARTING" Namespace="dotnetCHARTING" Assembly="dotnetCHARTING" %>
<head id="Head1" runat="server"></head>
<form id="Form1" runat="server">
<dotnetCHARTING:Chart id="pre" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
