<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTLocationRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtLocationNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtLocationNameC" runat="server" Width="300" />
<cc1:CtlConst id="ctLocationType" runat="server" Width="300" />
<cc1:CtlText id="txtLocationNameE" runat="server" Width="300" />
<cc1:CtlConst id="ctLocationClass" runat="server" Width="300" />
<cc1:CtlMT id="mtWareHouseNo" runat="server" Width="300" />
<cc1:CtlConst id="ctLCStatus" runat="server" Width="300" />
<cc1:CtlMT id="mtFatherNo" runat="server" Width="300" />
<cc1:CtlConst id="ctLCTemType" runat="server" Width="300" />
<cc1:CtlConst id="ctCargoType" runat="server" Width="300" />
<cc1:CtlConst id="ctMixCargoFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctMixOrderFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctMixPalletFlag" runat="server" Width="300" />
<cc1:CtlText id="txtLCRegion" runat="server" Width="300" />
<cc1:CtlText id="txtLCLocation" runat="server" Width="300" />
<cc1:CtlText id="txtLCFloor" runat="server" Width="300" />
<cc1:CtlText id="txtLCColumn" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtFixCargoNo" runat="server" Width="300" />
<cc1:CtlMT id="mtFixPackageID" runat="server" Width="300" />
<cc1:CtlNumber id="nmLCVolumn" runat="server" Width="300" />
<cc1:CtlNumber id="nmLCWeight" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlNumber id="nmLocationLength" runat="server" Width="300" />
<cc1:CtlNumber id="nmLocationWidth" runat="server" Width="300" />
<cc1:CtlNumber id="nmLocationHeight" runat="server" Width="300" />
<cc1:CtlText id="txtLineOut" runat="server" Width="300" />
<cc1:CtlText id="txtLineCheck" runat="server" Width="300" />
<cc1:CtlText id="txtRalateLocationNo" runat="server" Width="300" />
<cc1:CtlText id="txtBarCode" runat="server" Width="300" />
<cc1:CtlNumber id="nmPalletID" runat="server" Width="300" />
<cc1:CtlNumber id="nmPrePalletID" runat="server" Width="300" />
<cc1:CtlText id="txtCargoNoY" runat="server" Width="300" />
<cc1:CtlText id="txtCargoNoN" runat="server" Width="300" />
<cc1:CtlNumber id="nmLCTop" runat="server" Width="300" />
<cc1:CtlNumber id="nmLCLeft" runat="server" Width="300" />
<cc1:CtlNumber id="nmLCLen" runat="server" Width="300" />
<cc1:CtlNumber id="nmLCWid" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
