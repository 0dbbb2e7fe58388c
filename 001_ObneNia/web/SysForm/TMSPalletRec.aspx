<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSPalletRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtPalletFlowCode" runat="server" Width="300" />
<cc1:CtlText id="txtPalletBarCode" runat="server" Width="300" />
<cc1:CtlText id="txtPalletCode" runat="server" Width="300" />
<cc1:CtlText id="txtLocationNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmPalletPcsQty" runat="server" Width="300" />
<cc1:CtlText id="txtPalletCargoNames" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmPalletWTQty" runat="server" Width="300" />
<cc1:CtlConst id="ctCheckFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtCheckDate" runat="server" Width="300" />
<cc1:CtlMT id="mtCheckPersonNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmPalletVolQty" runat="server" Width="300" />
<cc1:CtlConst id="ctOverFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtOverDate" runat="server" Width="300" />
<cc1:CtlMT id="mtOverPersonNo" runat="server" Width="300" />
<cc1:CtlTabExt id="ctlTab1" runat="server" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
