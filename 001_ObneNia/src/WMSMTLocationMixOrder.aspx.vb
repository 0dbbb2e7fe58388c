Public Class WMSMTLocationMixOrder : Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Set to True only at the end of BtnSave_ServerClick; it stays False on page loads and on any
    ''' click that throws before the loop ends.
    ''' </summary>
    Public bOK As Boolean = False
    Public strLocationNos As String

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Read from session on every request, postbacks included, so the save handler works on the
        ' same list.
        strLocationNos = CStr(Session("strLocationNos"))
        If Not IsPostBack Then

        End If

        ' Caption and tooltip are set on postbacks too, not only on the first load.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim oLocation As New Fennoza.AWWMSMain.MTLocation
        Dim J As Integer
        ' The upper bound is evaluated once; each item is trimmed and loaded in turn, and the same
        ' MTLocation object is reused for every item.
        For J = 1 To G_objService.SB_SeperateGetCount(strLocationNos, ",")
            oLocation.SetService(G_objService)
            ' Locations that fail to load are skipped without a message, and the result of
            ' SaveToDB is not checked.
            If oLocation.LoadFromDB(G_objService.SB_MyTrim(G_objService.SB_SeperateGetItem(strLocationNos, J, ","))) Then
                oLocation.MixOrderFlag = ctMixOrderFlag.Value
                oLocation.SaveToDB()
            End If

        Next
        ' bOK becomes True even when no location was found or saved.
        bOK = True
    End Sub
End Class
