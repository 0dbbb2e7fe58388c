<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSInItemRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtInItemCargoNo" runat="server" Width="300" />
<cc1:CtlText id="txtInItemCargoNo" runat="server" Width="300" />
<cc1:CtlText id="txtInItemStyleNo" runat="server" Width="300" />
<cc1:CtlText id="txtInItemCodeNo" runat="server" Width="300" />
<cc1:CtlText id="txtInItemHSCode" runat="server" Width="300" />
<cc1:CtlText id="txtInItemCode" runat="server" Width="300" />
<cc1:CtlText id="txtInItemColor" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPackageQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmInQtyPrePackage" runat="server" Width="300" />
<cc1:CtlText id="txtInItemCargoModel" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemPri" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemAmount" runat="server" Width="300" />
<cc1:CtlText id="txtPackageName" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemLength" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemWidth" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemHeight" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemVolumn" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemTolVol" runat="server" Width="300" />
<cc1:CtlText id="txtInItemLocation" runat="server" Width="300" />
<cc1:CtlConst id="ctInItemStatus" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemWeight" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemNetWt" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemTolWt" runat="server" Width="300" />
<cc1:CtlConst id="ctItemLock" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemPCSPerPallet" runat="server" Width="300" />
<cc1:CtlConst id="ctCustomType" runat="server" Width="300" />
<cc1:CtlDate id="dtProductionDate" runat="server" Width="300" />
<cc1:CtlText id="txtInItemMatch1No" runat="server" Width="300" />
<cc1:CtlText id="txtInItemMatch2No" runat="server" Width="300" />
<cc1:CtlText id="txtInItemMatch3No" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPreItemQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemOutQty" runat="server" Width="300" />
<cc1:CtlNumber id="InItemOutPkgQty" runat="server" Width="300" />
<cc1:CtlText id="txtInItemNote" runat="server" Width="300" />
<cc1:CtlDate id="dtExpiryDate" runat="server" Width="300" />
<cc1:CtlDate id="dtOverDate" runat="server" Width="300" />
<cc1:CtlMT id="mtOverPersonNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemType" runat="server" Width="300" />
<cc1:CtlText id="nmInItemDesc" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnNew1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
