<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSPalletMoveRec" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmPalletPCS" runat="server" Width="300" />
<cc1:CtlText id="txtDtlBarCode" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlMT id="mtFromWareHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtToWareHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtFromLocationNo" runat="server" Width="300" />
<cc1:CtlMT id="mtToLocationNo" runat="server" Width="300" />
<input type="button" id="BtnBack" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
