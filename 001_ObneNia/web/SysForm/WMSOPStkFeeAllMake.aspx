<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOPStkFeeAllMake" %>
<head id="Head1" runat="server"></head>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtWarehouseNo" runat="server" Width="300" />
<cc1:CtlDate id="dtFeeFromDate" runat="server" Width="300" />
<cc1:CtlDate id="dtFeeToDate" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
