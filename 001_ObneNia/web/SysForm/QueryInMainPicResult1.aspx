<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.QueryInMainPicResult1" %>
<head id="Head1" runat="server"></head>
<form id="form1" runat="server">
<asp:Label id="labRecordCount" runat="server" />
<asp:Repeater id="rDataList" runat="server"><ItemTemplate><%# Eval("InMainID") %> <%# Eval("Customer") %>
<asp:Repeater runat="server" DataSource='<%# Eval("Pics", "{0}").Split(";\r\n".ToCharArray(), StringSplitOptions.RemoveEmptyEntries) %>'><ItemTemplate><img src='<%# GetPath() + Container.DataItem %>' /></ItemTemplate></asp:Repeater>
</ItemTemplate></asp:Repeater>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
