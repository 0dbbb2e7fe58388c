<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTPalletRec" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmPltWeight" runat="server" Width="300" />
<cc1:CtlNumber id="nmPltLength" runat="server" Width="300" />
<cc1:CtlNumber id="nmPltWidth" runat="server" Width="300" />
<cc1:CtlMT id="mtContainerTypeNo" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlText id="txtPalletNo" runat="server" Width="300" />
<cc1:CtlText id="txtPalletNameC" runat="server" Width="300" />
<cc1:CtlText id="txtPalletNameE" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctDeleteFlag" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlConst id="ctPltStatus" runat="server" Width="300" />
<cc1:CtlConst id="ctPltType" runat="server" Width="300" />
<cc1:CtlText id="txtPltLength" runat="server" Width="300" />
<cc1:CtlText id="txtPltWidth" runat="server" Width="300" />
<cc1:CtlText id="txtPltWeight" runat="server" Width="300" />
<cc1:CtlText id="txtRF1Code" runat="server" Width="300" />
<cc1:CtlText id="txtRF2Code" runat="server" Width="300" />
<cc1:CtlText id="txtRF3Code" runat="server" Width="300" />
<cc1:CtlText id="txtRF4Code" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
