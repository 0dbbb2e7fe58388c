<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.WMSWorkerGroupInputItem" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctJobUnitType" runat="server" Width="300" />
<cc1:CtlNumber id="nmTotalWorkerCount" runat="server" Width="300" />
<cc1:CtlConst id="ctDistributeType" runat="server" Width="300" />
<cc1:CtlMT id="mtWorkerGrpNo" runat="server" Width="300" />
<cc1:CtlText id="textRepairCode" runat="server" Width="300" />
<cc1:CtlConst id="ctJobType" runat="server" Width="300" />
<cc1:CtlNumber id="nmUnitPrice" runat="server" Width="300" />
<cc1:CtlNumber id="nmBasePrice" runat="server" Width="300" />
<cc1:CtlNumber id="nmFeeAmount" runat="server" Width="300" />
<cc1:CtlText id="nmWorkLoad" runat="server" Width="300" />
<cc1:CtlGridEdit id="CtlGridEdit1" runat="server" GridIdx="2208" NewRowCount="5" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
