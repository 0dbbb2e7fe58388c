<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSSvccusbill" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtPOSONo" runat="server" Width="300" />
<cc1:CtlMT id="mtMatnrNo" runat="server" Width="300" />
<cc1:CtlText id="txtCargoNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmOrderQty" runat="server" Width="300" />
<cc1:CtlNumber id="nmOrderNetWT" runat="server" Width="300" />
<cc1:CtlMT id="mtPackageNo" runat="server" Width="300" />
<cc1:CtlConst id="ctCurrencyType" runat="server" Width="300" />
<cc1:CtlNumber id="nmUnitPrice" runat="server" Width="300" />
<cc1:CtlNumber id="nmAmount" runat="server" Width="300" />
<cc1:CtlNumber id="nmRalUnitPrice" runat="server" Width="300" />
<cc1:CtlNumber id="nmTolAmount" runat="server" Width="300" />
<cc1:CtlNumber id="nmOrderVol" runat="server" Width="300" />
<cc1:CtlText id="txtUNO" runat="server" Width="300" />
<cc1:CtlMT id="MTOrgCountryNo" runat="server" Width="300" />
<cc1:CtlText id="txtClassNo" runat="server" Width="300" />
<cc1:CtlText id="txtDNSNNo" runat="server" Width="300" />
<cc1:CtlConst id="ctUnitType" runat="server" Width="300" />
<cc1:CtlText id="txtInvoCode" runat="server" Width="300" />
<cc1:CtlNumber id="nmShippedQty" runat="server" Width="300" />
<cc1:CtlText id="txtCargoNameE" runat="server" Width="300" />
<cc1:CtlText id="txtCargoName" runat="server" Width="300" />
<cc1:CtlText id="txtGRemarks" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
