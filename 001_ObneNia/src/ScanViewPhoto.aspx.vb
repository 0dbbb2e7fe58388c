''' <summary>
''' Lists the image files of one service-order picture entry. Page_Load reads OrderPicID from the
''' request and selects the SvcOrderPic rows for that ID whose PicFileName ends in an image
''' extension, then binds them to DataList1. The public GetPosition turns a stored path into a
''' location under a configured base value. The page turns off m_bCheckLogin in Page_Init, before
''' Load runs.
''' </summary>
Public Class ScanViewPhoto
    Inherits WelraVio.SysPageBase

    '以下是页面设计器定义的对象;严禁直接修改代码
    Dim designerPlaceholderDeclaration As System.Object
    Dim strFolderBase As String = "" '存储配置信息的文件夹
    Public oPic As New AWSvcMain.SvcOrderPic

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是ASP.NET Web 窗体设计器所必需的
        '不要使用代码编辑器修改它
        InitializeComponent()
        '以上数据请根据实际情况填写
        m_bCheckLogin = False
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '用此代码块将页设置为回送以将其初始化

        strFolderBase = G_objService.DB_GetSystemValue(10212)
        ' CInt throws on a request value that is empty or not numeric, so a bad OrderPicID stops
        ' the page here.
        Dim iOrderPicID As Integer = CInt(G_objService.SB_MyTrim(Request("OrderPicID")))
        Dim oConnection As OleDb.OleDbConnection
        Dim sqlAdapter As OleDb.OleDbDataAdapter
        Dim sqlCommand As OleDb.OleDbCommand
        Dim dtTable As New DataTable
        ' Rows are kept only when the ID matches and the file name ends with one of the listed
        ' extensions.
        Dim strSQL As String = "Select * from SvcOrderPic" & _
        " where  OrderPicID='" & iOrderPicID & "'  and (PicFileName like '%.gif' or PicFileName like '%.bmp' or PicFileName like '%.jpeg' or PicFileName like '%.psd'or PicFileName like '%.jpg' or PicFileName like '%.png')"
        oConnection = New OleDb.OleDbConnection( _
            G_objService.Sys_ConnString(0))
        ' Errors from Open are caught and ignored here.
        Try
            oConnection.Open()
        Catch ex As Exception

        End Try
        sqlCommand = New OleDb.OleDbCommand

        ' 指定命令对象的属性
        sqlCommand.Connection = oConnection
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.CommandText = strSQL
        sqlAdapter = New OleDb.OleDbDataAdapter
        sqlAdapter.SelectCommand = sqlCommand
        Dim dataS As DataSet = New DataSet
        ' Finally disposes the connection even when Fill throws.
        Try
            sqlAdapter.Fill(dataS, "PicPath")
        Finally
            oConnection.Dispose()
        End Try
        DataList1.DataSource = dataS
        DataList1.DataBind()

    End Sub

    Public Function GetPosition(ByVal path As String) As String
        ' Backslashes become slashes before the base value is prefixed, e.g. "a\b.jpg" becomes
        ' "a/b.jpg".
        path = Replace(path, "\", "/")
        Dim strPaths As String = G_objService.DB_GetSystemValue(10209) & path
        Return strPaths
    End Function

End Class
