<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSOrderStatusType2" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctOrderNode1Flag" runat="server" Width="300" />
<cc1:CtlConst id="ctOrderNode2Flag" runat="server" Width="300" />
<cc1:CtlConst id="ctOrderNode3Flag" runat="server" Width="300" />
<cc1:CtlConst id="ctOrderNode4Flag" runat="server" Width="300" />
<cc1:CtlConst id="ctOrderNode5Flag" runat="server" Width="300" />
<cc1:CtlConst id="ctOrderNode6Flag" runat="server" Width="300" />
<cc1:CtlConst id="ctOrderNode7Flag" runat="server" Width="300" />
<cc1:CtlConst id="ctOrderNode9Flag" runat="server" Width="300" />
<cc1:CtlConst id="ctOrderNode10Flag" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
