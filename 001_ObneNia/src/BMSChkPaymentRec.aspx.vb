Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Xml.Xsl
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WelraVio.CustomControls
Imports Fennoza.AWFinMain
Imports LanleTec
Imports System.Data
Imports System.Xml.Serialization
''' <summary>
''' Edits one manual payment statement held in oChk. ShowFrObj copies each statement field from oChk
''' into its page control, and SaveToObj copies the controls back. Any save path must therefore call
''' SaveToObj before persisting. Flags travel as 1/0 integers on the object and as check boxes on
''' the page. Because oChk is created with each page instance, every request starts from a fresh
''' object, so its data must be reloaded or posted back.
''' </summary>
Public Class BMSChkPaymentRec : Inherits WelraVio.SysPageBase
    Public oChk As New Fennoza.AWFinMain.SvcCheckNote
    Public lMainKey As Int32
    Dim strTabInvisible As String = ""
    Public Sub New()
        ' Load is wired by hand here, so Page_Load needs no Handles clause; adding one as well
        ' would run it twice per request.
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
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    Private Sub ShowFrObj()
        ' Only the value 1 ticks a box; 0 or any other number, such as 2, leaves it clear.
        ISFMSFlag.Checked = IIf(oChk.ISFMSFlag = 1, True, False)
        ISWMSFlag.Checked = IIf(oChk.ISWMSFlag = 1, True, False)
        ISTMSFlag.Checked = IIf(oChk.ISTMSFlag = 1, True, False)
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
        mtSectionNo.Value = oChk.SectionNo

    End Sub
    Private Sub SaveToObj()
        ' A checked box stores 1 and an unchecked one 0, the inverse of the mapping in ShowFrObj.
        oChk.ISFMSFlag = IIf(ISFMSFlag.Checked, 1, 0)
        oChk.ISWMSFlag = IIf(ISWMSFlag.Checked, 1, 0)
        oChk.ISTMSFlag = IIf(ISTMSFlag.Checked, 1, 0)
        ' The flow code comes from oChk.FlowNo(1), not from txtCheckNoteFlowCode, so anything
        ' typed in that box is discarded on save.
        oChk.CheckNoteFlowCode = oChk.FlowNo(1)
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
        oChk.StatementDate = dtStatementDate.Value
        oChk.StatementType = ctStatementType.Value
        ' Every statement saved from this page is marked Manual; ShowFrObj does not read
        ' InnerType, so the page never shows it.
        oChk.InnerType = EnumCheckNoteInnerType.Manual
        oChk.SectionNo = mtSectionNo.Value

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
