<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.VisualCityWareHouse" %>
<form id="Form1" runat="server">
<asp:DataList id="DataList1" runat="server"><ItemTemplate><a href='<%# GetPosition(Eval("ObjectNo", "{0}")) %>'><%# Eval("ObjectNameC") %></a></ItemTemplate></asp:DataList>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
