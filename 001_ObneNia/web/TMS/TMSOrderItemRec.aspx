<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSOrderItemRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtTrkCargoNo" runat="server" Width="300" />
<cc1:CtlText id="txtTrkCargoName" runat="server" Width="300" />
<cc1:CtlText id="txtMaterialNumbers" runat="server" Width="300" />
<cc1:CtlNumber id="nmCargoItemPkgQty" runat="server" Width="300" />
<cc1:CtlText id="txtCargoItemStyleNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmCargoItemWT" runat="server" Width="300" />
<cc1:CtlConst id="ctCargoItemType" runat="server" Width="300" />
<cc1:CtlText id="txtCargoItemCodeNo" runat="server" Width="300" />
<cc1:CtlText id="txtCargoItemPackage" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreQtyPrePackage" runat="server" Width="300" />
<cc1:CtlNumber id="nmCargoItemQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmCargoItemPerVol" runat="server" Width="300" />
<cc1:CtlText id="txtUnNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmCargoItemPri" runat="server" Width="300" />
<cc1:CtlNumber id="nmCargoItemPerWT" runat="server" Width="300" />
<cc1:CtlNumber id="nmCargoItemVol" runat="server" Width="300" />
<cc1:CtlNumber id="nmCargoItemAmount" runat="server" Width="300" />
<cc1:CtlNumber id="nmCargoItemLen" runat="server" Width="300" />
<cc1:CtlNumber id="nmCargoItemWid" runat="server" Width="300" />
<cc1:CtlNumber id="nmCargoItemHei" runat="server" Width="300" />
<cc1:CtlText id="txtCargoItemRow" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctDangerousLevel" runat="server" Width="300" />
<cc1:CtlNumber id="nmPageNumber" runat="server" Width="300" />
<cc1:CtlText id="txtItemShipper" runat="server" Width="300" />
<cc1:CtlText id="txtItemActShipperName" runat="server" Width="300" />
<cc1:CtlText id="txtItemShipperTel" runat="server" Width="300" />
<cc1:CtlText id="txtConsignee" runat="server" Width="300" />
<cc1:CtlText id="txtActConsignee" runat="server" Width="300" />
<cc1:CtlText id="txtConsigneeTel" runat="server" Width="300" />
<cc1:CtlText id="txtCargoItemNote" runat="server" Width="300" />
<cc1:CtlDate id="dtRailWayStationDate" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnNew1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
