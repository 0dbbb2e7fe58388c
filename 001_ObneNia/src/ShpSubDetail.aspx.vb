' Lists sub-form rows tied to one key of a shape form. Page_Load reads SubFormIndex and
' RelateField for the ShapeIdx. It appends to the decoded AttSQL a condition that RelateField
' equals the KeyNo value, then points Ctllistview1 at the sub-form with that filter. Without a
' positive sub-form index, the list is turned off.
Imports ADODB

Public Class ShpSubDetail
    Inherits WelraVio.SysPageBase

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要删除或移动下面的代码行。  请勿使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        Dim lShapeIdx As Integer = CInt(Me.G_objService.SB_MyVal(Request.QueryString.Item("ShapeIdx")))
        Dim strAttSQL As String = Me.G_objService.SB_Base64Decode(Me.G_objService.SB_MyTrim(Me.Request.QueryString.Item("AttSQL")))
        Dim lSubFormIdx As Integer
        Dim rsTmp As Recordset

        ' Stays -1 when no SysShpForm row matches, which sends the code to the branch that stops
        ' the list.
        lSubFormIdx = -1
        rsTmp = Me.G_objService.DB_ExecSelectSQL("Select SubFormIndex,RelateField from SysShpForm Where ShapeFormIndex=" & lShapeIdx.ToString, False)
        If Not rsTmp.EOF Then
            ' Single quotes in KeyNo are doubled so the value stays one string literal, e.g. a'b
            ' becomes 'a''b'.
            strAttSQL = strAttSQL & " And " & Me.G_objService.SB_MyTrim(rsTmp.Fields.Item("RelateField").Value) & "='" & Replace(Me.G_objService.SB_MyTrim(Me.Request.QueryString.Item("KeyNo")), "'", "''") & "'"
            lSubFormIdx = CInt(Me.G_objService.SB_MyVal(rsTmp.Fields.Item("SubFormIndex").Value))
        End If

        If lSubFormIdx > 0 Then
            Ctllistview1.FormIndex = lSubFormIdx
            Ctllistview1.AttSQL = strAttSQL
        Else
            Ctllistview1.Running = False
        End If
        Ctllistview1.DoNewUpdate = 640

    End Sub

End Class
