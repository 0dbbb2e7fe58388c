Imports Fennoza.AWFinMain
Imports Fennoza.DorneZo
Partial Public Class TMSChkAccountRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Moves a statement-of-account note between the page's input controls and one SvcCheckNote
    ''' object. ShowFrObj copies the object's fields into the controls for display, and SaveToObj
    ''' copies the controls back into the same object. The save button forwards to DoSave. Both copy
    ''' routines share oChk, so it must hold data before ShowFrObj runs. Code that persists oChk
    ''' sees the user's entries only after SaveToObj has run.
    ''' </summary>
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents txtCheckNoteFlowCode As WelraVio.CustomControls.CtlText
    Protected WithEvents txtCheckNoteCode As WelraVio.CustomControls.CtlText
    Protected WithEvents mtMakingPersonNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents dtMakingDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents mtChkObject As WelraVio.CustomControls.CtlMT
    Protected WithEvents dtCheckFromDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents dtCheckToDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents ctInnerFeeType As WelraVio.CustomControls.CtlConst
    Protected WithEvents mtCheckContactNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents txtCheckContactTel As WelraVio.CustomControls.CtlText
    Protected WithEvents txtCheckContactEmail As WelraVio.CustomControls.CtlText
    Protected WithEvents ctChkCurrType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctChkCdtDbtType As WelraVio.CustomControls.CtlConst
    Protected WithEvents nmChkTotalAmount As WelraVio.CustomControls.CtlNumber
    Protected WithEvents mtDepartmentNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtSectionNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents txtCheckNote As WelraVio.CustomControls.CtlText
    Protected WithEvents ctCheckNoteType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctAirSeaType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctImExType As WelraVio.CustomControls.CtlConst
    Protected WithEvents CtlTabExt1 As WelraVio.CustomControls.CtlTabExt
    Protected WithEvents BtnFishFlag As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnSave As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' This object is created together with the page instance. Web Forms builds a new page for each
    ''' request, so its values do not carry over between postbacks by themselves.
    ''' </summary>
    Public oChk As New SvcCheckNote
    Public lMainKey As Integer
    Public MatchIndex As Integer

    Public Sub New()
        MyBase.New()
        ' Page_Load is attached to the Load event here instead of through a Handles clause. It
        ' therefore runs at the load stage of every request, postbacks included.
        AddHandler MyBase.Load, AddressOf Page_Load
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' The handler only forwards the click, and all save work happens in DoSave.
        DoSave()
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oChk.SetService(G_objService)
        lMainKey = m_lKeyID
        MatchIndex = G_objService.SB_MyVal(Request("MatchIndex"))
        If Not IsPostBack Then
            If lMainKey > 0 Then
                If oChk.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oChk.ErrorMessage
            Else
                oChk.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oChk.MakingDate = Now
                oChk.DepartmentNo = G_objService.LG_GetParaStr(100)
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub

    '完成标志:对账单置为完成
    Private Sub BtnFishFlag_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnFishFlag.ServerClick
        If oChk.ChangeFinishFlag(lMainKey, 1) Then ShowFrObj() Else m_strErrorMsg = oChk.ErrorMessage
    End Sub

    Private Function DoSave() As Boolean
        If lMainKey > 0 AndAlso Not oChk.LoadFromDB(lMainKey) Then
            m_strErrorMsg = "Save Data But Load Error!" & oChk.ErrorMessage
            Return False
        End If
        SaveToObj()
        If oChk.CheckNoteFlowCode = "" Then oChk.CheckNoteFlowCode = oChk.FlowNo(oChk.CheckNoteType)
        If Not oChk.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oChk.ErrorMessage
            Return False
        End If
        If lMainKey <= 0 Then PageAfterSaveInit(oChk.CheckNoteID)
        Return True
    End Function

    ''' <summary>
    ''' Copies oChk into the controls field by field, so each control shows exactly what the object
    ''' holds. The two check-period dates are set last.
    ''' </summary>
    Private Sub ShowFrObj()

        txtCheckNoteFlowCode.Value = oChk.CheckNoteFlowCode
        txtCheckNoteCode.Value = oChk.CheckNoteCode
        mtMakingPersonNo.Value = oChk.MakingPersonNo
        dtMakingDate.Value = oChk.MakingDate
        mtChkObject.Value = oChk.CheckObjectNo
        ctCheckNoteType.Value = oChk.CheckNoteType
        ctInnerFeeType.Value = oChk.InnerFeeType
        mtCheckContactNo.Value = oChk.CheckContactNo
        txtCheckContactTel.Value = oChk.CheckContactTel
        txtCheckContactEmail.Value = oChk.CheckContactEmail
        ctChkCdtDbtType.Value = oChk.ChkCdtDbtType
        ' The amount goes through CDbl before it reaches the number control, so the stored value
        ' must be convertible to Double.
        nmChkTotalAmount.Value = CDbl(oChk.ChkTotalAmount)
        ctChkCurrType.Value = oChk.ChkCurrType
        mtDepartmentNo.Value = oChk.DepartmentNo
        txtCheckNote.Value = oChk.CheckNote
        mtSectionNo.Value = oChk.SectionNo
        ctAirSeaType.Value = oChk.AirSeaType
        ctImExType.Value = oChk.ImExType

        dtCheckFromDate.Value = oChk.CheckFromDate
        dtCheckToDate.Value = oChk.CheckToDate

    End Sub

    ''' <summary>
    ''' This is the reverse of ShowFrObj. Each control's current value overwrites the matching oChk
    ''' field, so values loaded earlier into those fields are replaced by what the user entered.
    ''' </summary>
    Private Sub SaveToObj()


        oChk.CheckNoteFlowCode = txtCheckNoteFlowCode.Value
        oChk.CheckNoteCode = txtCheckNoteCode.Value
        oChk.MakingPersonNo = mtMakingPersonNo.Value
        oChk.MakingDate = dtMakingDate.Value
        oChk.CheckObjectNo = mtChkObject.Value
        oChk.CheckNoteType = ctCheckNoteType.Value
        oChk.InnerFeeType = ctInnerFeeType.Value
        oChk.CheckContactNo = mtCheckContactNo.Value
        oChk.CheckContactTel = txtCheckContactTel.Value
        oChk.CheckContactEmail = txtCheckContactEmail.Value
        oChk.ChkCdtDbtType = ctChkCdtDbtType.Value
        oChk.ChkCurrType = ctChkCurrType.Value
        oChk.DepartmentNo = mtDepartmentNo.Value
        oChk.SectionNo = mtSectionNo.Value
        ' InnerType has no control on this page, so every note that passes through here is set to
        ' 2, whatever value was loaded before.
        oChk.InnerType = 2 '直接赋值
        oChk.CheckNote = txtCheckNote.Value
        oChk.AirSeaType = ctAirSeaType.Value
        oChk.ImExType = ctImExType.Value
        oChk.CheckFromDate = dtCheckFromDate.Value
        oChk.CheckToDate = dtCheckToDate.Value

    End Sub

    Private Sub PrvCheck()

    End Sub

End Class
