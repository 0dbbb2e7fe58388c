<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTMatTypeRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtMatTypeNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtMatTypeNameC" runat="server" Width="300" />
<cc1:CtlText id="txtMatTypeNameE" runat="server" Width="300" />
<cc1:CtlMT id="mtFatherNo" runat="server" Width="300" />
<cc1:CtlConst id="ctLargeClassFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctDeleteFlag" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
