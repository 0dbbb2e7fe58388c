<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysEDIObjectRec" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmEDIObjectID" runat="server" Width="300" />
<cc1:CtlNumber id="nmEDIRuleIdx" runat="server" Width="300" />
<cc1:CtlText id="txtEDIDesc" runat="server" Width="300" />
<cc1:CtlConst id="ctEDIType" runat="server" Width="300" />
<cc1:CtlMT id="mtObjectNo" runat="server" Width="300" />
<cc1:CtlText id="txtRowStart" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlConst id="ctExcelType" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
