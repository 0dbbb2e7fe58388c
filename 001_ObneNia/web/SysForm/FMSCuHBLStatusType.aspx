<%@ Page Language="C#" AutoEventWireup="true" Inherits="ObneNia.FMSCuHBLStatusType" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctStatusHBillType" runat="server" Width="300" />
<cc1:CtlConst id="ctChFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctIOType" runat="server" Width="300" />
<cc1:CtlConst id="ctStockOutFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctStockFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctCustomRelFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctOverFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctFinFlag" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
