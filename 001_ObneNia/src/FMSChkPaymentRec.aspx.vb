Imports System.Data
Imports Fennoza.AWFinMain
Imports DorneZo

Partial Public Class FMSChkPaymentRec
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' Created with New at the field, so each request's page instance gets its own SvcCheckNote,
    ''' which ShowFrObj and SaveToObj both read and write.
    ''' </summary>
    Public oChk As New SvcCheckNote
    Public lMainKey As integer

    ''' <summary>
    ''' Page_Load is attached here with AddHandler rather than by a Handles clause, so it runs on
    ''' every Load of this page.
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

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs on postback from the BtnSave input button and hands the whole save to DoSave.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Copies the nineteen statement fields from oChk into their controls, one to one; SaveToObj
    ''' walks the same fields in the same order in reverse, so a field added here must also be added
    ''' there or it will show but never be saved.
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
        nmChkTotalAmount.Value = oChk.ChkTotalAmount
        ctChkCurrType.Value = oChk.ChkCurrType
        mtDepartmentNo.Value = oChk.DepartmentNo
        txtCheckNote.Value = oChk.CheckNote
        ctAirSeaType.Value = oChk.AirSeaType
        ctImExType.Value = oChk.ImExType
        dtStatementDate.Value = oChk.StatementDate
        ctStatementType.Value = oChk.StatementType
    End Sub

    ''' <summary>
    ''' Writes the control values back onto oChk, field for field with ShowFrObj; dates, amount and
    ''' codes are assigned straight from the controls with no checks in this method.
    ''' </summary>
    Private Sub SaveToObj()
        oChk.CheckNoteFlowCode=txtCheckNoteFlowCode.Value
        oChk.CheckNoteCode=txtCheckNoteCode.Value
        oChk.MakingPersonNo=mtMakingPersonNo.Value
        oChk.MakingDate=dtMakingDate.value
        oChk.CheckObjectNo=mtChkObject.Value
        oChk.CheckNoteType=ctCheckNoteType.Value
        oChk.InnerFeeType=ctInnerFeeType.Value
        oChk.CheckContactNo=mtCheckContactNo.Value
        oChk.CheckContactTel=txtCheckContactTel.Value
        oChk.CheckContactEmail=txtCheckContactEmail.Value
        oChk.ChkCdtDbtType=ctChkCdtDbtType.Value
        oChk.ChkTotalAmount=nmChkTotalAmount.Value
        oChk.ChkCurrType=ctChkCurrType.Value
        oChk.DepartmentNo=mtDepartmentNo.Value
        oChk.CheckNote=txtCheckNote.Value
        oChk.AirSeaType=ctAirSeaType.Value
        oChk.ImExType=ctImExType.Value
        oChk.StatementDate=dtStatementDate.value
        oChk.StatementType=ctStatementType.Value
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
