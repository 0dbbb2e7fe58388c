<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSFreightRecord" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtGoodsTrafficRecordCode" runat="server" Width="300" />
<cc1:CtlText id="txtGoodsTrafficRecordUnit" runat="server" Width="300" />
<cc1:CtlMT id="mtGoodsTrafficRecordPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtGoodsTrafficRecordDate" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<%= strMsg %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
