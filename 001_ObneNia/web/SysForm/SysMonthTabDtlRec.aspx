<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysMonthTabDtlRec" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmMonthTabDtlType" runat="server" Width="300" />
<input type="button" id="BtnNew" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlNumber id="nmMonthGrpIdx" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
