<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOBLBizRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtOrderBillCode" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerCode" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSectionNo" runat="server" Width="300" />
<cc1:CtlMT id="mtStockCompanyNo" runat="server" Width="300" />
<cc1:CtlMT id="mtOpNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSalesNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlDate id="dtShippingDate" runat="server" Width="300" />
<cc1:CtlConst id="ctMBLDeliveryType" runat="server" Width="300" />
<cc1:CtlMT id="mtContactorNo" runat="server" Width="300" />
<cc1:CtlText id="txtTel" runat="server" Width="300" />
<cc1:CtlText id="txtFax" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlNumber id="nmQuantityCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmWeightCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmVolumnCount" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtClassNo" runat="server" Width="300" />
<cc1:CtlMT id="mtOP1No" runat="server" Width="300" />
<cc1:CtlMT id="mtOP3No" runat="server" Width="300" />
<cc1:CtlText id="txtOP2No" runat="server" Width="300" />
<cc1:CtlText id="txtOP4No" runat="server" Width="300" />
<cc1:CtlText id="txtOP5No" runat="server" Width="300" />
<cc1:CtlText id="txtSubOrderBillCode" runat="server" Width="300" />
<cc1:CtlText id="txtCargoNameC" runat="server" Width="300" />
<cc1:CtlMT id="mtCarrierNo" runat="server" Width="300" />
<cc1:CtlMT id="mtVessleNo" runat="server" Width="300" />
<cc1:CtlText id="txtVessleName" runat="server" Width="300" />
<cc1:CtlText id="txtVoyage" runat="server" Width="300" />
<cc1:CtlMT id="mtPortRegionNo" runat="server" Width="300" />
<cc1:CtlMT id="mtLoadingPortNo" runat="server" Width="300" />
<cc1:CtlText id="txtDisChargePortName" runat="server" Width="300" />
<cc1:CtlMT id="mtDisChargePortNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDeliveryPortNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmContainerCount" runat="server" Width="300" />
<cc1:CtlText id="txtMBLNote" runat="server" Width="300" />
<cc1:CtlMT id="mtMBLClosePersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtBLCode" runat="server" Width="300" />
<cc1:CtlText id="txtReferenceCode" runat="server" Width="300" />
<cc1:CtlText id="txtMBLCode" runat="server" Width="300" />
<cc1:CtlConst id="ctAsignType" runat="server" Width="300" />
<cc1:CtlText id="txtStockCode" runat="server" Width="300" />
<cc1:CtlNumber id="nmUSDExchangeRate" runat="server" Width="300" />
<cc1:CtlMT id="mtSubCustomerNo" runat="server" Width="300" />
<cc1:CtlText id="txtAddress" runat="server" Width="300" />
<cc1:CtlNumber id="nmFeeWeightCount" runat="server" Width="300" />
<cc1:CtlText id="txtPackage" runat="server" Width="300" />
<cc1:CtlText id="txtCargoName" runat="server" Width="300" />
<cc1:CtlText id="txtMark" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
