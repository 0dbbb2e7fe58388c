<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSSubTruckBillRec" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctStatusTruckFlag" runat="server" Width="300" />
<cc1:CtlNumber id="nmDistantCount" runat="server" Width="300" />
<cc1:CtlText id="txtTruckCode" runat="server" Width="300" />
<cc1:CtlText id="txtSendCompanyNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlText id="txtClassNo" runat="server" Width="300" />
<cc1:CtlText id="txtRetComPanyNo" runat="server" Width="300" />
<cc1:CtlConst id="ctTruckCarType" runat="server" Width="300" />
<cc1:CtlConst id="ctTruckBillType" runat="server" Width="300" />
<cc1:CtlNumber id="nmBadQtyCount" runat="server" Width="300" />
<cc1:CtlConst id="ctTruckCarType1" runat="server" Width="300" />
<cc1:CtlConst id="ctCarStatus" runat="server" Width="300" />
<cc1:CtlNumber id="nmCarQtyCount" runat="server" Width="300" />
<cc1:CtlMT id="mtTruckCompanyNo" runat="server" Width="300" />
<cc1:CtlDate id="dtTrkResultDate" runat="server" Width="300" />
<cc1:CtlNumber id="nmTrkQtyCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmTrkWeightCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmTrkVolumnCount" runat="server" Width="300" />
<cc1:CtlText id="txtGettingAddress" runat="server" Width="300" />
<cc1:CtlText id="txtTrkLinkMan" runat="server" Width="300" />
<cc1:CtlText id="txtTrkTel" runat="server" Width="300" />
<cc1:CtlDate id="dtGetBegDate" runat="server" Width="300" />
<cc1:CtlText id="txtSendingAddress" runat="server" Width="300" />
<cc1:CtlText id="txtSendContactor" runat="server" Width="300" />
<cc1:CtlText id="txtSendTel" runat="server" Width="300" />
<cc1:CtlDate id="dtSendBegDate" runat="server" Width="300" />
<cc1:CtlText id="txtTruckNote" runat="server" Width="300" />
<cc1:CtlText id="txtProcessNote" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnNew1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
