<%@ Page Language="C#" AutoEventWireup="true" Inherits="ObneNia.FinAutomaticLessenRec" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmkxfeeamout" runat="server" Width="300" />
<cc1:CtlNumber id="nmUnOverFeeAmount" runat="server" Width="300" />
<cc1:CtlNumber id="nmOverFeeAmount" runat="server" Width="300" />
<cc1:CtlDate id="dtCommitDate" runat="server" Width="300" />
<cc1:CtlText id="txtVoucherNote" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
