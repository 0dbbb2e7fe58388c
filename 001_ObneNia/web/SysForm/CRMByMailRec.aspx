<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.CRMByMailRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtOrderBillCode" runat="server" Width="300" />
<cc1:CtlText id="txtDRCode" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtFixCarrierNo" runat="server" Width="300" />
<cc1:CtlText id="txtOrderBillNote" runat="server" Width="300" />
<cc1:CtlText id="txtMailContent" runat="server" Width="300" />
<cc1:CtlMT id="CtLoadProvinceNo" runat="server" Width="300" />
<cc1:CtlMT id="CtLoadCityNo" runat="server" Width="300" />
<cc1:CtlMT id="CtDestProvinceNo" runat="server" Width="300" />
<cc1:CtlMT id="CtDestCityNo" runat="server" Width="300" />
<cc1:CtlMT id="CtLoadAreaNo" runat="server" Width="300" />
<cc1:CtlDate id="dtCtlCCapDate" runat="server" Width="300" />
<cc1:CtlMT id="CtDestAreaNo" runat="server" Width="300" />
<cc1:CtlDate id="dtFixArriveDate" runat="server" Width="300" />
<cc1:CtlMT id="txtShipperPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtShipperTel" runat="server" Width="300" />
<cc1:CtlMT id="mtContactor" runat="server" Width="300" />
<cc1:CtlMT id="mtConsigneePerson" runat="server" Width="300" />
<cc1:CtlText id="txtConsigneeTel" runat="server" Width="300" />
<cc1:CtlMT id="mtFinPortNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDepPortNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCargoSource" runat="server" Width="300" />
<cc1:CtlMT id="mtDestination" runat="server" Width="300" />
<cc1:CtlText id="txtShipper" runat="server" Width="300" />
<cc1:CtlText id="txtConsignee" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
