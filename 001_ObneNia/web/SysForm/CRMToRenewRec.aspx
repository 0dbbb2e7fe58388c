<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.CRMToRenewRec" %>
<form id="Form1" runat="server">
<cc1:CtlDate id="dtDeadlineDate" runat="server" Width="300" />
<cc1:CtlDate id="dtDeadlineEndDate" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
