<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TsMatCustomerRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtMaterialNo" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlText id="txtCargoCodeNo" runat="server" Width="300" />
<cc1:CtlText id="txtAlertMax" runat="server" Width="300" />
<cc1:CtlText id="txtBarCode" runat="server" Width="300" />
<cc1:CtlText id="txtCargoStyleNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLatestDate" runat="server" Width="300" />
<cc1:CtlText id="txtAlertMin" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
