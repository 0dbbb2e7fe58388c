<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSMTLinerRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtLinerNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtLinerNameC" runat="server" Width="300" />
<cc1:CtlConst id="ctLinerType" runat="server" Width="300" />
<cc1:CtlText id="txtLinerNameE" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<cc1:CtlConst id="ctClassNo" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
