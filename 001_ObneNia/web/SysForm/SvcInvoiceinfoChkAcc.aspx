<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SvcInvoiceinfoChkAcc" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctInvoiceType" runat="server" Width="300" />
<cc1:CtlNumber id="nmUSDExchangeRate" runat="server" Width="300" />
<cc1:CtlConst id="ctCurrencyType" runat="server" Width="300" />
<cc1:CtlConst id="ctTaxRate" runat="server" Width="300" />
<cc1:CtlConst id="ctFeeName" runat="server" Width="300" />
<cc1:CtlConst id="ctFeeName1" runat="server" Width="300" />
<cc1:CtlConst id="ctFeeName2" runat="server" Width="300" />
<cc1:CtlConst id="ctFeeName3" runat="server" Width="300" />
<cc1:CtlConst id="ctInvoModeFlag" runat="server" Width="300" />
<cc1:CtlMT id="mtKPDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtAccountObjectNo" runat="server" Width="300" />
<cc1:CtlMT id="mtoverobject" runat="server" Width="300" />
<cc1:CtlText id="txtobjectname" runat="server" Width="300" />
<cc1:CtlText id="txtInvoiceNote" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
