<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysCaptionRec" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmCaptionIndex" runat="server" Width="300" />
<cc1:CtlText id="txtCaption0" runat="server" Width="300" />
<cc1:CtlText id="txtCaption1" runat="server" Width="300" />
<cc1:CtlText id="txtCaption2" runat="server" Width="300" />
<cc1:CtlText id="txtCaption3" runat="server" Width="300" />
<cc1:CtlText id="txtCaption4" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
