<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysFlowNoRec" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmFlowNoIndex" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtDescription" runat="server" Width="300" />
<cc1:CtlText id="txtFlowNoLength" runat="server" Width="300" />
<cc1:CtlNumber id="nmCurrentCount" runat="server" Width="300" />
<cc1:CtlConst id="ctIntervalType" runat="server" Width="300" ConstType="4" />
<cc1:CtlNumber id="nmStepCount" runat="server" Width="300" />
<cc1:CtlText id="txtConstHead1" runat="server" Width="300" />
<cc1:CtlConst id="ctBackFlag" runat="server" Width="300" />
<cc1:CtlText id="txtConstHead2" runat="server" Width="300" />
<cc1:CtlText id="txtConstHead3" runat="server" Width="300" />
<cc1:CtlConst id="ctFlowIndex1" runat="server" Width="300" ConstType="11" />
<cc1:CtlConst id="ctFlowIndex2" runat="server" Width="300" ConstType="11" />
<cc1:CtlConst id="ctFlowIndex3" runat="server" Width="300" ConstType="11" />
<cc1:CtlConst id="ctFlowIndex4" runat="server" Width="300" ConstType="11" />
<cc1:CtlConst id="ctFlowIndex5" runat="server" Width="300" ConstType="11" />
<cc1:CtlConst id="ctFlowIndex6" runat="server" Width="300" ConstType="11" />
<cc1:CtlConst id="ctFlowIndex7" runat="server" Width="300" ConstType="11" />
<cc1:CtlConst id="ctFlowIndex8" runat="server" Width="300" ConstType="11" />
<cc1:CtlConst id="ctFlowIndex9" runat="server" Width="300" ConstType="11" />
<cc1:CtlConst id="ctDateFormatType" runat="server" Width="300" ConstType="3" />
<cc1:CtlConst id="ctFlowIndex10" runat="server" Width="300" ConstType="11" />
<cc1:CtlDate id="dtSetDate" runat="server" Width="300" />
<cc1:CtlDate id="dtLatestDate" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlListView id="Ctllistview1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
