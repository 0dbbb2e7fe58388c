<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSMTWorkBinRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtContainerTypeNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtContainerTypeNameC" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlMT id="mtFatherNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmConCapacity" runat="server" Width="300" />
<cc1:CtlNumber id="nmConMaxWT" runat="server" Width="300" />
<cc1:CtlNumber id="nmConWeight" runat="server" Width="300" />
<cc1:CtlNumber id="nmConLength" runat="server" Width="300" />
<cc1:CtlNumber id="nmConWidth" runat="server" Width="300" />
<cc1:CtlNumber id="nmConHeight" runat="server" Width="300" />
<cc1:CtlText id="txtOuterLen" runat="server" Width="300" />
<cc1:CtlText id="txtOuterWid" runat="server" Width="300" />
<cc1:CtlText id="txtOuterHei" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<cc1:CtlGridEdit id="CtlGridEdit1" runat="server" GridIdx="2106" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
