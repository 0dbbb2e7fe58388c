<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysEDIImportRec" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctEDIType" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtEDIFileName" runat="server" Width="300" />
<input type="file" id="SelectFile" runat="server" />
<cc1:CtlText id="txtEDINote" runat="server" Width="300" />
<cc1:CtlConst id="ctEDIStatus" runat="server" Width="300" />
<cc1:CtlConst id="ctImportFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtImportDate" runat="server" Width="300" />
<cc1:CtlMT id="mtImportPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtImportNote" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
