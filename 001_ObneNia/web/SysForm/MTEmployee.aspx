<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTEmployee" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtEmployeeNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlText id="txtFlowCode" runat="server" Width="300" />
<cc1:CtlText id="txtEmployeeNameC" runat="server" Width="300" />
<cc1:CtlText id="txtEmployeeNameE" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlText id="txtIDCode" runat="server" Width="300" />
<cc1:CtlText id="txtPassword" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<cc1:CtlText id="txtPosition" runat="server" Width="300" />
<cc1:CtlText id="txtProfession" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtMobile" runat="server" Width="300" />
<cc1:CtlText id="txtTel" runat="server" Width="300" />
<cc1:CtlText id="txtTelBranch" runat="server" Width="300" />
<cc1:CtlText id="txtEMail" runat="server" Width="300" />
<cc1:CtlMT id="mtSectionNo" runat="server" Width="300" />
<cc1:CtlConst id="ctMarrigeType" runat="server" Width="300" />
<cc1:CtlText id="txtAddress" runat="server" Width="300" />
<cc1:CtlDate id="dtBirthDate" runat="server" Width="300" />
<cc1:CtlText id="txtIDAddress" runat="server" Width="300" />
<cc1:CtlDate id="dtWorkDate" runat="server" Width="300" />
<cc1:CtlText id="txtCity" runat="server" Width="300" />
<cc1:CtlConst id="ctSexType" runat="server" Width="300" ConstType="12" />
<cc1:CtlMT id="mtMTCustomerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtContactNo" runat="server" Width="300" />
<cc1:CtlMT id="mtWareHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtClassNo" runat="server" Width="300" />
<cc1:CtlMT id="mtTMSSiteNo" runat="server" Width="300" />
<cc1:CtlCheckList id="chkEmployeeType" runat="server" />
<cc1:CtlText id="txtEmployeeNote" runat="server" Width="300" />
<cc1:CtlConst id="ctPwdChangeType" runat="server" Width="300" />
<cc1:CtlConst id="ctUserLockType" runat="server" Width="300" />
<cc1:CtlConst id="ctUserType" runat="server" Width="300" ConstType="23" />
<cc1:CtlCheckList id="chkInetFlag" runat="server" />
<cc1:CtlCheckList id="chkTimeInetWeek" runat="server" />
<cc1:CtlCheckList id="chkTimeInet" runat="server" />
<cc1:CtlCheckList id="chkParalelType" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
