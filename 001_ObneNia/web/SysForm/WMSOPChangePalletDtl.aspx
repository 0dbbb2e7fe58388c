<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOPChangePalletDtl" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmStkPCs" runat="server" Width="300" />
<cc1:CtlNumber id="nmChangePCS" runat="server" Width="300" />
<cc1:CtlMT id="mtInItemCargoNo" runat="server" Width="300" />
<cc1:CtlMT id="mtInItemCargoNo1" runat="server" Width="300" />
<cc1:CtlText id="txtInItemStyleNo" runat="server" Width="300" />
<cc1:CtlText id="txtInItemStyleNo1" runat="server" Width="300" />
<cc1:CtlText id="InItemCodeNo" runat="server" Width="300" />
<cc1:CtlText id="InItemCodeNo1" runat="server" Width="300" />
<cc1:CtlDate id="dtProductionDate" runat="server" Width="300" />
<cc1:CtlDate id="dtProductionDate1" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<%= strFunExec %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
