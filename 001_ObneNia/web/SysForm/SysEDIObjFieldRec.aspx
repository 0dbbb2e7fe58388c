<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysEDIObjFieldRec" %>
<form id="Form1" runat="server">
<cc1:CtlNumber id="nmEDIObjFieldID" runat="server" Width="300" />
<cc1:CtlNumber id="nmEDIObjectID" runat="server" Width="300" />
<cc1:CtlConst id="ctEDIFieldType" runat="server" Width="300" />
<cc1:CtlText id="txtEDIFieldNote" runat="server" Width="300" />
<cc1:CtlNumber id="nmMatchColIdx" runat="server" Width="300" />
<cc1:CtlConst id="ctDataType" runat="server" Width="300" />
<cc1:CtlText id="txtMTMatchSQL" runat="server" Width="300" />
<cc1:CtlText id="txtFieldCvtScript" runat="server" Width="300" />
<cc1:CtlText id="txtFieldDefValue" runat="server" Width="300" />
<cc1:CtlConst id="ctMustFlag" runat="server" Width="300" />
<cc1:CtlNumber id="nmOrderIdx" runat="server" Width="300" />
<cc1:CtlText id="txtObjPropertyName" runat="server" Width="300" />
<cc1:CtlNumber id="nmObjPropertyMatchIdx" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtFieldName" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
