<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysTaskRec" %>
<form id="Form1" runat="server">
<cc1:CtlListView id="Ctllistview1" runat="server" FormIndex="3106" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlText id="txtTaskName" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlDate id="dtValidToDate" runat="server" Width="300" />
<cc1:CtlText id="txtTaskNote" runat="server" Width="300" />
<cc1:CtlConst id="ctTaskType" runat="server" Width="300" />
<cc1:CtlText id="txtCron" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtCronNote" runat="server" Width="300" />
<cc1:CtlText id="txtResultType" runat="server" Width="300" />
<cc1:CtlDate id="dtLastRunDate" runat="server" Width="300" />
<cc1:CtlText id="txtPlugInName" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
