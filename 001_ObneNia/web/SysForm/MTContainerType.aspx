<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTContainerType" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtContainerTypeNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlText id="txtContainerTypeNameC" runat="server" Width="300" />
<cc1:CtlText id="txtContainerTypeNameE" runat="server" Width="300" />
<cc1:CtlNumber id="nmEqualToCount" runat="server" Width="300" />
<cc1:CtlNumber id="nmConCapacity" runat="server" Width="300" />
<cc1:CtlNumber id="nmConWeight" runat="server" Width="300" />
<cc1:CtlNumber id="nmConMaxWt" runat="server" Width="300" />
<cc1:CtlConst id="ctShowCode" runat="server" Width="300" />
<cc1:CtlConst id="ctUnitType" runat="server" Width="300" />
<cc1:CtlNumber id="nmConLength" runat="server" Width="300" />
<cc1:CtlNumber id="nmConWidth" runat="server" Width="300" />
<cc1:CtlNumber id="nmConHeitht" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
