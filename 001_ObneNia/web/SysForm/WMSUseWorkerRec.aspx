<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSUseWorkerRec" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctWorkerType" runat="server" Width="300" />
<cc1:CtlMT id="mtWorkerNo" runat="server" Width="300" />
<cc1:CtlText id="txtRepairCode" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalWorkerCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmUnitPrice" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalAmount" runat="server" Width="300" />
<cc1:CtlText id="txtWorkerNote" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnNew1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
