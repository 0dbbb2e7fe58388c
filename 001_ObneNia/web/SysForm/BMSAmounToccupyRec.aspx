<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.BMSAmounToccupyRec" %>
<form id="Form2" runat="server">
<cc1:CtlNumber id="nmKYYE" runat="server" Width="300" />
<cc1:CtlNumber id="nmSYJE" runat="server" Width="300" />
<cc1:CtlConst id="ctLockFeeFlag" runat="server" Width="300" />
<cc1:CtlNumber id="nmZYJE" runat="server" Width="300" />
<input type="button" id="BtnOccmouy" runat="server" />
<input type="button" id="BtnUnOccmouy" runat="server" />
<cc1:CtlListView id="Ctllistview1" runat="server" />
<input type="button" id="BtnVou" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
