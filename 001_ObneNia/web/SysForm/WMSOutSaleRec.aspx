<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOutSaleRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtOutSaleCode" runat="server" Width="300" />
<cc1:CtlConst id="ctOpType" runat="server" Width="300" />
<cc1:CtlConst id="ctOutSaleStatus" runat="server" Width="300" />
<cc1:CtlConst id="ctOrderType" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtOutSaleDate" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartMentNo" runat="server" Width="300" />
<cc1:CtlConst id="ctStoragePayMode" runat="server" Width="300" />
<cc1:CtlConst id="ctIsPayFlag" runat="server" Width="300" />
<cc1:CtlText id="txtOutSaleBarCode" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerFromNo" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerFromCode" runat="server" Width="300" />
<cc1:CtlMT id="mtFeeGrpFromNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerToNo" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerToCode" runat="server" Width="300" />
<cc1:CtlMT id="mtFeeGrpToNo" runat="server" Width="300" />
<cc1:CtlMT id="mtWarehouseFromNo" runat="server" Width="300" />
<cc1:CtlConst id="ctOutPayType" runat="server" Width="300" />
<cc1:CtlConst id="ctInPayType" runat="server" Width="300" />
<cc1:CtlConst id="ctCheckFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtCheckDate" runat="server" Width="300" />
<cc1:CtlMT id="mtCheckPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctIsInDateFlag" runat="server" Width="300" />
<cc1:CtlText id="txtOutSaleNote" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
