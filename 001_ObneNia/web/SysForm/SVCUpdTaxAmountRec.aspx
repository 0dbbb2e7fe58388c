<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SVCUpdTaxAmountRec" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctTaxRateType" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalFeeAmount" runat="server" Width="300" />
<cc1:CtlNumber id="nmTaxAmount" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalTaxAmount" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
