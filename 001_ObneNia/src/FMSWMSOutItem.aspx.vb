Public Class FMSWMSOutItem
    Inherits WelraVio.SysPageBase

    Public bOK As Boolean = False
    Public lOK As Integer = 0
    Public oHBL As New DorneZo.SvcCBPartBill
    ''' <summary>
    ''' Comma-separated house bill IDs taken from the request, for example "12,15".
    ''' </summary>
    Public strHBLIDs As String = ""


#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此处放置初始化页的用户代码
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ' Read on every request, including the save postback, so DoSave works on the same IDs the
        ' page was opened with.
        strHBLIDs = G_objService.SB_MyTrim(Request("HBLIDs"))
        If Not IsPostBack Then
            ' Defaults are filled only on first load and only when at least one ID was passed, so
            ' values the user edits survive the postback.
            If strHBLIDs.Length > 0 Then
                dtStockOutDate.Value = Now()
                mtStockOutPerNo.Value = G_objService.LG_GetParaStr(101)
            End If

        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Function DoSave() As Boolean
        ' One bill object is reused: each pass reloads it before changing the stock fields.
        oHBL.SetService(G_objService)
        Dim intIdx As Integer = 1
        Dim lngItemID As Integer
        For intIdx = 1 To G_objService.SB_SeperateGetCount(strHBLIDs, ",")
            ' With "12,15" the count is 2 and items 1 and 2 give 12 and 15; a non-numeric item
            ' makes CInt throw, leaving earlier bills already saved.
            lngItemID = CInt(G_objService.SB_SeperateGetItem(strHBLIDs, intIdx, ","))
            ' Bills that fail to load are skipped without notice.
            If oHBL.LoadFromDB(lngItemID) = True Then
                oHBL.Obj_Stock.StockOutFlag = 1
                oHBL.Obj_Stock.StockOutDate = dtStockOutDate.Value
                oHBL.Obj_Stock.StockOutPerNo = mtStockOutPerNo.Value
                oHBL.SaveToDB()
            End If
        Next
        ' Set after the loop no matter how many bills were saved.
        lOK = 1
        Return True
    End Function
End Class
