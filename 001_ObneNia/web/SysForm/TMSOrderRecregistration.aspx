<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSOrderRecregistration" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtOrderAgentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtWebMBLPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtWebMBLDate" runat="server" Width="300" />
<cc1:CtlText id="txtTrcMBadNote" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlButton id="BtnNew" runat="server" />
<cc1:CtlButton id="BtnDel" runat="server" />
<cc1:CtlButton id="BtnUpload" runat="server" />
<cc1:CtlButton id="CtlButton1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
