<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSMBLPakingRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtContainerTypeNo" runat="server" Width="300" />
<cc1:CtlConst id="ctConBillStatus" runat="server" Width="300" />
<cc1:CtlText id="txtCargoName" runat="server" Width="300" />
<cc1:CtlText id="txtContainerCode" runat="server" Width="300" />
<cc1:CtlText id="txtSealCode" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalWt" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalVol" runat="server" Width="300" />
<cc1:CtlNumber id="nmNetWT" runat="server" Width="300" />
<cc1:CtlText id="ctPackage" runat="server" Width="300" />
<cc1:CtlConst id="ctSOCFlag" runat="server" Width="300" />
<cc1:CtlNumber id="nmConWt" runat="server" Width="300" />
<cc1:CtlText id="txtSPRemarks" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
