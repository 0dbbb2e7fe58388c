<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysCodeRec" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctCodeType" runat="server" Width="300" />
<cc1:CtlText id="txtMstCode" runat="server" Width="300" />
<cc1:CtlText id="txtSubCode" runat="server" Width="300" />
<cc1:CtlConst id="ctUseFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtUseDate" runat="server" Width="300" />
<cc1:CtlMT id="mtUsePersonNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlText id="txtUseNote" runat="server" Width="300" />
<cc1:CtlMT id="mtWareHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCarrierNo" runat="server" Width="300" />
<input type="button" id="BtnNew" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
