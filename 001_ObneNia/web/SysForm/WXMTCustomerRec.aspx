<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WXMTCustomerRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtCustomerName" runat="server" Width="300" />
<cc1:CtlConst id="ctCustomerType" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtAppID" runat="server" Width="300" />
<cc1:CtlText id="txtAppSecret" runat="server" Width="300" />
<cc1:CtlText id="txtAppToken" runat="server" Width="300" />
<cc1:CtlText id="txtAppEncodingAESKey" runat="server" Width="300" />
<cc1:CtlText id="txtAppNote" runat="server" Width="300" />
<cc1:CtlText id="txtAppURL" runat="server" Width="300" />
<cc1:CtlText id="txtEmailSvr" runat="server" Width="300" />
<cc1:CtlText id="txtEmailUID" runat="server" Width="300" />
<cc1:CtlText id="txtEmailPWD" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlText id="txtDataURL" runat="server" Width="300" />
<cc1:CtlText id="txtAppWeiXinID" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
