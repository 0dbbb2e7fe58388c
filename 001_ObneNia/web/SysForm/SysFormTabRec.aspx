<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysFormTabRec" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmFormPageIndex" runat="server" Width="300" />
<cc1:CtlNumber id="nmFormListIndex" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtTabCaption" runat="server" Width="300" />
<cc1:CtlText id="txtTabHeight" runat="server" Width="300" />
<cc1:CtlConst id="ctTabType" runat="server" Width="300" />
<cc1:CtlText id="txtTabURL" runat="server" Width="300" />
<cc1:CtlNumber id="nmOrderIdx" runat="server" Width="300" />
<cc1:CtlText id="txtAttSQL" runat="server" Width="300" />
<cc1:CtlNumber id="nmMatchIndex" runat="server" Width="300" />
<cc1:CtlText id="txtTabPara" runat="server" Width="300" />
<cc1:CtlNumber id="nmTabCapIdx" runat="server" Width="300" />
<cc1:CtlNumber id="nmPvValIndex" runat="server" Width="300" />
<cc1:CtlNumber id="nmPvBitIndex" runat="server" Width="300" />
<cc1:CtlConst id="ctPrvLockType" runat="server" Width="300" />
<cc1:CtlText id="txtTabDesc" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
