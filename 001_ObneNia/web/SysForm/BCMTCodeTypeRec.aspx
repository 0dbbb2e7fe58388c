<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.BCMTCodeTypeRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtCodeVersion" runat="server" Width="300" />
<cc1:CtlText id="txtCodeIndex" runat="server" Width="300" />
<cc1:CtlNumber id="nmCodeCount" runat="server" Width="300" />
<cc1:CtlText id="txtCodeBegin" runat="server" Width="300" />
<cc1:CtlText id="txtBelongIdx" runat="server" Width="300" />
<cc1:CtlText id="txtBelongVel" runat="server" Width="300" />
<cc1:CtlText id="txtRemberCode" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtCodeNameC" runat="server" Width="300" />
<cc1:CtlText id="txtCodeDescribe" runat="server" Width="300" />
<cc1:CtlText id="txtCodeNameE" runat="server" Width="300" />
<cc1:CtlText id="txtCodeNote" runat="server" Width="300" />
<cc1:CtlText id="txtCodeValue" runat="server" Width="300" />
<cc1:CtlConst id="ctCodeType" runat="server" Width="300" />
<cc1:CtlTabExt id="CtlTabExt1" runat="server" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
