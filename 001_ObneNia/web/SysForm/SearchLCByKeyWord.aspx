<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SearchLCByKeyWord" %>
<head id="Head1" runat="server"></head>
<form id="form1" runat="server">
<table id="table1" runat="server"></table>
<asp:TextBox id="txtKeyWords" runat="server" />
<asp:ImageButton id="ImgBtnSearch" runat="server" />
<asp:DataList id="DataList1" runat="server"><ItemTemplate><%# Eval("WareHouseNo") %> <%# Eval("WareHouseNameC") %> <%# Eval("InItemCargoName") %> <%# Eval("PcsQty") %> <%# Eval("PkgQty") %> <%# Eval("PalletCount") %></ItemTemplate></asp:DataList>
<asp:DataList id="DataList2" runat="server"><ItemTemplate><%# Eval("WareHouseNo") %> <%# Eval("WareHouseNameC") %> <%# Eval("ObjectNameC") %> <%# Eval("PcsQty") %> <%# Eval("PkgQty") %> <%# Eval("PalletCount") %></ItemTemplate></asp:DataList>
<asp:DataList id="DataList3" runat="server"><ItemTemplate><%# Eval("WareHouseNo") %> <%# Eval("WareHouseNameC") %></ItemTemplate></asp:DataList>
<%= strTitle %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
