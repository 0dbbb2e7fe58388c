<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTMaintain" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtMainNo" runat="server" Width="300" />
<cc1:CtlText id="txtSubNo" runat="server" Width="300" />
<cc1:CtlText id="txtMainName" runat="server" Width="300" />
<cc1:CtlText id="txtSubName" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
