<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.LadingBillRec" %>
<form id="Form1" runat="server">
<cc1:CtlDate id="CtlDate2" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate3" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate4" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate5" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber5" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber6" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber7" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber8" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber9" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber10" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber11" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst1" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT1" runat="server" Width="300" />
<cc1:CtlText id="CtlText1" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst2" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst3" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT12" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT13" runat="server" Width="300" />
<cc1:CtlText id="CtlText11" runat="server" Width="300" />
<cc1:CtlText id="CtlText12" runat="server" Width="300" />
<cc1:CtlText id="CtlText13" runat="server" Width="300" />
<cc1:CtlText id="CtlText14" runat="server" Width="300" />
<cc1:CtlText id="CtlText15" runat="server" Width="300" />
<cc1:CtlText id="CtlText16" runat="server" Width="300" />
<cc1:CtlText id="CtlText2" runat="server" Width="300" />
<cc1:CtlText id="CtlText3" runat="server" Width="300" />
<cc1:CtlText id="CtlText17" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber2" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber1" runat="server" Width="300" />
<cc1:CtlText id="CtlText18" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst5" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber3" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst6" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst7" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber4" runat="server" Width="300" />
<cc1:CtlText id="CtlText19" runat="server" Width="300" />
<cc1:CtlText id="CtlText20" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
