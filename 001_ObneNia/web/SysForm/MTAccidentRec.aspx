<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTAccidentRec" %>
<form id="Form2" runat="server">
<cc1:CtlText id="txtAccidentNo" runat="server" Width="300" />
<cc1:CtlText id="txtAcdNameC" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctSubLevel" runat="server" Width="300" />
<cc1:CtlText id="txtAcdNameE" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingdate" runat="server" Width="300" />
<cc1:CtlConst id="ctAccidentType" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtFatherNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmAcdSysPoint" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
