<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSOpRec" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="Ctlconst1" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate2" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT5" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst2" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate3" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT1" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst4" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate4" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT2" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst5" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate5" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT3" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst3" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate1" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT4" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst6" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate6" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT6" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst7" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate7" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT7" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst8" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate8" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT8" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst9" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate9" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT9" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst10" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate10" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT10" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst11" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate11" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT11" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst12" runat="server" Width="300" />
<cc1:CtlDate id="CtlDate12" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT12" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
