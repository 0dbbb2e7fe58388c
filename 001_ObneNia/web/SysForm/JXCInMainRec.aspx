<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.JXCInMainRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtInMainFlowNo" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerCode" runat="server" Width="300" />
<cc1:CtlText id="txtInMainCode" runat="server" Width="300" />
<cc1:CtlMT id="mtInCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtInCustomerNo1" runat="server" Width="300" />
<cc1:CtlMT id="mtVenderNo" runat="server" Width="300" />
<cc1:CtlMT id="mtWareHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerContactor" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerTel" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerFax" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerEmail" runat="server" Width="300" />
<cc1:CtlConst id="ctInMainType" runat="server" Width="300" />
<cc1:CtlDate id="dtInMainDate" runat="server" Width="300" />
<cc1:CtlMT id="mtInPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlNumber id="nmInMainQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmInMainAmount" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtInMainNote" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
