<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TrkTraceCarBillRec" %>
<head id="Head1" runat="server"></head>
<form id="Form2" runat="server">
<cc1:CtlText id="txtCarBillFlowNo" runat="server" Width="300" />
<cc1:CtlConst id="ctCurrCBLStatus" runat="server" Width="300" />
<cc1:CtlConst id="ctTraceVisType" runat="server" Width="300" />
<cc1:CtlNumber id="nmTrcLongitude" runat="server" Width="300" />
<cc1:CtlNumber id="nmTrcLatitude" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtTraceAddress" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlDate id="dtShowDate" runat="server" Width="300" />
<cc1:CtlText id="txtTraceNote" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<%= lType %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
