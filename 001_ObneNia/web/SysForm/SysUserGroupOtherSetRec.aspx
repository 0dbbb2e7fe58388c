<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysUserGroupOtherSetRec" %>
<form id="Form1" runat="server">
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlConst id="cRelationType" runat="server" Width="300" />
<cc1:CtlText id="txtMyValue" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
