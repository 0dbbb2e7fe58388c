<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.JXCInItemRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtInItemCargoNo" runat="server" Width="300" />
<cc1:CtlText id="txtInItemColor" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemPri" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemAmount" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemOutQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmInPackageQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmInQtyPerPackage" runat="server" Width="300" />
<cc1:CtlMT id="mtInItemPkgPackge" runat="server" Width="300" />
<cc1:CtlText id="txtInItemNote" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemOutPkgQty" runat="server" Width="300" />
<cc1:CtlText id="txtInItemPackge" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
