<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTDanger" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtUNCode" runat="server" Width="300" />
<cc1:CtlText id="txtClass" runat="server" Width="300" />
<cc1:CtlText id="txtDangerNameC" runat="server" Width="300" />
<cc1:CtlText id="txtSubstance" runat="server" Width="300" />
<cc1:CtlText id="txtEms" runat="server" Width="300" />
<cc1:CtlText id="txtSeperate" runat="server" Width="300" />
<cc1:CtlText id="txtDescription" runat="server" Width="300" />
<cc1:CtlText id="txtPackage" runat="server" Width="300" />
<cc1:CtlText id="txtSubDanger" runat="server" Width="300" />
<cc1:CtlText id="txtTransName" runat="server" Width="300" />
<cc1:CtlText id="txtIMDGCode" runat="server" Width="300" />
<cc1:CtlText id="txtFlashPoint" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="Button1" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
