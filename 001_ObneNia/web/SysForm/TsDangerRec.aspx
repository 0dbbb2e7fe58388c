<%@ Page Language="C#" AutoEventWireup="false" Inherits="ObneNia.TsDangerRec" %>
<form id="Form1" runat="server">
<input type="button" id="BtnSave" runat="server" />
<input type="button" id="BtnNew" runat="server" />
<cc1:CtlText id="txtUnIndex" runat="server" Width="300" />
<cc1:CtlText id="txtUnNo" runat="server" Width="300" />
<cc1:CtlText id="txtProperShpName" runat="server" Width="300" />
<cc1:CtlText id="txtPackingGrp" runat="server" Width="300" />
<cc1:CtlText id="txtclassOrDiv" runat="server" Width="300" />
<cc1:CtlText id="txtSubsidiaryRisk" runat="server" Width="300" />
<cc1:CtlConst id="ctClearLvQrt" runat="server" Width="300" />
<cc1:CtlText id="txtSourcesOfHeat" runat="server" Width="300" />
<cc1:CtlText id="txtFoodStuffs" runat="server" Width="300" />
<cc1:CtlText id="txtExtendStowage" runat="server" Width="300" />
<cc1:CtlText id="txtExtendClsOrDiv" runat="server" Width="300" />
<cc1:CtlText id="txtExtendSegregate" runat="server" Width="300" />
<cc1:CtlText id="txtFlashPoint" runat="server" Width="300" />
<cc1:CtlText id="txtMarinePollute" runat="server" Width="300" />
<cc1:CtlText id="txtSpecialProvate" runat="server" Width="300" />
<cc1:CtlText id="txtLimitedQuantity" runat="server" Width="300" />
<cc1:CtlText id="txtPackingInstruct" runat="server" Width="300" />
<cc1:CtlText id="txtPackingProvide" runat="server" Width="300" />
<cc1:CtlText id="txtIbcInstruct" runat="server" Width="300" />
<cc1:CtlText id="txtIbc_Provide" runat="server" Width="300" />
<cc1:CtlText id="txtTankInstructImo" runat="server" Width="300" />
<cc1:CtlText id="txtTankInstructUn" runat="server" Width="300" />
<cc1:CtlText id="txtTankInstructProvate" runat="server" Width="300" />
<cc1:CtlText id="txtEMS" runat="server" Width="300" />
<cc1:CtlText id="txtMFAG" runat="server" Width="300" />
<cc1:CtlText id="txtStowageAndSegregate" runat="server" Width="300" />
<cc1:CtlText id="txtStowageAndObservate" runat="server" Width="300" />
<cc1:CtlText id="txtRestrictionPport" runat="server" Width="300" />
<cc1:CtlText id="txtRestrictionOperator" runat="server" Width="300" />
<cc1:CtlText id="txtRestrictionVessel" runat="server" Width="300" />
<cc1:CtlText id="txtOtherrulePsa" runat="server" Width="300" />
<cc1:CtlText id="txtOtherruleLpk" runat="server" Width="300" />
<cc1:CtlText id="txtOtherruleCfr49" runat="server" Width="300" />
<cc1:CtlText id="txtOtherruleSrilanka" runat="server" Width="300" />
<cc1:CtlText id="txtOtherruleRemark" runat="server" Width="300" />
<cc1:CtlText id="txtIMDGCode" runat="server" Width="300" />
<cc1:CtlQuery id="CtlQuery1" runat="server" />
<cc1:CtlListView id="Ctllistview1" runat="server" />
</form>
<% if (!String.IsNullOrEmpty(m_strShowMsg)) { %><script type="text/javascript">alert("<%= HttpUtility.JavaScriptStringEncode(m_strShowMsg) %>");</script><% } %><%= HttpUtility.HtmlEncode(m_strErrorMsg) %>
