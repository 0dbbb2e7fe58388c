<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HD_WMS_InMainRec" %>
<head id="Head1" runat="server"></head>
<form id="form1" runat="server">
<cc2:CtlText id="txtInMainFlowNo" runat="server" Width="300" />
<cc2:CtlButton id="btnPhoto" runat="server" />
<cc2:CtlText id="txtInMainOrder" runat="server" Width="300" />
<cc2:CtlButton id="btnShelve" runat="server" />
<cc2:CtlText id="txtInBarCode" runat="server" Width="300" />
<cc2:CtlButton id="BtnScan" runat="server" />
<cc2:CtlMT id="mtInCustomerNo" runat="server" Width="300" />
<cc2:CtlTabExt id="CtlTabExt1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
