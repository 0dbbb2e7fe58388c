Imports System.Web.HttpContext

Imports CalvoBex.SysLogger
Imports CalvoBex.SysConst
Imports CalvoBex.SysUtil

Partial Public Class TsDangerRec
    Inherits WelraVio.SysPageBase

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' The one record object that ShowFrObj fills the controls from and SaveToObj writes the
    ''' controls into. ASP.NET builds a new page object for each request, so this is a fresh
    ''' instance on every request and keeps no values between postbacks by itself.
    ''' </summary>
    Public oTdg As New AWSvcMain.TsIMDG
    Public strUNIndex As String

    ''' <summary>
    ''' Page_Load is attached here with AddHandler rather than through a Handles clause, so it still
    ''' runs on the Load event of every request.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oTdg to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oTdg.SetService(G_objService)
        If Not IsPostBack Then
            If m_strKeyNo.Length > 0 Then
                If oTdg.LoadFromDB(m_strKeyNo) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oTdg.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub

    ''' <summary>
    ''' Init fires before Load, so anything set up in InitializeComponent is ready before Page_Load
    ''' and the button handlers run.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' On a postback, a server click is raised after Load, so DoSave sees whatever state Page_Load
    ''' has prepared.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Clicking the new button goes through DoNew, which resets the record state and redraws the
    ''' form.
    ''' </summary>
    Private Sub BtnNew_ServerClick(sender As Object, e As EventArgs) Handles BtnNew.ServerClick
        DoNew()
    End Sub

    ''' <summary>
    ''' The status and key are kept in ViewState, so they travel with the page and can be read again
    ''' on the next postback. Marking the status NotExists with an empty key sets the form up for a
    ''' record that is not yet stored.
    ''' </summary>
    Private Function DoNew() As Boolean
        Me.ViewState("VS_ObjStatus") = SysObjStatusConstants.NotExists
        Me.ViewState("VS_IDKey") = ""

        ' The form then shows whatever oTdg holds at this point, so the fields reflect the object
        ' rather than what the user last typed.
        Call ShowFrObj()
    End Function

    ''' <summary>
    ''' This copies each property to its control. SaveToObj is its mirror, so a new field needs a
    ''' line in both methods to survive a round trip.
    ''' </summary>
    Private Sub ShowFrObj()
        With oTdg
            txtUnIndex.Value = .UnIndex
            txtUnNo.Value = .UnNo
            txtProperShpName.Value = .ProperShpName
            txtPackingGrp.Value = .PackingGrp
            txtclassOrDiv.Value = .classOrDiv
            txtSubsidiaryRisk.Value = .SubsidiaryRisk

            ' The CtlConst control takes an integer; the text goes through SB_MyVal, so "2" shows as
            ' 2 and the empty text of a new record as 0.
            ctClearLvQrt.Value = CInt(G_objService.SB_MyVal(.ClearLvQrt))

            txtSourcesOfHeat.Value = .SourcesOfHeat
            txtFoodStuffs.Value = .FoodStuffs
            txtExtendStowage.Value = .ExtendStowage
            txtExtendClsOrDiv.Value = .ExtendClsOrDiv
            txtExtendSegregate.Value = .ExtendSegregate
            txtFlashPoint.Value = .FlashPoint
            txtMarinePollute.Value = .MarinePollute
            txtSpecialProvate.Value = .SpecialProvate
            txtLimitedQuantity.Value = .LimitedQuantity
            txtPackingInstruct.Value = .PackingInstruct
            txtPackingProvide.Value = .PackingProvide
            txtIbcInstruct.Value = .IbcInstruct
            txtIbc_Provide.Value = .Ibc_Provide
            txtTankInstructImo.Value = .TankInstructImo
            txtTankInstructUn.Value = .TankInstructUn
            txtTankInstructProvate.Value = .TankInstructProvate
            txtEMS.Value = .EMS
            txtMFAG.Value = .MFAG
            txtStowageAndSegregate.Value = .StowageAndSegregate
            txtStowageAndObservate.Value = .StowageAndObservate
            txtRestrictionPport.Value = .RestrictionPport
            txtRestrictionOperator.Value = .RestrictionOperator
            txtRestrictionVessel.Value = .RestrictionVessel
            txtOtherrulePsa.Value = .OtherrulePsa
            txtOtherruleLpk.Value = .OtherruleLpk
            txtOtherruleCfr49.Value = .OtherruleCfr49
            txtOtherruleSrilanka.Value = .OtherruleSrilanka
            txtOtherruleRemark.Value = .OtherruleRemark
            txtIMDGCode.Value = .IMDGCode
        End With
    End Sub

    ''' <summary>
    ''' This copies the controls into oTdg, so it has to run before oTdg is saved, or the old values
    ''' are written.
    ''' </summary>
    Private Sub SaveToObj()
        With oTdg
            .UnIndex = txtUnIndex.Value
            .UnNo = txtUnNo.Value
            .ProperShpName = txtProperShpName.Value
            .PackingGrp = txtPackingGrp.Value
            .classOrDiv = txtclassOrDiv.Value
            .SubsidiaryRisk = txtSubsidiaryRisk.Value

            ' The integer from the control goes back as text, so a value of 2 is stored as "2".
            ' This matches the CInt in ShowFrObj.
            .ClearLvQrt = CStr(ctClearLvQrt.Value)

            .SourcesOfHeat = txtSourcesOfHeat.Value
            .FoodStuffs = txtFoodStuffs.Value
            .ExtendStowage = txtExtendStowage.Value
            .ExtendClsOrDiv = txtExtendClsOrDiv.Value
            .ExtendSegregate = txtExtendSegregate.Value
            .FlashPoint = txtFlashPoint.Value
            .MarinePollute = txtMarinePollute.Value
            .SpecialProvate = txtSpecialProvate.Value
            .LimitedQuantity = txtLimitedQuantity.Value
            .PackingInstruct = txtPackingInstruct.Value
            .PackingProvide = txtPackingProvide.Value
            .IbcInstruct = txtIbcInstruct.Value
            .Ibc_Provide = txtIbc_Provide.Value
            .TankInstructImo = txtTankInstructImo.Value
            .TankInstructUn = txtTankInstructUn.Value
            .TankInstructProvate = txtTankInstructProvate.Value
            .EMS = txtEMS.Value
            .MFAG = txtMFAG.Value
            .StowageAndSegregate = txtStowageAndSegregate.Value
            .StowageAndObservate = txtStowageAndObservate.Value
            .RestrictionPport = txtRestrictionPport.Value
            .RestrictionOperator = txtRestrictionOperator.Value
            .RestrictionVessel = txtRestrictionVessel.Value
            .OtherrulePsa = txtOtherrulePsa.Value
            .OtherruleLpk = txtOtherruleLpk.Value
            .OtherruleCfr49 = txtOtherruleCfr49.Value
            .OtherruleSrilanka = txtOtherruleSrilanka.Value
            .OtherruleRemark = txtOtherruleRemark.Value
            .IMDGCode = txtIMDGCode.Value
        End With

    End Sub

    Private Sub PrvCheck()

    End Sub

    Private Function DoSave() As Boolean
        oTdg.SetService(G_objService)
        If m_strKeyNo.Length > 0 AndAlso Not oTdg.LoadFromDB(m_strKeyNo) Then
            m_strErrorMsg = "Save Data But Load Error!" & oTdg.ErrorMessage & "Key=" & m_strKeyNo
            Return False
        End If
        SaveToObj()
        If Not oTdg.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oTdg.ErrorMessage
            Return False
        End If
        If m_strKeyNo.Length = 0 Then PageAfterSaveInit(oTdg.UnIndex)
        Return True
    End Function
End Class
