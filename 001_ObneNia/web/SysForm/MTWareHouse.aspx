<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTWareHouse" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtWareHouseNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtWareHouseNameC" runat="server" Width="300" />
<cc1:CtlText id="txtWareHouseNameE" runat="server" Width="300" />
<cc1:CtlMT id="mtFatherNo" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlMT id="mtWSObjectNo" runat="server" Width="300" />
<cc1:CtlConst id="ctWareHouseType" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalArea" runat="server" Width="300" />
<cc1:CtlNumber id="nmStandardArea" runat="server" Width="300" />
<cc1:CtlNumber id="nmStandardHei" runat="server" Width="300" />
<cc1:CtlNumber id="nmStandardRow" runat="server" Width="300" />
<cc1:CtlNumber id="nmStandardCol" runat="server" Width="300" />
<cc1:CtlNumber id="nmStandardFloor" runat="server" Width="300" />
<cc1:CtlNumber id="nmStandardVol" runat="server" Width="300" />
<cc1:CtlNumber id="nmStandardWT" runat="server" Width="300" />
<cc1:CtlNumber id="nmStandardPalletQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmStandardQty" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSectionNo" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<cc1:CtlListView id="Ctllistview3" runat="server" FormIndex="3202" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
