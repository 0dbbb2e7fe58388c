<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysTaskDetailRec" %>
<form id="Form2" runat="server">
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlConst id="ctPeroidType" runat="server" Width="300" />
<cc1:CtlConst id="ctDailyType" runat="server" Width="300" />
<cc1:CtlConst id="ctTimeUntilType" runat="server" Width="300" />
<cc1:CtlNumber id="nmInterval" runat="server" Width="300" />
<cc1:CtlDate id="dtLastRunDate" runat="server" Width="300" />
<cc1:CtlDate id="dtNextRunDate" runat="server" Width="300" />
<cc1:CtlConst id="ctResultFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtTime" runat="server" Width="300" />
<cc1:CtlText id="txtPlugInName" runat="server" Width="300" />
<cc1:CtlText id="txtErrorNote" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
