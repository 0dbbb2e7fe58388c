<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSStockItemSmallRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtTrkCargoNo" runat="server" Width="300" />
<cc1:CtlText id="txtCargoItemCodeNo" runat="server" Width="300" />
<cc1:CtlMT id="mtStockSiteNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmCargoItemQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmCargoItemWT" runat="server" Width="300" />
<cc1:CtlNumber id="nmCargoItemVol" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnNew1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
