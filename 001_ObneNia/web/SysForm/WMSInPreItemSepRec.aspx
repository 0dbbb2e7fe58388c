<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSInPreItemSepRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtInPreItemCargoNo" runat="server" Width="300" />
<cc1:CtlText id="txtInPreItemStyleNo" runat="server" Width="300" />
<cc1:CtlText id="txtInPreItemCodeNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreItemQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreItemTolVol" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreItemTolWt" runat="server" Width="300" />
<cc1:CtlText id="txtInPreItemHSCode" runat="server" Width="300" />
<cc1:CtlText id="strInPreItemMatch1No" runat="server" Width="300" />
<cc1:CtlText id="txtInPreItemNote" runat="server" Width="300" />
<cc1:CtlText id="txtInPreItemCode" runat="server" Width="300" />
<cc1:CtlDate id="dtProductionDate" runat="server" Width="300" />
<cc1:CtlDate id="dtKeepDate" runat="server" Width="300" />
<cc1:CtlText id="strCheckNumber" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreItemLength" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreItemWidth" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreItemHeight" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreItemVolumn" runat="server" Width="300" />
<cc1:CtlConst id="ctInPreItemStatus" runat="server" Width="300" />
<cc1:CtlText id="txtPackageName" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPrePackageQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreQtyPrePackage" runat="server" Width="300" />
<cc1:CtlText id="txtInPreItemCargoNo" runat="server" Width="300" />
<cc1:CtlText id="txtInPreItemCargoModel" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreItemPri" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreItemAmount" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreItemWeight" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPrePCSPerPallet" runat="server" Width="300" />
<cc1:CtlText id="txtInPreItemColor" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreItemNetWt" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPreItemTolNt" runat="server" Width="300" />
<cc1:CtlText id="txtLocationNote" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnNew1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
