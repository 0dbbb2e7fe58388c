<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOPProcessRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtOutSaleCode" runat="server" Width="300" />
<cc1:CtlText id="txtOutSaleCustomerCode" runat="server" Width="300" />
<cc1:CtlText id="txtOutSaleBarCode" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerFromNo" runat="server" Width="300" />
<cc1:CtlDate id="dtOutSaleDate" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtWareHouseFromNo" runat="server" Width="300" />
<cc1:CtlConst id="ctPrcInType" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlMT id="mtOutSaleRef1No" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerToCode" runat="server" Width="300" />
<cc1:CtlText id="txtCustomerFromCode" runat="server" Width="300" />
<cc1:CtlConst id="ctCheckFlag" runat="server" Width="300" />
<cc1:CtlMT id="mtCheckPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtCheckDate" runat="server" Width="300" />
<cc1:CtlMT id="mtFeeGrpToNo" runat="server" Width="300" />
<cc1:CtlText id="txtOutSaleNote" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
