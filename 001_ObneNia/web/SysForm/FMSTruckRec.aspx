<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSTruckRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtCarBillFlowNo" runat="server" Width="300" />
<cc1:CtlText id="txtCarCode" runat="server" Width="300" />
<cc1:CtlConst id="ctCarBillStatus" runat="server" Width="300" />
<cc1:CtlConst id="ctCarType" runat="server" Width="300" />
<cc1:CtlMT id="mtTruckCarrierNo" runat="server" Width="300" />
<cc1:CtlText id="txtDriverName1" runat="server" Width="300" />
<cc1:CtlText id="txtDriverName2" runat="server" Width="300" />
<cc1:CtlText id="txtLoadAddress" runat="server" Width="300" />
<cc1:CtlText id="txtDestAddress" runat="server" Width="300" />
<cc1:CtlDate id="dtCarPreDepartDate" runat="server" Width="300" />
<cc1:CtlDate id="dtCarActDepartDate" runat="server" Width="300" />
<cc1:CtlMT id="mtOpNo" runat="server" Width="300" />
<cc1:CtlDate id="dtOPDate" runat="server" Width="300" />
<cc1:CtlText id="txtOPNote" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
