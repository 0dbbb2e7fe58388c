<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSHBLStatusRec" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="Ctlconst2" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst3" runat="server" Width="300" />
<cc1:CtlConst id="ctSupplyType" runat="server" Width="300" />
<cc1:CtlConst id="ctStatusHBillType" runat="server" Width="300" />
<cc1:CtlConst id="ctCashFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtCashDate" runat="server" Width="300" />
<cc1:CtlConst id="ctMBLCloseFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtMBLCloseDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMBLClosePerNo" runat="server" Width="300" />
<cc1:CtlConst id="ctLockFeeFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtLockFeeDate" runat="server" Width="300" />
<cc1:CtlMT id="mtLockFeePersonNo" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst7" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate3" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT3" runat="server" Width="300" />
<cc1:CtlConst id="ctIOType" runat="server" Width="300" />
<cc1:CtlDate id="dtIODate" runat="server" Width="300" />
<cc1:CtlMT id="mtIOPerNo" runat="server" Width="300" />
<cc1:CtlConst id="ctChFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtChDate" runat="server" Width="300" />
<cc1:CtlMT id="mtChPerNo" runat="server" Width="300" />
<cc1:CtlConst id="ctFinFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtFinDate" runat="server" Width="300" />
<cc1:CtlMT id="mtFinPerNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtBLOPNo" runat="server" Width="300" />
<cc1:CtlDate id="dtOrderDate" runat="server" Width="300" />
<cc1:CtlMT id="mtSDepNo" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT10" runat="server" Width="300" />
<cc1:CtlDate id="dtPlanDate" runat="server" Width="300" />
<cc1:CtlDate id="dtMBLSaveDate" runat="server" Width="300" />
<cc1:CtlDate id="dtMBLAddDate" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber6" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber1" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber2" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
