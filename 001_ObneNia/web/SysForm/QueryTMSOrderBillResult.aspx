<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.QueryTMSOrderBillResult" %>
<head id="Head1" runat="server"></head>
<form id="form1" runat="server">
<asp:Label id="labRecordCount" runat="server" />
<asp:Repeater id="rDataList" runat="server"><ItemTemplate><%# Eval("ID") %> <%# Eval("CustomerNo") %> <%# Eval("MakingDate") %> <%# Eval("QuantityCount") %> <%# Eval("WeightCount") %> <%# Eval("VolumnCount") %> <%# Eval("ArriveDate") %> <%# Eval("OverDate") %> <%# Eval("LinerNo") %> <%# Eval("LoadAreaNo") %> <%# Eval("DestAreaNo") %> <%# Eval("CustomerCode") %><br /></ItemTemplate></asp:Repeater>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
