<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysDeskTopUserSet" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtEmployeeNo" runat="server" Width="300" />
<cc1:CtlText id="txtEmployeeNameC" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
