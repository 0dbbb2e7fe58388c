<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOBLRecOutNew" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtOrderBillCode" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerCode" runat="server" Width="300" />
<cc1:CtlConst id="ctImExType" runat="server" Width="300" />
<cc1:CtlText id="txtDRCode" runat="server" Width="300" />
<cc1:CtlConst id="ctStkGetType" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtStockCompanyNo" runat="server" Width="300" />
<cc1:CtlMT id="mtContactorNo" runat="server" Width="300" />
<cc1:CtlText id="txtTel" runat="server" Width="300" />
<cc1:CtlText id="txtFax" runat="server" Width="300" />
<cc1:CtlConst id="ctTranSportType" runat="server" Width="300" />
<cc1:CtlDate id="dtStockDate" runat="server" Width="300" />
<cc1:CtlDate id="dtStockCutDate" runat="server" Width="300" />
<cc1:CtlMT id="mtTo1" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtTruckCompanyNo" runat="server" Width="300" />
<cc1:CtlText id="txtTruckCompanyEmail" runat="server" Width="300" />
<cc1:CtlText id="txtTruckCompanyFax" runat="server" Width="300" />
<cc1:CtlConst id="ctTruckCarType" runat="server" Width="300" />
<cc1:CtlText id="txtTruckCode" runat="server" Width="300" />
<cc1:CtlText id="txtTruckDriverName" runat="server" Width="300" />
<cc1:CtlText id="txtTruckCompanyTel" runat="server" Width="300" />
<cc1:CtlNumber id="nmQuantityCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmWeightCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmVolumnCount" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmSubQtyQuantityCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmSubQtyWeightCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmSubQtyVolumnCount" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlText id="txtInvoHead" runat="server" Width="300" />
<cc1:CtlText id="txtVessleCode" runat="server" Width="300" />
<cc1:CtlConst id="ctFreightPayType" runat="server" Width="300" />
<cc1:CtlMT id="mtShipperNo" runat="server" Width="300" />
<cc1:CtlMT id="mtConsigneeNo" runat="server" Width="300" />
<cc1:CtlText id="txtShipper" runat="server" Width="300" />
<cc1:CtlText id="txtConsignee" runat="server" Width="300" />
<cc1:CtlText id="txtMBBarCode" runat="server" Width="300" />
<cc1:CtlText id="txtMBLNote" runat="server" Width="300" />
<cc1:CtlText id="txtPreCarriage" runat="server" Width="300" />
<cc1:CtlText id="txtVessleName" runat="server" Width="300" />
<cc1:CtlDate id="dtShippingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtPortRegionNo" runat="server" Width="300" />
<cc1:CtlText id="txtAllContainerChar" runat="server" Width="300" />
<cc1:CtlConst id="ctCustomDestType" runat="server" Width="300" />
<cc1:CtlDate id="dtOverPortDate" runat="server" Width="300" />
<cc1:CtlText id="txtDocGetContactor" runat="server" Width="300" />
<cc1:CtlNumber id="nmNewWtCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmFeeWeightCount" runat="server" Width="300" />
<cc1:CtlEditGrid id="CtlGridEdit1" runat="server" GridIdx="2451" Width="900" Height="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
