<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSWearHouse" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmQuantityCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmWeightCount" runat="server" Width="300" />
<cc1:CtlText id="txtSize" runat="server" Width="300" />
<cc1:CtlNumber id="nmVolumnCount" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate1" runat="server" Width="300" />
<cc1:CtlText id="CtlText" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate3" runat="server" Width="300" />
<cc1:CtlListView id="Ctllistview1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
