<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.VisualPallet" %>
<form id="form1" runat="server">
<asp:DataList id="DataList1" runat="server"><ItemTemplate><%# Eval("ObjectNameC") %> <%# Eval("MaterialNameC") %> <%# Eval("InMainDate") %> <%# Eval("PalletInCount") %> <%# Eval("PackageQty") %> <%# Eval("OutPcsQty") %> <%# Eval("OutPkgQty") %></ItemTemplate></asp:DataList>
<%= strLoctionNo %><%= strPalletBarCode %><%= strPalletCode %><%= strUseCount %><%= strPalletPkgQty %><%= strPalletPcsQty %><%= strOutPcsQty %><%= strOutPkgQty %><%= strStockPcsQty %><%= strStockPkgQty %><%= strFatherNo %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
