Imports System.Web.UI.WebControls

Imports AWFinMain
Imports WelraVio
Imports LanleTec

Partial Public Class SysExchRateRec
    Inherits WelraVio.SysPageBase

    Private lPrvFromIdx As Integer = 1011102
    Public lPrvValue As CalvoBex.SysConst.PrvFormOperatorConstants = CalvoBex.SysConst.PrvFormOperatorConstants.POP_FULL

    Public oExchRate As New TsExchRate

    ''' <summary>
    ''' Load is wired here by hand, so Page_Load must not also have a Handles Me.Load clause or it
    ''' would run twice per request.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oExchRate to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oExchRate.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oExchRate.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oExchRate.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    Private Sub InitializeComponent()

    End Sub

    '注意: 以下过程是 Web 窗体设计器所必需的
    '可以使用 Web 窗体设计器修改它。
    '不要使用代码编辑器修改它。

#End Region

#Region " Web 控件的 Event 处理过程 "

    ''' <summary>
    ''' All save logic lives in DoSave, and this handler only forwards the click to it.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

#End Region '===============   Web 控件的 Event 处理过程 End =========================================


    Private Sub ShowFrObj()
        Me.dtExchDate.Value = Me.oExchRate.ExchDate
        Me.mtMakingPersonNo.Value = Me.oExchRate.MakingPersonNo

        Me.ctCurrInit.Value = Me.oExchRate.CurrInit
        Me.ctCurrTo.Value = Me.oExchRate.CurrTo
        ' The rate goes through Double for the control and comes back through CDec in SaveToObj,
        ' so digits beyond what a Double holds can change on a round trip.
        Me.nmExchRate.Value = CDbl(Me.oExchRate.ExchRate)
        Me.txtExchNote.Value = Me.oExchRate.ExchNote

        Me.mtDepartmentNo.Value = Me.oExchRate.DepartmentNo
    End Sub

    ''' <summary>
    ''' Mirrors ShowFrObj field for field, so the two lists must change together.
    ''' </summary>
    Private Sub SaveToObj()
        Me.oExchRate.ExchDate = Me.dtExchDate.Value
        Me.oExchRate.MakingPersonNo = Me.mtMakingPersonNo.Value

        Me.oExchRate.CurrInit = Me.ctCurrInit.Value
        Me.oExchRate.CurrTo = Me.ctCurrTo.Value
        Me.oExchRate.ExchRate = CDec(Me.nmExchRate.Value)
        Me.oExchRate.ExchNote = Me.txtExchNote.Value

        Me.oExchRate.DepartmentNo = Me.mtDepartmentNo.Value
    End Sub

    Private Sub PrvChkForm()

    End Sub
    Private Function DoSave() As Boolean
        oExchRate.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oExchRate.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oExchRate.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oExchRate.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oExchRate.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oExchRate.ExchRateID)
        Return True
    End Function
End Class
