<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTEmployeeDriverRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtEmployeeNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtEmployeeNameC" runat="server" Width="300" />
<cc1:CtlText id="txtEmployeeNameE" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlText id="txtEMail" runat="server" Width="300" />
<cc1:CtlText id="txtMobile" runat="server" Width="300" />
<cc1:CtlText id="txtTel" runat="server" Width="300" />
<cc1:CtlText id="txtIDCode" runat="server" Width="300" />
<cc1:CtlMT id="mtClassNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMTCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnNew1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
