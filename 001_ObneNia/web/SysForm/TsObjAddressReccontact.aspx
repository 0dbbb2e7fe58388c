<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TsObjAddressReccontact" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtContactNo" runat="server" Width="300" />
<cc1:CtlText id="txtContactName" runat="server" Width="300" />
<cc1:CtlText id="txtContactTel" runat="server" Width="300" />
<cc1:CtlText id="txtContactMail" runat="server" Width="300" />
<cc1:CtlText id="txtContactMobile" runat="server" Width="300" />
<cc1:CtlConst id="conContactType" runat="server" Width="300" />
<cc1:CtlConst id="conValidFlag" runat="server" Width="300" />
<cc1:CtlConst id="conDeleteFlag" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
