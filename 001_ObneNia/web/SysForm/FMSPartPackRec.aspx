<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSPartPackRec" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmConDetailID" runat="server" Width="300" />
<cc1:CtlNumber id="nmConQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmConWt" runat="server" Width="300" />
<cc1:CtlNumber id="nmConVol" runat="server" Width="300" />
<cc1:CtlText id="txtHSCODE" runat="server" Width="300" />
<cc1:CtlText id="txtCargoNameC" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
