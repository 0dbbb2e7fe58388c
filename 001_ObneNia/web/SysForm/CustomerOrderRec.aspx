<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.CustomerOrderRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtPOSONO" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtLatestDate" runat="server" Width="300" />
<cc1:CtlDate id="dtLatestPersonNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSalesNo" runat="server" Width="300" />
<cc1:CtlMT id="mtContactor" runat="server" Width="300" />
<cc1:CtlText id="txtTel" runat="server" Width="300" />
<cc1:CtlText id="txtFAX" runat="server" Width="300" />
<cc1:CtlText id="txtMail" runat="server" Width="300" />
<cc1:CtlText id="txtContractCode" runat="server" Width="300" />
<cc1:CtlMT id="mtDepNo" runat="server" Width="300" />
<cc1:CtlMT id="mtTradeCounrty" runat="server" Width="300" />
<cc1:CtlMT id="mtSupplyNo" runat="server" Width="300" />
<cc1:CtlMT id="mtContactor1" runat="server" Width="300" />
<cc1:CtlText id="txtTel1" runat="server" Width="300" />
<cc1:CtlText id="txtFax1" runat="server" Width="300" />
<cc1:CtlText id="txtMail1" runat="server" Width="300" />
<cc1:CtlDate id="dtExpDevDate" runat="server" Width="300" />
<cc1:CtlDate id="dtActDevDate" runat="server" Width="300" />
<cc1:CtlText id="txtRemarks" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
