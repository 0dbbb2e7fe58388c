<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.SvcOrderSubPic" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtPicNote" runat="server" Width="300" />
<input type="file" id="SelectFile" runat="server" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlText id="txtPicFileName" runat="server" Width="300" />
<cc1:CtlText id="txtPicSize" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
<cc1:CtlMT id="mtPicDocumentNo" runat="server" Width="300" />
<cc1:CtlConst id="ctPicFromType" runat="server" Width="300" />
<cc1:CtlConst id="CtlPicShowType" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
