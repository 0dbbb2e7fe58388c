Imports WelraVio
Imports LanleTec
Imports CalvoBex

Partial Class SysFinanceRateRec
    Inherits SysPageBase
    Private lPrvFromIdx As Integer = 1011102
    ''' <summary>
    ''' Starts at Modify. The page creates a fresh rate object with each instance, so its values
    ''' last only for the current request.
    ''' </summary>
    Public lPrvValue As SysConst.PrvFormOperatorConstants = SysConst.PrvFormOperatorConstants.Modify
    Public oAccountingRate As New MTAccountingRate               '汇率维护信息对象

    Public Sub New()
        ' The Load event is wired here rather than with a Handles clause; adding Handles
        ' MyBase.Load as well would make Page_Load run twice per request.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oAccountingRate to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oAccountingRate.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oAccountingRate.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oAccountingRate.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

#Region " Web Form 设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' The HTML save button's server click goes straight to DoSave, with no checks of its own
    ''' here.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Copies the rate object into the six controls. SaveToObj does the reverse, so a field
    ''' added to one must be added to the other with the same pairing: ctCurrInit is the base
    ''' currency and ctCurrTo the target.
    ''' </summary>
    Private Sub ShowFrObj()
        dtExchDate.Value = oAccountingRate.AccountingRateDate      '汇率日期
        mtMakingPersonNo.Value = oAccountingRate.MakingPersonNo    '经办人
        ctCurrInit.Value = oAccountingRate.StandardCurrency      '本位币 
        ctCurrTo.Value = oAccountingRate.AccountingCurrency      '财务币
        nmExchRate.Value = oAccountingRate.AccountingRate     '汇率
        txtExchNote.Value = oAccountingRate.AccountingNote       '汇率备注
    End Sub

    Private Sub SaveToObj()
        oAccountingRate.AccountingRateDate = dtExchDate.Value      '汇率日期
        oAccountingRate.MakingPersonNo = mtMakingPersonNo.Value    '经办人
        oAccountingRate.StandardCurrency = ctCurrInit.Value        '本位币
        oAccountingRate.AccountingCurrency = ctCurrTo.Value        '财务币
        oAccountingRate.AccountingRate = nmExchRate.Value          '汇率
        oAccountingRate.AccountingNote = txtExchNote.Value         '汇率备注
    End Sub

    Private Sub PrvChkForm()

    End Sub
    Private Function DoSave() As Boolean
        oAccountingRate.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oAccountingRate.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oAccountingRate.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oAccountingRate.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oAccountingRate.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oAccountingRate.AccountingRateID)
        Return True
    End Function
End Class
