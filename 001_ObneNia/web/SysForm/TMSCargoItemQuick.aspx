<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSCargoItemQuick" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmInPreQtyPrePackage" runat="server" Width="300" />
<cc1:CtlEditGrid id="CtlGridEdit1" runat="server" GridIdx="2452" Width="900" Height="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
