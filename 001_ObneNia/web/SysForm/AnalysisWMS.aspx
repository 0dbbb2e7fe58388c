<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.AnalysisWMS" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtWareHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtItemCargoNo" runat="server" Width="300" />
<cc1:CtlText id="txtItemStyleNo" runat="server" Width="300" />
<cc1:CtlDate id="dtDateFrom" runat="server" Width="300" />
<cc1:CtlDate id="dtDateTo" runat="server" Width="300" />
<cc1:CtlText id="txtMaterialNameC" runat="server" Width="300" />
<cc1:CtlQuery id="CtlQuery1" runat="server" />
<cc1:CtlListViewMy id="Ctllistview1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
