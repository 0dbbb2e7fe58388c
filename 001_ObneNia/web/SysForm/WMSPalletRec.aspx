<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSPalletRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtLocationNo" runat="server" Width="300" />
<cc1:CtlText id="txtPalletCode" runat="server" Width="300" />
<cc1:CtlText id="txtPalletBarCode" runat="server" Width="300" />
<cc1:CtlText id="txtPalletFlowCode" runat="server" Width="300" />
<cc1:CtlNumber id="nmPalletPkgQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmPalletPcsQty" runat="server" Width="300" />
<cc1:CtlText id="txtPalletCargoNos" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlConst id="ctClearFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtClearDate" runat="server" Width="300" />
<cc1:CtlMT id="mtClearPersonNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctOverFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtOverDate" runat="server" Width="300" />
<cc1:CtlMT id="mtOverPersonNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmUseCount" runat="server" Width="300" />
<cc1:CtlConst id="ctPltLockType" runat="server" Width="300" />
<cc1:CtlDate id="dtPltLockDate" runat="server" Width="300" />
<cc1:CtlMT id="mtPltLockPersonNo" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
