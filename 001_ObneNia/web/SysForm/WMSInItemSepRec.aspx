<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSInItemSepRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtInItemCargoNo" runat="server" Width="300" />
<cc1:CtlConst id="ctInItemStatus" runat="server" Width="300" />
<cc1:CtlMT id="mtInItemHSCode" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPackageQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmInQtyPrePackage" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemQty" runat="server" Width="300" />
<cc1:CtlDate id="dtProductionDate" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemLength" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemWidth" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemHeight" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemWeight" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemPri" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemAmount" runat="server" Width="300" />
<cc1:CtlText id="txtInItemStyleNo" runat="server" Width="300" />
<cc1:CtlText id="txtInItemColor" runat="server" Width="300" />
<cc1:CtlText id="txtInItemPickTel" runat="server" Width="300" />
<cc1:CtlText id="txtInItemNote" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnNew1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
<%= strCheckForm %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
