<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOPInMain" %>
<form id="form1" runat="server">
<asp:TextBox id="TextBox1" runat="server" />
<asp:Image id="Image1" runat="server" />
<asp:ImageButton id="ImgBtnChange" runat="server" />
<asp:Image id="Image3" runat="server" />
<div id="ShowAD" runat="server"></div>
<asp:TextBox id="txtKeyWords" runat="server" />
<asp:ImageButton id="ImgBtnSearch" runat="server" />
<asp:DataList id="DataList1" runat="server"><ItemTemplate><a href='<%# GetPosition(Eval("LocationNo", "{0}")) %>'><%# Eval("PalletCode") %></a></ItemTemplate></asp:DataList>
<%= strDisHtml %><%= strImg %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
