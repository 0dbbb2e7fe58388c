<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SvcInMainLstPicViewNew" %>
<form id="Form1" runat="server">
<%= strCRMBaseNo %><%= strCRMAgreementNo %><%= strQuotedPriceCode %><%= strVisitcode %>
<asp:DataList id="DataList1" runat="server"><ItemTemplate><img src='<%# GetPosition(Eval("PicPath", "{0}"), Convert.ToInt32(Eval("PicFromType"))) %>' /></ItemTemplate></asp:DataList>
<cc1:CtlButton id="BtnBack" runat="server" />
<cc1:CtlListView id="Ctllistview1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
