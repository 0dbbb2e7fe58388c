<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSMTSiteRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtSiteNo" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtSiteNameC" runat="server" Width="300" />
<cc1:CtlConst id="ctSiteType" runat="server" Width="300" />
<cc1:CtlMT id="mtWareHouseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtDepartmentNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSiteProvinceNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSiteCityNo" runat="server" Width="300" />
<cc1:CtlMT id="mtSiteAreaNo" runat="server" Width="300" />
<cc1:CtlText id="txtSiteAddr" runat="server" Width="300" />
<cc1:CtlText id="txtStandarCode" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtNote" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
