<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.BMSChkPaymentRec" %>
<form id="Form1" runat="server">
<asp:CheckBox id="ISFMSFlag" runat="server" />
<asp:CheckBox id="ISWMSFlag" runat="server" />
<asp:CheckBox id="ISTMSFlag" runat="server" />
<cc1:CtlText id="txtCheckNoteFlowCode" runat="server" Width="300" />
<cc1:CtlText id="txtCheckNoteCode" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtChkObject" runat="server" Width="300" />
<cc1:CtlConst id="ctChkCurrType" runat="server" Width="300" />
<cc1:CtlConst id="ctCheckNoteType" runat="server" Width="300" />
<cc1:CtlConst id="ctInnerFeeType" runat="server" Width="300" />
<cc1:CtlMT id="mtCheckContactNo" runat="server" Width="300" />
<cc1:CtlText id="txtCheckContactTel" runat="server" Width="300" />
<cc1:CtlText id="txtCheckContactEmail" runat="server" Width="300" />
<cc1:CtlConst id="ctChkCdtDbtType" runat="server" Width="300" />
<cc1:CtlNumber id="nmChkTotalAmount" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSectionNo" runat="server" Width="300" />
<cc1:CtlText id="txtCheckNote" runat="server" Width="300" />
<cc1:CtlConst id="ctAirSeaType" runat="server" Width="300" />
<cc1:CtlConst id="ctImExType" runat="server" Width="300" />
<cc1:CtlDate id="dtStatementDate" runat="server" Width="300" />
<cc1:CtlConst id="ctStatementType" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
