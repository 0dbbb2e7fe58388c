<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSVoyageNewsRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtOrderBillID" runat="server" Width="300" />
<cc1:CtlText id="txtVessleName" runat="server" Width="300" />
<cc1:CtlText id="txtVoyageNumber" runat="server" Width="300" />
<cc1:CtlConst id="CtVoyageSituation" runat="server" Width="300" />
<cc1:CtlDate id="dtArriveDate" runat="server" Width="300" />
<cc1:CtlConst id="ctVoyageType" runat="server" Width="300" />
<cc1:CtlMT id="mtLatestPersonNo" runat="server" Width="300" />
<cc1:CtlMT id="mtLoadingPortNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDeliveryPortNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLatestDate" runat="server" Width="300" />
<cc1:CtlText id="txtVoyageNote" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
