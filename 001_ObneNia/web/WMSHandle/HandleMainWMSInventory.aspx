<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.HandleMainWMSInventory" %>
<head id="Head1" runat="server"></head>
<form id="form1" runat="server">
<cc2:CtlText id="txtInventoryBarCode" runat="server" Width="300" />
<cc2:CtlButton id="CtlButton1" runat="server" />
<cc2:CtlMT id="mtWareHouseNo" runat="server" Width="300" />
<cc2:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc2:CtlText id="txtNote" runat="server" Width="300" />
<cc2:CtlTabExt id="CtlTabExt1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
