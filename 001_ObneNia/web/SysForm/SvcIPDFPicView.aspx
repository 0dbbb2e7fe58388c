<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SvcIPDFPicView" %>
<form id="Form1" runat="server">
<asp:DataList id="DataList1" runat="server"><ItemTemplate><a href='<%# GetPosition(Eval("PicPath", "{0}")) %>'><%# Eval("PicFileName") %></a></ItemTemplate></asp:DataList>
<cc1:CtlButton id="BtnBack" runat="server" />
<cc1:CtlListView id="Ctllistview1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
