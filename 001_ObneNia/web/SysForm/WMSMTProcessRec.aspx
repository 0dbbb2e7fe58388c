<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSMTProcessRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtBomCode" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtBomNameC" runat="server" Width="300" />
<cc1:CtlConst id="ctProcessType" runat="server" Width="300" />
<cc1:CtlText id="txtBomNameE" runat="server" Width="300" />
<cc1:CtlMT id="mtPackageID" runat="server" Width="300" />
<cc1:CtlMT id="mtCargoNo" runat="server" Width="300" />
<cc1:CtlNumber id="nmCargoQty" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtWareHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtProcessNote" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
