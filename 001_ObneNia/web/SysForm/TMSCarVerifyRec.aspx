<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TMSCarVerifyRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtCarCode" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPerson" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlText id="txtCkNote" runat="server" Width="300" />
<asp:Label id="Label1" runat="server" />
<asp:Label id="Label2" runat="server" />
<cc1:CtlConst id="ctCkDriverFlag" runat="server" Width="300" />
<asp:Label id="Label3" runat="server" />
<cc1:CtlConst id="ctCkPaperFlag" runat="server" Width="300" />
<asp:Label id="Label4" runat="server" />
<cc1:CtlConst id="ctCkSafeBeltFlag" runat="server" Width="300" />
<asp:Label id="Label5" runat="server" />
<cc1:CtlConst id="ctCkTrunFlag" runat="server" Width="300" />
<asp:Label id="Label6" runat="server" />
<cc1:CtlConst id="ctCkBreakFlag" runat="server" Width="300" />
<asp:Label id="Label7" runat="server" />
<cc1:CtlConst id="ctCkTyreFlag" runat="server" Width="300" />
<asp:Label id="Label8" runat="server" />
<cc1:CtlConst id="ctCkCarriageFlag" runat="server" Width="300" />
<asp:Label id="Label9" runat="server" />
<cc1:CtlConst id="ctCkEngineFlag" runat="server" Width="300" />
<asp:Label id="Label10" runat="server" />
<cc1:CtlConst id="ctCkCircuitFlag" runat="server" Width="300" />
<asp:Label id="Label11" runat="server" />
<cc1:CtlConst id="ctCkPartsFlag" runat="server" Width="300" />
<asp:Label id="Label12" runat="server" />
<cc1:CtlConst id="ctCkEquipFlag" runat="server" Width="300" />
<asp:Label id="Label13" runat="server" />
<cc1:CtlConst id="ctCkAirPathFlag" runat="server" Width="300" />
<asp:Label id="Label14" runat="server" />
<cc1:CtlConst id="ctCkCareFlag" runat="server" Width="300" />
<asp:Label id="Label15" runat="server" />
<cc1:CtlConst id="ctCkFireFlag" runat="server" Width="300" />
<asp:Label id="Label16" runat="server" />
<cc1:CtlConst id="ctCkGPSFlag" runat="server" Width="300" />
<asp:Label id="Label17" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
