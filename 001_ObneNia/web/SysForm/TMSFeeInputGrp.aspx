<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSFeeInputGrp" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtFeeGroupNo" runat="server" Width="300" MTType="12" />
<cc1:CtlGridEdit id="CtlGridEdit1" runat="server" GridIdx="2107" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
