<%@ Page Language="C#" AutoEventWireup="true" Inherits="ObneNia.ScanOrderOperateRec" %>
<head id="Head1" runat="server"></head>
<form id="Form1" runat="server">
<cc1:CtlText id="txtOrderBillCode" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlDate id="dtOp11Date" runat="server" Width="300" />
<cc1:CtlText id="txtOp11Note" runat="server" Width="300" />
<asp:ImageButton id="ImageButton1" runat="server" />
<cc1:CtlDate id="dtOp12Date" runat="server" Width="300" />
<cc1:CtlText id="txtOp12Note" runat="server" Width="300" />
<asp:ImageButton id="ImageButton2" runat="server" />
<cc1:CtlDate id="dtOp13Date" runat="server" Width="300" />
<cc1:CtlText id="txtOp13Note" runat="server" Width="300" />
<asp:ImageButton id="ImageButton3" runat="server" />
<cc1:CtlDate id="dtOp14Date" runat="server" Width="300" />
<cc1:CtlText id="txtOp14Note" runat="server" Width="300" />
<asp:ImageButton id="ImageButton4" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
