<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.JXCOutPreItemRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtOutPreItemCargoNo" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreItemColor" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPreItemQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPreItemPri" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPreItemAmount" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPrePackageQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmOutPreQtyPerPackage" runat="server" Width="300" />
<cc1:CtlMT id="mtOutPreItemPkgPackge" runat="server" Width="300" />
<cc1:CtlText id="txtOutPreItemNote" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
