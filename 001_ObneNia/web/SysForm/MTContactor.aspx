<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTContactor" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtContactNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtContactNameC" runat="server" Width="300" />
<cc1:CtlText id="txtContactNameE" runat="server" Width="300" />
<cc1:CtlMT id="mtObjectNo" runat="server" Width="300" />
<cc1:CtlText id="txtWorkTel1" runat="server" Width="300" />
<cc1:CtlText id="txtFaxCode1" runat="server" Width="300" />
<cc1:CtlText id="txtMobile" runat="server" Width="300" />
<cc1:CtlText id="txtEMail" runat="server" Width="300" />
<cc1:CtlText id="txtCaller" runat="server" Width="300" />
<cc1:CtlText id="txtICQ" runat="server" Width="300" />
<cc1:CtlText id="txtDepartment" runat="server" Width="300" />
<cc1:CtlText id="txtPosition" runat="server" Width="300" />
<cc1:CtlConst id="ctContactType" runat="server" Width="300" />
<cc1:CtlConst id="ctSexType" runat="server" Width="300" />
<cc1:CtlDate id="dtBirthDay" runat="server" Width="300" />
<cc1:CtlText id="txtHomeTel" runat="server" Width="300" />
<cc1:CtlConst id="ctBusinessType" runat="server" Width="300" />
<cc1:CtlConst id="ctRoleType" runat="server" Width="300" />
<cc1:CtlMT id="mtInnerEmployeeNo" runat="server" Width="300" />
<cc1:CtlText id="txtAddress" runat="server" Width="300" />
<cc1:CtlText id="txtZipCode" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<cc1:CtlText id="txtWorkTel1Branch" runat="server" Width="300" />
<cc1:CtlText id="txtHomePage" runat="server" Width="300" />
<cc1:CtlText id="txtWorkTel2" runat="server" Width="300" />
<cc1:CtlText id="txtWorkTel2Branch" runat="server" Width="300" />
<cc1:CtlText id="txtFaxCode2" runat="server" Width="300" />
<cc1:CtlText id="txtZoneCode" runat="server" Width="300" />
<cc1:CtlText id="txtCountryCode" runat="server" Width="300" />
<cc1:CtlNumber id="nmSubLevel" runat="server" Width="300" />
<cc1:CtlText id="txtFatherNo" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
