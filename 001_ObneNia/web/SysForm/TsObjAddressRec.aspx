<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TsObjAddressRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtAddressName" runat="server" Width="300" />
<cc1:CtlText id="txtReCode" runat="server" Width="300" />
<cc1:CtlText id="txtOtherNote" runat="server" Width="300" />
<cc1:CtlConst id="ctAddressType" runat="server" Width="300" />
<cc1:CtlMT id="mtObjectNo" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlMT id="mtAddressContact" runat="server" Width="300" />
<cc1:CtlText id="txtAddressTel" runat="server" Width="300" />
<cc1:CtlText id="txtAddressMobile" runat="server" Width="300" />
<cc1:CtlMT id="mtProvinceNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCityNo" runat="server" Width="300" />
<cc1:CtlMT id="mtAreaNo" runat="server" Width="300" />
<cc1:CtlText id="txtDeliverAddress" runat="server" Width="300" />
<cc1:CtlText id="txtAddressDesc" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlConst id="ctShareType" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<input type="button" id="Button1" runat="server" />
<cc1:CtlMT id="mtLatestPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLatestDate" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
