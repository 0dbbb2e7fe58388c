<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysExchRateRec" %>
<form id="Form1" runat="server">
<cc1:CtlDate id="dtExchDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctCurrInit" runat="server" Width="300" />
<cc1:CtlConst id="ctCurrTo" runat="server" Width="300" />
<cc1:CtlNumber id="nmExchRate" runat="server" Width="300" />
<cc1:CtlText id="txtExchNote" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
