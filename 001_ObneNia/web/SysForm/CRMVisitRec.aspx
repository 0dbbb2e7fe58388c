<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.CRMVisitRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtVisitcode" runat="server" Width="300" />
<cc1:CtlDate id="dtVisitTime" runat="server" Width="300" />
<cc1:CtlConst id="ctVisitType" runat="server" Width="300" />
<cc1:CtlConst id="ctVisitStatus" runat="server" Width="300" />
<cc1:CtlMT id="mtCRMBaseNo" runat="server" Width="300" />
<cc1:CtlConst id="ctContentWay" runat="server" Width="300" />
<cc1:CtlText id="txtVisitPersonT" runat="server" Width="300" />
<cc1:CtlMT id="mtCRMProObjectNo" runat="server" Width="300" />
<cc1:CtlMT id="mtCRMTaskNo" runat="server" Width="300" />
<cc1:CtlText id="txtVisitPlaces" runat="server" Width="300" />
<cc1:CtlText id="txtEntourage" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtLastpersonNo" runat="server" Width="300" />
<cc1:CtlDate id="dtLastDate" runat="server" Width="300" />
<cc1:CtlText id="txtVisitContent" runat="server" Width="300" />
<cc1:CtlText id="txtVisitResult" runat="server" Width="300" />
<cc1:CtlText id="txtPurposeReasonOfVisit" runat="server" Width="300" />
<cc1:CtlText id="txtManagerDiscass" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
