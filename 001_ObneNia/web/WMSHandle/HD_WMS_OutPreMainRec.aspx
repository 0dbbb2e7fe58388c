<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HD_WMS_OutPreMainRec" %>
<head id="Head1" runat="server"></head>
<form id="form1" runat="server">
<cc2:CtlText id="txtOutPreMainFlowNo" runat="server" Width="300" />
<cc2:CtlButton id="btnPhoto" runat="server" />
<cc2:CtlText id="txtCustomerCode" runat="server" Width="300" />
<cc2:CtlButton id="BtnChklt" runat="server" />
<cc2:CtlText id="txtOutPreBarCode" runat="server" Width="300" />
<cc2:CtlButton id="CtlButton2" runat="server" />
<cc2:CtlMT id="mtPreOutCustomerNo" runat="server" Width="300" />
<cc2:CtlTabExt id="CtlTabExt1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
