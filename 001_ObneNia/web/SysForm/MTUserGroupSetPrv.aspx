<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTUserGroupSetPrv" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtUserGroupNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtUserGroupNameC" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlText id="txtUserGroupNameE" runat="server" Width="300" />
<cc1:CtlNumber id="nmPrvLevel" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<cc1:CtlListView id="Ctllistview1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
