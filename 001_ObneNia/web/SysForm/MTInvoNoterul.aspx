<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTInvoNoterul" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtInvoNoterulNo" runat="server" Width="300" />
<cc1:CtlText id="txtRulName" runat="server" Width="300" />
<cc1:CtlMT id="mtObjectNo" runat="server" Width="300" />
<cc1:CtlConst id="ctPrintFeeNameType" runat="server" Width="300" />
<cc1:CtlConst id="ctInvoType" runat="server" Width="300" />
<cc1:CtlConst id="ctCurrencyType" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlText id="txtRulMark" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlMT id="mtLatestPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLatestDate" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
