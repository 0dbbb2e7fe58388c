<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysTaskToPerson" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtToPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctToPersonType" runat="server" Width="300" />
<cc1:CtlText id="txtSendToName" runat="server" Width="300" />
<cc1:CtlConst id="ctOverFlag" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
