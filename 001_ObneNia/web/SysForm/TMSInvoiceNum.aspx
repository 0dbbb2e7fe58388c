<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSInvoiceNum" %>
<head id="Head1" runat="server"></head>
<form id="Form2" runat="server">
<cc1:CtlText id="txtAccountCode" runat="server" Width="300" />
<cc1:CtlNumber id="nmInvoiceFrom" runat="server" Width="300" />
<cc1:CtlNumber id="numInvoiceTo" runat="server" Width="300" />
<cc1:CtlNumber id="nmInvoiceFrom1" runat="server" Width="300" />
<cc1:CtlNumber id="numInvoiceTo1" runat="server" Width="300" />
<cc1:CtlNumber id="nmInvoiceFrom2" runat="server" Width="300" />
<cc1:CtlNumber id="numInvoiceTo2" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
