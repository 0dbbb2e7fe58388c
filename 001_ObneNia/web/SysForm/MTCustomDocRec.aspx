<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTCustomDocRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtCustomDocNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlText id="txtCustomDocNameC" runat="server" Width="300" />
<cc1:CtlText id="txtCustomDocNameE" runat="server" Width="300" />
<cc1:CtlConst id="ctCustomDocType" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
