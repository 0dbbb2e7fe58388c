Imports ADODB
Partial Public Class ShpWithDetailBottom
    Inherits WelraVio.SysPageBase


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lShapeIdx As Integer = G_objService.SB_MyVal(Request.QueryString("ShapeIdx"))
        Dim strAttSQL As String = G_objService.SB_Base64Decode(G_objService.SB_MyTrim(Request.QueryString("AttSQL")))
        Dim rsTemp As ADODB.Recordset
        Dim lSubFormIdx As Integer = -1


        rsTemp = G_objService.DB_ExecSelectSQL("Select SubFormIndex,RelateField from SysShpForm Where ShapeFormIndex=" & lShapeIdx.ToString, False)
        If rsTemp.EOF = False Then
            strAttSQL &= " And " & G_objService.SB_MyTrim(rsTemp.Fields("RelateField").Value) & "='" + Replace(G_objService.SB_MyTrim(Request.QueryString("KeyNo")), "'", "''") + "'"
            lSubFormIdx = G_objService.SB_MyVal(rsTemp.Fields("SubFormIndex").Value)
        End If

        If lSubFormIdx > 0 Then
            Ctllistview1.FormIndex = lSubFormIdx
            Ctllistview1.AttSQL = strAttSQL
        Else
            Ctllistview1.Running = False
        End If

        Ctllistview1.DoNewUpdate = &H280
    End Sub


End Class
