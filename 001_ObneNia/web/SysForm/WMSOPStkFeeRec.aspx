<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOPStkFeeRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtStkFeeCode" runat="server" Width="300" />
<cc1:CtlMT id="mtStkFeeGrpNo" runat="server" Width="300" />
<cc1:CtlMT id="mtWarehouseNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtFeeCustomerNo" runat="server" Width="300" />
<cc1:CtlConst id="ctOverFlag" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtFeeFromDate" runat="server" Width="300" />
<cc1:CtlDate id="dtFeeToDate" runat="server" Width="300" />
<cc1:CtlMT id="mtOverPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtOverDate" runat="server" Width="300" />
<cc1:CtlText id="txtFeeMakeNote" runat="server" Width="300" />
<cc1:CtlConst id="ctFeeMakeType" runat="server" Width="300" />
<cc1:CtlConst id="ctFeeMakeSubType" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
