Partial Public Class TMSChkPaymentRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Service object shared by ShowFrObj and SaveToObj: the first reads its properties into the
    ''' controls and the second writes the controls back, so a new field must be added to both.
    ''' </summary>
    Public oChk As New Fennoza.AWFinMain.SvcCheckNote
    Public lMainKey As Integer
    ''' <summary>
    ''' Attaches Page_Load to the Load event in code rather than through a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oChk to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oChk.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oChk.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oChk.ErrorMessage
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
    ''' The click only delegates to DoSave and changes no state itself.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Me.DoSave()
    End Sub
    ''' <summary>
    ''' Copies twenty properties of oChk one to one into their matching controls, with no conversion
    ''' or null checks.
    ''' </summary>
    Private Sub ShowFrObj()
        Me.txtCheckNoteFlowCode.Value = oChk.CheckNoteFlowCode
        Me.txtCheckNoteCode.Value = oChk.CheckNoteCode
        Me.mtMakingPersonNo.Value = oChk.MakingPersonNo
        Me.dtMakingDate.Value = oChk.MakingDate
        Me.mtChkObject.Value = oChk.CheckObjectNo
        Me.ctCheckNoteType.Value = oChk.CheckNoteType
        Me.ctInnerFeeType.Value = oChk.InnerFeeType
        Me.mtCheckContactNo.Value = oChk.CheckContactNo
        Me.txtCheckContactTel.Value = oChk.CheckContactTel
        Me.txtCheckContactEmail.Value = oChk.CheckContactEmail
        Me.ctChkCdtDbtType.Value = oChk.ChkCdtDbtType
        Me.nmChkTotalAmount.Value = oChk.ChkTotalAmount
        Me.ctChkCurrType.Value = oChk.ChkCurrType
        Me.mtDepartmentNo.Value = oChk.DepartmentNo
        Me.txtCheckNote.Value = oChk.CheckNote
        Me.ctAirSeaType.Value = oChk.AirSeaType
        Me.ctImExType.Value = oChk.ImExType
        Me.dtStatementDate.Value = oChk.StatementDate
        Me.ctStatementType.Value = oChk.StatementType
        Me.mtSectionNo.Value = oChk.SectionNo
    End Sub
    ''' <summary>
    ''' The flow code is not read from txtCheckNoteFlowCode but overwritten from oChk.FlowNo(1), so
    ''' edits in that box are discarded; every other shown field comes from its control.
    ''' </summary>
    Private Sub SaveToObj()
        '不能在UI上改的，在数据层中赋值
        '客户端需要获取一些值：
        '客户端在CMS生成CheckNoteFlovCode！每个Obj数据层根据需要各自生成自己的号码
        '客户端根据需要获取一些值
        oChk.CheckNoteFlowCode = oChk.FlowNo(1)
        oChk.CheckNoteCode = Me.txtCheckNoteCode.Value
        oChk.MakingPersonNo = Me.mtMakingPersonNo.Value
        oChk.MakingDate = Me.dtMakingDate.Value
        oChk.CheckObjectNo = Me.mtChkObject.Value
        oChk.CheckNoteType = Me.ctCheckNoteType.Value
        oChk.InnerFeeType = Me.ctInnerFeeType.Value
        oChk.CheckContactNo = Me.mtCheckContactNo.Value
        oChk.CheckContactTel = Me.txtCheckContactTel.Value
        oChk.CheckContactEmail = Me.txtCheckContactEmail.Value
        oChk.ChkCdtDbtType = Me.ctChkCdtDbtType.Value
        oChk.ChkTotalAmount = Me.nmChkTotalAmount.Value
        oChk.ChkCurrType = Me.ctChkCurrType.Value
        oChk.DepartmentNo = Me.mtDepartmentNo.Value
        oChk.CheckNote = Me.txtCheckNote.Value
        oChk.AirSeaType = Me.ctAirSeaType.Value
        oChk.ImExType = Me.ctImExType.Value
        oChk.StatementDate = Me.dtStatementDate.Value
        oChk.StatementType = Me.ctStatementType.Value
        ' InnerType has no control on the page and is set to the fixed value 2 on every call,
        ' whatever was loaded.
        oChk.InnerType = 2
        oChk.SectionNo = Me.mtSectionNo.Value
    End Sub
    Private Sub PrvCheck()
        '但不能将检查过程写在这里，否则把所有业务规则暴露给客户端！很不安全！
        '借助框架的“逻辑单元”来对实体类进行检查
        '同时将“逻辑单元”定义在基础层。这样客户端就可以调用同一实体的“逻辑单元”。
        '客户端下单前可以先做“逻辑单元”的检查！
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
