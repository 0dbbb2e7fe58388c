<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MessageSendRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlText id="txtSubstract" runat="server" Width="300" />
<cc1:CtlText id="txtContent" runat="server" Width="300" />
<cc1:CtlNumber id="nmLevelCount" runat="server" Width="300" />
<cc1:CtlConst id="ctMessageType" runat="server" Width="300" />
<cc1:CtlDate id="dtValidToDate" runat="server" Width="300" />
<cc1:CtlText id="txtMsgNote" runat="server" Width="300" />
<cc1:CtlText id="txtHTMLLink" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctAutoDelFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctMSGStatus" runat="server" Width="300" />
<cc1:CtlDate id="dtValidFromDate" runat="server" Width="300" />
<cc1:CtlListView id="CtlListView1" runat="server" FormIndex="3203" />
<cc1:CtlListView id="CtlListView2" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnSend" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
