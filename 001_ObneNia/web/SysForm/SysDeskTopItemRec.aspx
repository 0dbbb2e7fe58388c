<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysDeskTopItemRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtItemName" runat="server" Width="300" />
<cc1:CtlNumber id="nmDefHeight" runat="server" Width="300" />
<cc1:CtlNumber id="nmDefWidth" runat="server" Width="300" />
<cc1:CtlText id="txtDefPrvSQL" runat="server" Width="300" />
<cc1:CtlNumber id="nmPreLevel" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlText id="txtItemDesc" runat="server" Width="300" />
<cc1:CtlText id="txtItemUrl" runat="server" Width="300" />
<cc1:CtlNumber id="nmItemCapIndex" runat="server" Width="300" />
<cc1:CtlNumber id="nmOrderIndex" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
