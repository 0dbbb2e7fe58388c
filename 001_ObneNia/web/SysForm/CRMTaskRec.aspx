<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.CRMTaskRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtCRMTaskNo" runat="server" Width="300" />
<cc1:CtlText id="txtCRMTaskNameC" runat="server" Width="300" />
<cc1:CtlText id="txtCRMTaskNameE" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlText id="txtTaskContent" runat="server" Width="300" />
<cc1:CtlConst id="ctTaskCondition" runat="server" Width="300" />
<cc1:CtlMT id="mtCRMProObjectNo" runat="server" Width="300" />
<cc1:CtlMT id="mtTaskFunctionaryNo" runat="server" Width="300" />
<cc1:CtlDate id="dtTaskBeginDate" runat="server" Width="300" />
<cc1:CtlDate id="dtTaskoverDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingdate" runat="server" Width="300" />
<cc1:CtlMT id="mtLastpersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLastDate" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
