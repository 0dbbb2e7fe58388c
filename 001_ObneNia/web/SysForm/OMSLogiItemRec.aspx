<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.OMSLogiItemRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtLogiItemCargoNo" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemStyleNo" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemCodeNo" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemRow" runat="server" Width="300" />
<cc1:CtlNumber id="nmLogiItemQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmLogiPkgQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmLogiQtyPerPkg" runat="server" Width="300" />
<cc1:CtlMT id="txtLogiItemPackage" runat="server" Width="300" />
<cc1:CtlNumber id="nmLogiItemPri" runat="server" Width="300" />
<cc1:CtlNumber id="nmLogiItemAmount" runat="server" Width="300" />
<cc1:CtlConst id="ctLogiItemStatus" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemCode" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemHSCode" runat="server" Width="300" />
<cc1:CtlDate id="dtProductionDate" runat="server" Width="300" />
<cc1:CtlDate id="dtExpiryDate" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemColor" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemCargoModel" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemDesc" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemNote" runat="server" Width="300" />
<cc1:CtlNumber id="nmLogiItemVol" runat="server" Width="300" />
<cc1:CtlNumber id="nmLogiItemWT" runat="server" Width="300" />
<cc1:CtlNumber id="nmLogiItemPerWT" runat="server" Width="300" />
<cc1:CtlNumber id="nmLogiItemPerNetWT" runat="server" Width="300" />
<cc1:CtlNumber id="nmLogiItemPerVol" runat="server" Width="300" />
<cc1:CtlNumber id="nmLogiItemLen" runat="server" Width="300" />
<cc1:CtlNumber id="nmLogiItemWid" runat="server" Width="300" />
<cc1:CtlNumber id="nmLogiItemHei" runat="server" Width="300" />
<cc1:CtlMT id="mtLoadingAddrNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDeliveryAddrNo" runat="server" Width="300" />
<cc1:CtlConst id="ctLogiItemType" runat="server" Width="300" />
<cc1:CtlText id="txtLocationNote" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemMatch1No" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemMatch2No" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemMatch3No" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemMatch4No" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemMatch5No" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemMatch6No" runat="server" Width="300" />
<cc1:CtlText id="txtLogiItemMatch7No" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnNew1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
