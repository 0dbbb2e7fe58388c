<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.FMSApplication" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctOHtype" runat="server" Width="300" />
<cc1:CtlMT id="mtApplyPerSonNo" runat="server" Width="300" />
<cc1:CtlText id="txtMasterCode" runat="server" Width="300" />
<cc1:CtlDate id="dtApplyDate" runat="server" Width="300" />
<cc1:CtlGridEdit id="CtlGridEdit1" runat="server" GridIdx="2004" NewRowCount="5" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnTJ" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
