<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSTsImpStkRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtImpStkMainFlowNo" runat="server" Width="300" />
<cc1:CtlText id="txtImpStkMainCode" runat="server" Width="300" />
<cc1:CtlConst id="ctImpMainType" runat="server" Width="300" />
<cc1:CtlConst id="ctImpMainStatus" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtWareHouseNo" runat="server" Width="300" />
<cc1:CtlConst id="ctConfirmFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtConfirmDate" runat="server" Width="300" />
<cc1:CtlMT id="mtConfirmPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlText id="txtImpMainNote" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
