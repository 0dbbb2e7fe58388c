<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysPrvHardWareRec" %>
<form id="Form1" runat="server">
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlMT id="mtHWPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtHardWareCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctCertFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctHardWareType" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlText id="txtHardWareNote" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
