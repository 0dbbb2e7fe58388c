<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysFramePrvStatus" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtDescription" runat="server" Width="300" />
<cc1:CtlNumber id="nmDBFieldIndex" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
