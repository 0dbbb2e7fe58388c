<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FinOtherVoucherRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtVoucherCode" runat="server" Width="300" />
<cc1:CtlConst id="ctVoucherType" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmVPayMakeAmount" runat="server" Width="300" />
<cc1:CtlNumber id="nmVPayMakeCreditAmount" runat="server" Width="300" />
<cc1:CtlDate id="dtVoucherDate" runat="server" Width="300" />
<cc1:CtlText id="txtVoucherNote" runat="server" Width="300" />
<cc1:CtlConst id="ctVOverFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtVOverDate" runat="server" Width="300" />
<cc1:CtlMT id="mtVOverPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctVConfirmFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtVConfirmDate" runat="server" Width="300" />
<cc1:CtlMT id="mtVConfirmPersonNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmDifference" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnOK" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnCopy" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
