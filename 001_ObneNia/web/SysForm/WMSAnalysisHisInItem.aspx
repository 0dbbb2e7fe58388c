<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSAnalysisHisInItem" %>
<form id="Form1" runat="server">
<cc1:CtlDate id="dtDateFrom" runat="server" Width="300" />
<cc1:CtlDate id="dtDateTo" runat="server" Width="300" />
<cc1:CtlText id="txtItemStyleNo" runat="server" Width="300" />
<cc1:CtlText id="txtItemCodeNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtWareHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtItemCargoNo" runat="server" Width="300" />
<cc1:CtlText id="txtMaterialNameC" runat="server" Width="300" />
<cc1:CtlText id="txtInItemMatch1No" runat="server" Width="300" />
<cc1:CtlText id="txtInItemMatch2No" runat="server" Width="300" />
<cc1:CtlText id="txtInItemMatch7No" runat="server" Width="300" />
<cc1:CtlListViewGrid id="CtlListviewGrid1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
