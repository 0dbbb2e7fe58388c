<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SysFormListBtnRec" %>
<form id="Form1" runat="server">
<cc1:CtlConst id="ctInnerType" runat="server" Width="300" />
<cc1:CtlNumber id="nmInnerIdx" runat="server" Width="300" />
<cc1:CtlNumber id="nmFormListIndex" runat="server" Width="300" />
<cc1:CtlConst id="ctListBtnType" runat="server" Width="300" />
<cc1:CtlText id="txtBtnName" runat="server" Width="300" />
<cc1:CtlText id="txtFunctionName" runat="server" Width="300" />
<cc1:CtlText id="txtFunctionBody" runat="server" Width="300" />
<cc1:CtlNumber id="nmBtnCaptionIdx" runat="server" Width="300" />
<cc1:CtlText id="txtBtnCaption" runat="server" Width="300" />
<cc1:CtlNumber id="nmBtnTitleIdx" runat="server" Width="300" />
<cc1:CtlText id="txtBtnTitle" runat="server" Width="300" />
<cc1:CtlText id="txtBtnWidth" runat="server" Width="300" />
<cc1:CtlConst id="ctDisableType" runat="server" Width="300" />
<cc1:CtlConst id="ctPrvLockType" runat="server" Width="300" />
<cc1:CtlText id="txtBtnNote" runat="server" Width="300" />
<cc1:CtlNumber id="nmOrderIdx" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlNumber id="nmPrvBtnValIdx" runat="server" Width="300" />
<cc1:CtlNumber id="nmPrvBtnBitIdx" runat="server" Width="300" />
<cc1:CtlConst id="ctPrvShowFlag" runat="server" Width="300" />
<cc1:CtlNumber id="nmMatchIdx" runat="server" Width="300" />
<cc1:CtlText id="txtServerBody" runat="server" Width="300" />
<cc1:CtlText id="txtVisibleBody" runat="server" Width="300" />
<cc1:CtlDate id="dtLatestDate" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
