<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysFrameRec" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmFrameIndex" runat="server" Width="300" />
<cc1:CtlConst id="ctFrameType" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtFrameName" runat="server" Width="300" />
<cc1:CtlText id="txtASPXName" runat="server" Width="300" />
<cc1:CtlNumber id="nmFormQryIdx" runat="server" Width="300" />
<cc1:CtlNumber id="nmFormListIdx" runat="server" Width="300" />
<cc1:CtlNumber id="nmFormPageIndex" runat="server" Width="300" />
<cc1:CtlNumber id="nmOrderIdx" runat="server" Width="300" />
<cc1:CtlNumber id="nmFormRecIdx" runat="server" Width="300" />
<cc1:CtlNumber id="nmFrameCapIndex" runat="server" Width="300" />
<cc1:CtlText id="txtDescription" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
