<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.CurrWareHouseAll" %>
<form id="Form1" runat="server">
<map name="Map"><%= strHTML %></map><%= strCityNo %><%= img %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
