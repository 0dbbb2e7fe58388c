<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSCarBillRecNew" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtCarBillCode" runat="server" Width="300" />
<cc1:CtlText id="txtCarCode" runat="server" Width="300" />
<cc1:CtlConst id="ctCarBillStatus" runat="server" Width="300" />
<cc1:CtlMT id="mtTruckCarrierNo" runat="server" Width="300" />
<cc1:CtlMT id="txtDriverName1" runat="server" Width="300" />
<cc1:CtlMT id="txtDriverName2" runat="server" Width="300" />
<cc1:CtlText id="txtLoadAddress" runat="server" Width="300" />
<cc1:CtlText id="txtDestAddress" runat="server" Width="300" />
<cc1:CtlDate id="dtCarPreDepartDate" runat="server" Width="300" />
<cc1:CtlDate id="dtCarActDepartDate" runat="server" Width="300" />
<cc1:CtlText id="txtDriverMobile" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmDistanceStd" runat="server" Width="300" />
<cc1:CtlNumber id="nmDistanceReal" runat="server" Width="300" />
<cc1:CtlNumber id="nmMeterStart" runat="server" Width="300" />
<cc1:CtlNumber id="nmMeterEnd" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlNumber id="nmOilStd" runat="server" Width="300" />
<cc1:CtlNumber id="nmOilReal" runat="server" Width="300" />
<cc1:CtlText id="txtCarBillNote" runat="server" Width="300" />
<cc1:CtlListView id="Ctllistview1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
