<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTDepartment" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtDepartmentNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlMT id="mtLocatePortNo" runat="server" Width="300" />
<cc1:CtlMT id="mtFatherNo" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlConst id="ctBaseCurrType" runat="server" Width="300" />
<cc1:CtlText id="txtDepartmentNameC" runat="server" Width="300" />
<cc1:CtlText id="txtDepartmentNameE" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtRMBBankName" runat="server" Width="300" />
<cc1:CtlMT id="mtCompanyNo" runat="server" Width="300" />
<cc1:CtlText id="txtRMBBankCode" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<cc1:CtlText id="txtUSDBankName" runat="server" Width="300" />
<cc1:CtlText id="txtUSDBankCode" runat="server" Width="300" />
<cc1:CtlMT id="mtLeaderNo" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
