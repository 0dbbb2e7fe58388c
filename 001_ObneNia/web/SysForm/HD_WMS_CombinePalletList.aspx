<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HD_WMS_CombinePalletList" %>
<head id="Head1" runat="server"></head>
<form id="form1" runat="server">
<cc2:CtlText id="txtPalletFlowCode" runat="server" Width="300" />
<cc2:CtlButton id="btnPhoto" runat="server" />
<cc2:CtlText id="txtLocationNo" runat="server" Width="300" />
<cc2:CtlText id="txtPalletBarCode" runat="server" Width="300" />
<cc2:CtlNumber id="nmPalletPcsQty" runat="server" Width="300" />
<cc2:CtlTabExt id="CtlTabExt1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
