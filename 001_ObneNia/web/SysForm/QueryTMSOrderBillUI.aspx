<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.QueryTMSOrderBillUI" %>
<head id="Head1" runat="server"></head>
<form id="form1" runat="server">
<cc2:CtlMT id="mtCarrierNo" runat="server" Width="300" />
<cc2:CtlText id="txtMainNo" runat="server" Width="300" />
<cc2:CtlMT id="mtNo" runat="server" Width="300" />
<cc2:CtlText id="txtJCNo" runat="server" Width="300" />
<cc2:CtlText id="txtDeliveryPortName" runat="server" Width="300" />
<cc2:CtlDate id="dtFromDate" runat="server" Width="300" />
<cc2:CtlDate id="dtToDate" runat="server" Width="300" />
<cc2:CtlButton id="btnQuery" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
