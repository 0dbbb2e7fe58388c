<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSCarBillCityRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtCarBillFlowNo" runat="server" Width="300" />
<cc1:CtlText id="txtCarBillCode" runat="server" Width="300" />
<cc1:CtlText id="txtCarBillBarCode" runat="server" Width="300" />
<cc1:CtlConst id="ctCarBillStatus" runat="server" Width="300" />
<cc1:CtlMT id="mtTruckCarrierNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCarBillLinerNo" runat="server" Width="300" />
<cc1:CtlConst id="ctCarBillType" runat="server" Width="300" />
<cc1:CtlText id="txtTruckContact" runat="server" Width="300" />
<cc1:CtlText id="txtTruckTel" runat="server" Width="300" />
<cc1:CtlText id="txtTruckEmail" runat="server" Width="300" />
<cc1:CtlMT id="mtOpNo" runat="server" Width="300" />
<cc1:CtlMT id="txtCarCode" runat="server" Width="300" />
<cc1:CtlMT id="mtCarTypeNo" runat="server" Width="300" />
<cc1:CtlMT id="txtCarBodyCode" runat="server" Width="300" />
<cc1:CtlText id="txtCarSealCode" runat="server" Width="300" />
<cc1:CtlMT id="txtDriverNo" runat="server" Width="300" />
<cc1:CtlText id="txtDriverMobile" runat="server" Width="300" />
<cc1:CtlConst id="ctCarBillOpType" runat="server" Width="300" />
<cc1:CtlMT id="mtCostFeeGrpNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmCarTotalQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmCarTotalWT" runat="server" Width="300" />
<cc1:CtlNumber id="nmCarTotalVol" runat="server" Width="300" />
<cc1:CtlNumber id="nmCarTotalPkg" runat="server" Width="300" />
<cc1:CtlDate id="dtCarPreDepartDate" runat="server" Width="300" />
<cc1:CtlDate id="dtCarActDepartDate" runat="server" Width="300" />
<cc1:CtlDate id="dtCarPreArrDate" runat="server" Width="300" />
<cc1:CtlDate id="dtCarActArrDate" runat="server" Width="300" />
<cc1:CtlNumber id="nmDistanceStd" runat="server" Width="300" />
<cc1:CtlNumber id="nmDistanceReal" runat="server" Width="300" />
<cc1:CtlNumber id="nmOilStd" runat="server" Width="300" />
<cc1:CtlNumber id="nmOilReal" runat="server" Width="300" />
<cc1:CtlText id="txtCarBillNote" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
