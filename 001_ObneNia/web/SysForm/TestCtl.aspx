<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TestCtl" %>
<form id="Form1" runat="server">
<cc1:CtlQuery id="CtlQuery1" runat="server" />
<cc1:CtlQuery id="CtlQuery2" runat="server" />
<cc1:CtlText id="txtOrderBillCode" runat="server" Width="300" />
<cc1:CtlText id="CtlText2" runat="server" Width="300" />
<cc1:CtlCheckList id="chkObjTypeIdx" runat="server" />
<cc1:CtlMT id="CtlMT4" runat="server" Width="300" />
<cc1:CtlMT id="mtCustomerNo" runat="server" Width="300" />
<cc1:CtlConst id="ctStkGetType" runat="server" Width="300" />
<cc1:CtlConst id="CtlConst2" runat="server" Width="300" />
<cc1:CtlMT id="mtCarCode" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT5" runat="server" Width="300" />
<cc1:CtlNumber id="nmTrkQty" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber2" runat="server" Width="300" />
<cc1:CtlDate id="dtTrkParkDate" runat="server" Width="300" />
<cc1:CtlDate id="dtTrkRetDate" runat="server" Width="300" />
<cc1:CtlText id="CtlText5" runat="server" Width="300" />
<cc1:CtlText id="txtOutSaleNote" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT3" runat="server" Width="300" />
<cc1:CtlText id="CtlText3" runat="server" Width="300" />
<cc1:CtlButton id="BtnSave1" runat="server" />
<cc1:CtlButton id="CtlButton1" runat="server" />
<cc1:CtlButton id="CtlButton2" runat="server" />
<cc1:CtlButton id="CtlButton3" runat="server" />
<cc1:CtlButton id="CtlButton4" runat="server" />
<cc1:CtlButton id="CtlButton5" runat="server" />
<cc1:CtlText id="CtlText1" runat="server" Width="300" />
<cc1:CtlConst id="CtlConst1" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT1" runat="server" Width="300" />
<cc1:CtlMT id="CtlMT2" runat="server" Width="300" />
<cc1:CtlNumber id="CtlNumber1" runat="server" Width="300" />
<cc1:CtlDate id="Ctldate1" runat="server" Width="300" />
<cc1:CtlDate id="Ctldate2" runat="server" Width="300" />
<input type="button" id="BtnSave" runat="server" />
<cc1:CtlText id="CtlText4" runat="server" Width="300" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
