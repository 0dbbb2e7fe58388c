<%@ Page Language="C#" AutoEventWireup="true" Inherits="ObneNia.FMSGuanZhang" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtZhangqi" runat="server" Width="300" />
<cc1:CtlDate id="dtCloseDate" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<%= Times %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
