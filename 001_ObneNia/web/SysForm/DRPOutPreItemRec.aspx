<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.DRPOutPreItemRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtOutPreItemCargoNo" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreItemCargoNo" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreItemStyleNo" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreItemCodeNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPrePackageQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPreQtyPerPackage" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPreItemQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPreItemPri" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPreItemAmount" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreItemCargoModel" runat="server" Width="300" />
<cc1:CtlText id="txtPackageName" runat="server" Width="300" />
<cc1:CtlNumber id="nmInStockPkgQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmInStockItemQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPreItemOutQty" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreItemCode" runat="server" Width="300" />
<cc1:CtlNumber id="nmReadyPkgQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmReadyItemQty" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreItemColor" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreItemHSCode" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreItemDesc" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreItemNote" runat="server" Width="300" />
<cc1:CtlConst id="ctOutPreItemTye" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnNew1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
