<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.GPSMapLinerAnalysis" %>
<form id="Form1" runat="server">
<cc1:CtlDate id="dtTrkBeginDate" runat="server" Width="300" />
<cc1:CtlDate id="dtTrkBeginDate1" runat="server" Width="300" />
<input type="button" id="BtnSearch" runat="server" />
<%= strAllCarLoc %><%= OrderAttSQL %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
