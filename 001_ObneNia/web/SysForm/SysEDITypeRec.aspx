<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysEDITypeRec" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmEDIOpTypeIdx" runat="server" Width="300" />
<cc1:CtlText id="txtEDIOpMethod" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtEDIOpTypeName" runat="server" Width="300" />
<cc1:CtlConst id="ctMTInOutType" runat="server" Width="300" />
<cc1:CtlText id="txtMTSendURL" runat="server" Width="300" />
<cc1:CtlText id="txtMTSendParaData" runat="server" Width="300" />
<cc1:CtlText id="txtMTSendParaOther" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtMTEDIUid" runat="server" Width="300" />
<cc1:CtlText id="txtMTEDIPwd" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlText id="txtMTEDINote" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
