' Edits the account code of the invoice record keyed by m_lKeyID. The first load shows the code in
' txtAccountCode, and saving reloads the record, copies the field back and writes it. Failures set
' m_strErrorMsg.
Imports WelraVio

Partial Public Class SvcInvSignfor
    Inherits SysPageBase

    Private designerPlaceholderDeclaration As System.Object
    Protected oFin As New Fennoza.AWFinMain.SvcInvoice
    Public lMainKey As Integer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'Put user code to initialize the page here
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oFin.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If oFin.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oFin.ErrorMessage
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' The record is reloaded on each save because oFin is created anew per request, and
        ' success exits before the error message is set.
        If oFin.LoadFromDB(lMainKey) Then
            SaveToObj()
            If oFin.SaveToDB() Then Exit Sub
        End If
        m_strErrorMsg = "Save Data Error!" & oFin.ErrorMessage
    End Sub

    '将数据传入前台
    Private Sub ShowFrObj()
        txtAccountCode.Value = oFin.AccountCode
    End Sub
    '       将数据传入后台
    Private Sub SaveToObj()
        oFin.AccountCode = txtAccountCode.Value
    End Sub
End Class
