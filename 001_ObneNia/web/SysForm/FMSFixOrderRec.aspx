<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSFixOrderRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtBLCode" runat="server" Width="300" />
<cc1:CtlText id="txtPOSONO" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtLatestPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLatestDate" runat="server" Width="300" />
<cc1:CtlText id="txtContactor" runat="server" Width="300" />
<cc1:CtlText id="txtTel" runat="server" Width="300" />
<cc1:CtlText id="txtFax" runat="server" Width="300" />
<cc1:CtlConst id="ctAirSeaType" runat="server" Width="300" />
<cc1:CtlConst id="ctImExType" runat="server" Width="300" />
<cc1:CtlConst id="ctCargoType" runat="server" Width="300" />
<cc1:CtlConst id="ctAsignType" runat="server" Width="300" />
<cc1:CtlMT id="mtLoadingPortNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDeliveryPortNo" runat="server" Width="300" />
<cc1:CtlDate id="dtETDDate" runat="server" Width="300" />
<cc1:CtlDate id="dtETADate" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
