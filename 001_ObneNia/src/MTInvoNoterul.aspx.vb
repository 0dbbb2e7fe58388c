Partial Public Class MTInvoNoterul : Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The business object this page edits; ShowFrObj fills the controls from it and SaveToObj
    ''' writes the control values back into it.
    ''' </summary>
    Public fk As New DorneZo.MTInvoNoterul()

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要改动此处的代码。请将初始化页的用户代码放在 Page_Init 过程中。
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' These two controls are declared here rather than in the designer file, and neither ShowFrObj
    ''' nor SaveToObj reads or writes them.
    ''' </summary>
    Protected WithEvents mtLatestPersonNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents dtLatestDate As WelraVio.CustomControls.CtlDate


    Private strbillingNo As String

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        fk.SetService(G_objService)
        strbillingNo = G_objService.SB_MyTrim(Request("MainKey"))
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If fk.LoadFromDB(m_lKeyID) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & fk.ErrorMessage
            Else
                fk.MakingPersonNo = G_objService.LG_GetParaStr(101)
                fk.Makingdate = Now
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        If m_lKeyID > 0 AndAlso Not fk.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & fk.ErrorMessage & "Key=" & strbillingNo
            Exit Sub
        End If
        SaveToObj()
        If Not fk.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & fk.ErrorMessage
        ElseIf m_lKeyID <= 0 Then
            PageAfterSaveInit(fk.InvoNoterulID)
        End If
    End Sub

    '针对以下帐单，显示页面值
    Private Sub ShowFrObj()
        txtRulName.Value = fk.RulName
        mtObjectNo.Value = fk.ObjectNo
        txtRulMark.Value = fk.RulMark
        ctPrintFeeNameType.Value = fk.PrintFeeNameType
        ctInvoType.Value = fk.InvoType
        ctCurrencyType.Value = fk.CurrencyType
        mtMakingPersonNo.Value = fk.MakingPersonNo
        dtMakingDate.Value = fk.Makingdate
        ' The rule number is shown, but SaveToObj never copies it back, so edits to
        ' txtInvoNoterulNo do not reach fk.
        txtInvoNoterulNo.Value = fk.InvoNoterulNo
    End Sub
    Private Sub SaveToObj()
        fk.RulName = txtRulName.Value
        fk.ObjectNo = mtObjectNo.Value
        fk.RulMark = txtRulMark.Value
        fk.PrintFeeNameType = ctPrintFeeNameType.Value
        fk.InvoType = ctInvoType.Value
        fk.CurrencyType = ctCurrencyType.Value
        fk.Makingdate = dtMakingDate.Value
        fk.MakingPersonNo = mtMakingPersonNo.Value

    End Sub
    Private Sub PrvCheck()
        ' Both checks use privilege code 0, and the object check also receives fk itself.
        PageChkPrvObject(0, fk)
        PageChkPrvForm(0)

    End Sub
End Class
