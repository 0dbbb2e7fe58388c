<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.CRMAddressRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtAddressName" runat="server" Width="300" />
<cc1:CtlText id="txtAddressRemberCode" runat="server" Width="300" />
<cc1:CtlMT id="mtCRMBaseNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCRMProObjectNo" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlMT id="mtContactPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtContactTel" runat="server" Width="300" />
<cc1:CtlText id="txtContactEmail" runat="server" Width="300" />
<cc1:CtlMT id="mtProvinceNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCityNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCountryNo" runat="server" Width="300" />
<cc1:CtlConst id="ctAddressType" runat="server" Width="300" />
<cc1:CtlConst id="ctCRMBaseBelongFlag" runat="server" Width="300" />
<cc1:CtlText id="txtDetailedAddress" runat="server" Width="300" />
<cc1:CtlText id="txtAddressRemarks" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
