<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysCodeMake" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctCodeType" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlText id="txtMstCodeFrom" runat="server" Width="300" />
<cc1:CtlText id="txtMstCodeTo" runat="server" Width="300" />
<cc1:CtlMT id="mtWareHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCarrierNo" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
