<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysPrvQryItemRec" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtDescription" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlText id="txtPrvTableName" runat="server" Width="300" />
<cc1:CtlText id="txtPrvFieldName" runat="server" Width="300" />
<cc1:CtlNumber id="nmDBFieldIndex" runat="server" Width="300" />
<cc1:CtlConst id="ctDefOperator" runat="server" Width="300" />
<cc1:CtlText id="txtDefValue" runat="server" Width="300" />
<cc1:CtlConst id="ctPrvFieldType" runat="server" Width="300" />
<cc1:CtlText id="txtDefSQL" runat="server" Width="300" />
<cc1:CtlText id="txtPrvValue" runat="server" Width="300" />
<cc1:CtlNumber id="nmFormListIndex" runat="server" Width="300" />
<cc1:CtlNumber id="nmPrvItemIndex" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
