<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysMonthAlertRec" %>
<form id="Form1" runat="server">
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlMT id="mtToPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtPrvAttSQL" runat="server" Width="300" />
<cc1:CtlConst id="ctInnerMSGFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctCargoMSNFlag" runat="server" Width="300" />
<cc1:CtlText id="txtCargoMSNName" runat="server" Width="300" />
<cc1:CtlConst id="ctEmailFlag" runat="server" Width="300" />
<cc1:CtlText id="txtEmailName" runat="server" Width="300" />
<cc1:CtlConst id="ctSMSFlag" runat="server" Width="300" />
<cc1:CtlText id="txtSMSName" runat="server" Width="300" />
<cc1:CtlText id="txtSendNote" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtLastExecDate" runat="server" Width="300" />
<cc1:CtlConst id="ctFrequencyType" runat="server" Width="300" />
<cc1:CtlConst id="ctFrequencyDay" runat="server" Width="300" />
<cc1:CtlNumber id="nmSysPrtFileID" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
