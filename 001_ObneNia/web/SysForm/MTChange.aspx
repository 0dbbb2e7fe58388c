<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTChange" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtOldOjbectNo" runat="server" Width="300" />
<cc1:CtlMT id="mtNewOjbectNo" runat="server" Width="300" />
<cc1:CtlMT id="mtOldFeeTypeNo" runat="server" Width="300" />
<cc1:CtlMT id="mtNewFeeTypeNo" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlMT id="Ctlmt1" runat="server" Width="300" />
<cc1:CtlMT id="Ctlmt2" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
