<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.MTFinItem" %>
<form id="Form1" runat="server">
<cc1:CtlText id="txtFinItemNo" runat="server" Width="300" />
<cc1:CtlConst id="ctFinItemLevel" runat="server" Width="300" />
<cc1:CtlConst id="ctFinItemType" runat="server" Width="300" />
<cc1:CtlText id="txtFinItemNameC" runat="server" Width="300" />
<cc1:CtlText id="txtFinItemNameE" runat="server" Width="300" />
<cc1:CtlConst id="ctFinItemDiffCurFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctFinItemDepartmentFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctFinItemCDType" runat="server" Width="300" />
<cc1:CtlConst id="ctValidFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctFinItemSessionFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctFinItemUserFlag" runat="server" Width="300" />
<cc1:CtlMT id="mtMakingPersonNo" runat="server" Width="300" />
<cc1:CtlConst id="ctFinItemCostCenterFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctFinItemObjectFlag" runat="server" Width="300" />
<cc1:CtlDate id="dtMakingDate" runat="server" Width="300" />
<cc1:CtlConst id="ctFinitemexchangeflag" runat="server" Width="300" />
<cc1:CtlText id="txtFinItemNote" runat="server" Width="300" />
<cc1:CtlConst id="ctFinItemProjectFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctBankReportFlag" runat="server" Width="300" />
<cc1:CtlConst id="ctDailyReportFlag" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
