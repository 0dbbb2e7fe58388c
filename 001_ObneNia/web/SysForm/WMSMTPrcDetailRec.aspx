<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSMTPrcDetailRec" %>
<form id="Form1" runat="server">
<cc1:CtlMT id="mtSubCargoNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSubPackageID" runat="server" Width="300" />
<cc1:CtlNumber id="nmSubCargoQty" runat="server" Width="300" />
<cc1:CtlConst id="ctPrcInnerType" runat="server" Width="300" />
<cc1:CtlConst id="ctPrcDetailType" runat="server" Width="300" />
<cc1:CtlText id="txtPrcDetailNote" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
