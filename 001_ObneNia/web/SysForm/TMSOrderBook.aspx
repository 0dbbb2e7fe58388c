<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSOrderBook" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtOrderBillCode" runat="server" Width="300" />
<cc1:CtlText id="txtSubOderBillCode" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerCode" runat="server" Width="300" />
<cc1:CtlConst id="ctOrderBillStatusType" runat="server" Width="300" />
<cc1:CtlMT id="mtClassNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSubDepNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlConst id="ctVANtype" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSubCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtContactor" runat="server" Width="300" />
<cc1:CtlText id="txtTel" runat="server" Width="300" />
<cc1:CtlText id="txtFax" runat="server" Width="300" />
<cc1:CtlMT id="mtOpNo" runat="server" Width="300" />
<cc1:CtlMT id="mtShipperNo" runat="server" Width="300" />
<cc1:CtlConst id="ctFixDocType" runat="server" Width="300" />
<cc1:CtlDate id="dtFixShippingDate" runat="server" Width="300" />
<cc1:CtlText id="txtShipperPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtShipperTel" runat="server" Width="300" />
<cc1:CtlText id="txtShipperFax" runat="server" Width="300" />
<cc1:CtlDate id="dtStockDate" runat="server" Width="300" />
<cc1:CtlMT id="mtLoadProvinceNo" runat="server" Width="300" />
<cc1:CtlMT id="mtLoadCityNo" runat="server" Width="300" />
<cc1:CtlMT id="mtLoadAreaNo" runat="server" Width="300" />
<cc1:CtlDate id="dtShippingDate" runat="server" Width="300" />
<cc1:CtlText id="txtShipper" runat="server" Width="300" />
<cc1:CtlText id="txtStockNote" runat="server" Width="300" />
<cc1:CtlMT id="mtConsigneeNo" runat="server" Width="300" />
<cc1:CtlConst id="ctFixDocIndex" runat="server" Width="300" />
<cc1:CtlDate id="dtFixArriveDate" runat="server" Width="300" />
<cc1:CtlText id="txtConsigneePerson" runat="server" Width="300" />
<cc1:CtlText id="txtConsigneeTel" runat="server" Width="300" />
<cc1:CtlText id="txtConsigneeFax" runat="server" Width="300" />
<cc1:CtlDate id="dtStockOutDate" runat="server" Width="300" />
<cc1:CtlMT id="mtDestProvinceNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDestCityNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDestAreaNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmDebitCount" runat="server" Width="300" />
<cc1:CtlText id="txtConsignee" runat="server" Width="300" />
<cc1:CtlText id="txtMBLNote" runat="server" Width="300" />
<cc1:CtlNumber id="nmQuantityCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmWeightCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmVolumnCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmNewWtCount" runat="server" Width="300" />
<cc1:CtlText id="txtOrderBillNote" runat="server" Width="300" />
<cc1:CtlText id="txtMBarCode" runat="server" Width="300" />
<cc1:CtlMT id="mtSalesNo" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
