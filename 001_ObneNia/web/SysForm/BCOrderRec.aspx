<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.BCOrderRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtBCOrderFlowNo" runat="server" Width="300" />
<cc1:CtlMT id="mtBCOrderObjectNo" runat="server" Width="300" />
<cc1:CtlMT id="mtBCOrderCargoNo" runat="server" Width="300" />
<cc1:CtlText id="txtBCOrderCode" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlDate id="dtBCOrderDate" runat="server" Width="300" />
<cc1:CtlConst id="ctBCOrderOverFlag" runat="server" Width="300" />
<cc1:CtlMT id="mtBCOrderOverPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtBCOrderOverDate" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlText id="txtBCOrderNote" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmMakeCount" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
