Partial Public Class TsDangerRec

    '''<summary>
    '''BtnSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnNew control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnNew As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtUnIndex control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtUnIndex As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtUnNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtUnNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtProperShpName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtProperShpName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtPackingGrp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPackingGrp As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtclassOrDiv control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtclassOrDiv As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtSubsidiaryRisk control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSubsidiaryRisk As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctClearLvQrt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctClearLvQrt As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtSourcesOfHeat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSourcesOfHeat As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtFoodStuffs control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFoodStuffs As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtExtendStowage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtExtendStowage As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtExtendClsOrDiv control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtExtendClsOrDiv As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtExtendSegregate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtExtendSegregate As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtFlashPoint control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFlashPoint As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtMarinePollute control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtMarinePollute As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtSpecialProvate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSpecialProvate As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtLimitedQuantity control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtLimitedQuantity As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtPackingInstruct control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPackingInstruct As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtPackingProvide control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPackingProvide As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtIbcInstruct control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIbcInstruct As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtIbc_Provide control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIbc_Provide As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtTankInstructImo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTankInstructImo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtTankInstructUn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTankInstructUn As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtTankInstructProvate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTankInstructProvate As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtEMS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEMS As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtMFAG control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtMFAG As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtStowageAndSegregate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtStowageAndSegregate As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtStowageAndObservate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtStowageAndObservate As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtRestrictionPport control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRestrictionPport As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtRestrictionOperator control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRestrictionOperator As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtRestrictionVessel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRestrictionVessel As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOtherrulePsa control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOtherrulePsa As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOtherruleLpk control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOtherruleLpk As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOtherruleCfr49 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOtherruleCfr49 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOtherruleSrilanka control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOtherruleSrilanka As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOtherruleRemark control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOtherruleRemark As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtIMDGCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIMDGCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlQuery1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CtlQuery1 As Global.WelraVio.CustomControls.CtlQuery

    '''<summary>
    '''Ctllistview1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Ctllistview1 As Global.WelraVio.CustomControls.CtlListView
End Class
