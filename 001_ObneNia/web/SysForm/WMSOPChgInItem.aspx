<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSOPChgInItem" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmStkPCs" runat="server" Width="300" />
<cc1:CtlNumber id="nmChangePCS" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemTolWt" runat="server" Width="300" />
<cc1:CtlNumber id="nmInItemTolWt1" runat="server" Width="300" />
<cc1:CtlDate id="dtProductionDate" runat="server" Width="300" />
<cc1:CtlDate id="dtProductionDate1" runat="server" Width="300" />
<cc1:CtlDate id="dtExpiryDate" runat="server" Width="300" />
<cc1:CtlDate id="dtExpiryDate1" runat="server" Width="300" />
<cc1:CtlText id="txtInItemCode" runat="server" Width="300" />
<cc1:CtlText id="txtInItemCode1" runat="server" Width="300" />
<cc1:CtlText id="txtInItemHSCode" runat="server" Width="300" />
<cc1:CtlText id="txtInItemHSCode1" runat="server" Width="300" />
<cc1:CtlText id="txtInItemColor" runat="server" Width="300" />
<cc1:CtlText id="txtInItemColor1" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<%= strFunExec %>
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
