<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ScanInMainCombine" %>
<form id="Form1" runat="server">
<asp:HyperLink id="HyperLink1" runat="server" />
<cc1:CtlNumber id="nmInMainPalletCount" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerCode" runat="server" Width="300" />
<cc1:CtlText id="txtInMainCode" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerTel" runat="server" Width="300" />
<cc1:CtlText id="txtTransportCode" runat="server" Width="300" />
<cc1:CtlText id="txtInMainOrder" runat="server" Width="300" />
<cc1:CtlText id="txtInBarCode" runat="server" Width="300" />
<cc1:CtlText id="txtInMainFlowNo" runat="server" Width="300" />
<cc1:CtlMT id="mtInPersonNo" runat="server" Width="300" />
<cc1:CtlMT id="mtInCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerContactor" runat="server" Width="300" />
<cc1:CtlDate id="dtInMainDate" runat="server" Width="300" />
<cc1:CtlListHTML id="Ctllistview1" runat="server" FormIndex="3406" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
