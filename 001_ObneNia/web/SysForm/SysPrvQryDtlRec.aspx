<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysPrvQryDtlRec" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctRelationType" runat="server" Width="300" />
<cc1:CtlConst id="ctPrvDefValue" runat="server" Width="300" />
<cc1:CtlText id="txtDescription" runat="server" Width="300" />
<cc1:CtlConst id="ctOperatorType" runat="server" Width="300" />
<cc1:CtlText id="txtMyValue" runat="server" Width="300" />
<cc1:CtlNumber id="nmPrvItemIndex" runat="server" Width="300" />
<cc1:CtlNumber id="nmDBFieldIndex" runat="server" Width="300" />
<cc1:CtlConst id="ctValueType" runat="server" Width="300" />
<cc1:CtlConst id="ctBracketLeft" runat="server" Width="300" />
<cc1:CtlConst id="ctBracketRight" runat="server" Width="300" />
<cc1:CtlNumber id="nmFormListIndex" runat="server" Width="300" />
<cc1:CtlNumber id="nmOrderIdx" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="BtnBack" runat="server" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
