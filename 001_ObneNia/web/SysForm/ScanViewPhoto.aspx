<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ScanViewPhoto" %>
<form id="Form1" runat="server">
<asp:DataList id="DataList1" runat="server"><ItemTemplate><img src='<%# GetPosition(Eval("PicPath", "{0}")) %>' /></ItemTemplate></asp:DataList>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
