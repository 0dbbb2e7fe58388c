<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTDriveRec" %>
<head id="Head1" runat="server"></head>
<form id="Form1" runat="server">
<cc1:CtlText id="txtDriverNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtDriverNameC" runat="server" Width="300" />
<cc1:CtlText id="txtDriverNameE" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlMT id="mtObjectNo" runat="server" Width="300" />
<cc1:CtlMT id="mtEmployeeNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtSectionNo" runat="server" Width="300" />
<cc1:CtlText id="txtIDCode" runat="server" Width="300" />
<cc1:CtlText id="txtMobile" runat="server" Width="300" />
<cc1:CtlText id="txtAddress" runat="server" Width="300" />
<cc1:CtlText id="txtEmail" runat="server" Width="300" />
<cc1:CtlText id="txtIDAddress" runat="server" Width="300" />
<cc1:CtlDate id="dtWorkDate" runat="server" Width="300" />
<cc1:CtlDate id="dtBirthDate" runat="server" Width="300" />
<cc1:CtlConst id="lMarrigeType" runat="server" Width="300" />
<cc1:CtlText id="txtProfession" runat="server" Width="300" />
<cc1:CtlText id="txttel" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<asp:CustomValidator id="CustomValidator1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<%= strCheckForm %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
