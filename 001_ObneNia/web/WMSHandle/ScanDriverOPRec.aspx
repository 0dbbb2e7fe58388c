<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.ScanDriverOPRec" %>
<head id="Head1" runat="server"></head>
<form id="Form1" runat="server">
<asp:HyperLink id="HyperLink1" runat="server" />
<cc1:CtlText id="txtOrderBillCode" runat="server" Width="300" />
<cc1:CtlConst id="ctBillStatus" runat="server" Width="300" />
<cc1:CtlText id="txtWorkCode" runat="server" Width="300" />
<cc1:CtlText id="txtPrcContact" runat="server" Width="300" />
<cc1:CtlText id="txtPrcTel" runat="server" Width="300" />
<cc1:CtlText id="txtPrcAddr" runat="server" Width="300" />
<cc1:CtlText id="txtScheduleNote" runat="server" Width="300" />
<cc1:CtlDate id="dtArriveDate" runat="server" Width="300" />
<cc1:CtlText id="txtSubWorkCode" runat="server" Width="300" />
<cc1:CtlText id="txtArriveNote" runat="server" Width="300" />
<asp:ImageButton id="ImageButton1" runat="server" />
<cc1:CtlDate id="dtBeginDate" runat="server" Width="300" />
<cc1:CtlText id="txtProcessNote" runat="server" Width="300" />
<asp:ImageButton id="ImageButton2" runat="server" />
<cc1:CtlDate id="dtOverDate" runat="server" Width="300" />
<cc1:CtlText id="txtOverNote" runat="server" Width="300" />
<asp:ImageButton id="ImageButton3" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
