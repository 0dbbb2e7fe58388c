<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysConstTypeRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtConstTypeName" runat="server" Width="300" />
<cc1:CtlConst id="ctAppType" runat="server" Width="300" />
<cc1:CtlConst id="ctSystemType" runat="server" Width="300" />
<cc1:CtlNumber id="nmConvertIdx" runat="server" Width="300" />
<cc1:CtlNumber id="nmListIdx" runat="server" Width="300" />
<cc1:CtlText id="txtTableName" runat="server" Width="300" />
<cc1:CtlText id="txtFieldName" runat="server" Width="300" />
<cc1:CtlText id="txtSubTableName" runat="server" Width="300" />
<cc1:CtlText id="txtSubFieldName" runat="server" Width="300" />
<cc1:CtlText id="txtConstNote" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
