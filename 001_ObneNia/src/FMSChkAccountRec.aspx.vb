Imports Fennoza.AWFinMain

''' <summary>
''' Page that edits one SvcCheckNote. ShowFrObj copies the object's properties into the form
''' controls, and SaveToObj copies them back. The two methods pair the same properties with the same
''' controls, so a new field must be added to both and to the designer fields.
''' </summary>
Public Class FMSChkAccountRec
    Inherits WelraVio.SysPageBase

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' A page instance is built for each request, so oChk starts as a new SvcCheckNote every time.
    ''' </summary>
    Public oChk As New SvcCheckNote
    Public lMainKey As Integer

    ''' <summary>
    ''' Load is attached here with AddHandler, not through a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oChk.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If lMainKey > 0 Then
                If oChk.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oChk.ErrorMessage
            End If
            PrvCheck()
        End If
    End Sub

    ''' <summary>
    ''' Init only calls InitializeComponent, whose body is empty.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles MyBase.Init
        '
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The save click calls DoSave and nothing else.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()


    End Sub
    Private Sub ShowFrObj()
        txtCheckNoteFlowCode.Value = oChk.CheckNoteFlowCode
        txtCheckNoteCode.Value = oChk.CheckNoteCode
        mtMakingPersonNo.Value = oChk.MakingPersonNo
        dtMakingDate.Value = oChk.MakingDate
        ' The control named mtChkObject holds the CheckObjectNo property.
        mtChkObject.Value = oChk.CheckObjectNo
        ctCheckNoteType.Value = oChk.CheckNoteType
        ctInnerFeeType.Value = oChk.InnerFeeType
        mtCheckContactNo.Value = oChk.CheckContactNo
        txtCheckContactTel.Value = oChk.CheckContactTel
        txtCheckContactEmail.Value = oChk.CheckContactEmail
        ctChkCdtDbtType.Value = oChk.ChkCdtDbtType
        nmChkTotalAmount.Value = oChk.ChkTotalAmount
        ctChkCurrType.Value = oChk.ChkCurrType
        mtDepartmentNo.Value = oChk.DepartmentNo
        txtCheckNote.Value = oChk.CheckNote

        ctAirSeaType.Value = oChk.AirSeaType
        ctImExType.Value = oChk.ImExType
    End Sub

    ''' <summary>
    ''' Mirrors ShowFrObj in reverse. VB converts implicitly, so MakingDate and ChkTotalAmount take
    ''' their values from what the date and number controls return.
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
        oChk.ChkTotalAmount = nmChkTotalAmount.Value
        oChk.ChkCurrType = ctChkCurrType.Value
        oChk.DepartmentNo = mtDepartmentNo.Value
        oChk.CheckNote = txtCheckNote.Value
        oChk.AirSeaType = ctAirSeaType.Value
        oChk.ImExType = ctImExType.Value
    End Sub

    Private Sub PrvCheck()

    End Sub
    Private Function DoSave() As Boolean
        oChk.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oChk.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oChk.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oChk.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oChk.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oChk.CheckNoteID)
        Return True
    End Function
End Class
