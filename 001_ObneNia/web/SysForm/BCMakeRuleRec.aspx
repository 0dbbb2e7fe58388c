<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.BCMakeRuleRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtBCOrderObjectNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMakeCargoNo" runat="server" Width="300" />
<cc1:CtlText id="txtMakeStyle1" runat="server" Width="300" />
<cc1:CtlText id="txtMakeStyle2" runat="server" Width="300" />
<cc1:CtlText id="txtExampleCode" runat="server" Width="300" />
<cc1:CtlMT id="mtMakeType1No" runat="server" Width="300" />
<cc1:CtlMT id="mtMakeType2No" runat="server" Width="300" />
<cc1:CtlText id="txtMakeType3No" runat="server" Width="300" />
<cc1:CtlMT id="mtMakeType4No" runat="server" Width="300" />
<cc1:CtlMT id="mtMakeType5No" runat="server" Width="300" />
<cc1:CtlMT id="mtMakeType6No" runat="server" Width="300" />
<cc1:CtlMT id="mtMakeType7No" runat="server" Width="300" />
<cc1:CtlMT id="mtMakeType8No" runat="server" Width="300" />
<cc1:CtlMT id="mtMakeType9No" runat="server" Width="300" />
<cc1:CtlText id="txtMakeNote" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtMakeCargoNo" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
