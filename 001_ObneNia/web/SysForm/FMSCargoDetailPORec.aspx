<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSCargoDetailPORec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="CtlText1" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT1" runat="server" Width="300" />
<cc1:CtlText id="CtlText2" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber1" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber2" runat="server" Width="300" />
<cc1:CtlConst id="Ctlconst1" runat="server" Width="300" />
<cc1:CtlText id="CtlText5" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber3" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber4" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber5" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber6" runat="server" Width="300" />
<cc1:CtlText id="CtlText6" runat="server" Width="300" />
<cc1:CtlText id="CtlText3" runat="server" Width="300" />
<cc1:CtlText id="CtlText7" runat="server" Width="300" />
<cc1:CtlText id="CtlText4" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
