<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOpOutBarCodeRec" %>
<form id="Form1" runat="server">
<asp:ImageButton id="ImageButton1" runat="server" />
<cc1:CtlText id="txtDtlBarCode" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
