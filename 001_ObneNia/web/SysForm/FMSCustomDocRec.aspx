<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSCustomDocRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtMasterCode" runat="server" Width="300" />
<cc1:CtlText id="txtOrderBillID" runat="server" Width="300" />
<cc1:CtlText id="txtHBillID" runat="server" Width="300" />
<cc1:CtlText id="txtCustomDocCode" runat="server" Width="300" />
<cc1:CtlNumber id="nmTariff" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomDocNo" runat="server" Width="300" />
<cc1:CtlMT id="mtLatestPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLatestDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlText id="txtPOSONO" runat="server" Width="300" />
<cc1:CtlText id="txtUNO" runat="server" Width="300" />
<cc1:CtlNumber id="nmTaxDuty" runat="server" Width="300" />
<cc1:CtlMT id="mtExpressCorp" runat="server" Width="300" />
<cc1:CtlText id="txtExpressCode" runat="server" Width="300" />
<cc1:CtlText id="txtDoc1Note" runat="server" Width="300" />
<cc1:CtlText id="txtCusDocNumber" runat="server" Width="300" />
<cc1:CtlNumber id="nmconsumption" runat="server" Width="300" />
<cc1:CtlNumber id="nmSpecialtariff" runat="server" Width="300" />
<cc1:CtlConst id="ctCommitFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtCommitDate" runat="server" Width="300" />
<cc1:CtlMT id="mtCommitPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctReturnFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtReturnDate" runat="server" Width="300" />
<cc1:CtlMT id="mtReturnPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctOverFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtOverDate" runat="server" Width="300" />
<cc1:CtlMT id="mtOverPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctGrantFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtGrantDate" runat="server" Width="300" />
<cc1:CtlMT id="mtGrantPersonNo" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
