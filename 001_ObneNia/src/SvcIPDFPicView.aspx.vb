' Lists the attachments of one record: Page_Load reads Mainkey from the request and selects the
' CRMPic rows whose orderPicID equals it and whose PicFileName ends in one of the listed image or
' PDF extensions. The result is bound to DataList1. GetPosition turns a stored backslash path into
' a URL under a fixed upload base.
Imports System.Data 
Imports System.Data.SqlClient
Imports System

Public Class SvcIPDFPicView
    Inherits WelraVio.SysPageBase


    Public lOBLID As Integer '委托ID
    Public lHBLID As Integer '提单ID
    Public lOutID As Integer
    Public lFromType As Integer
    Public DateTypeNo As String = "0"
    Dim strMainkey As String



    Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 ASP.NET Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()

        m_bCheckLogin = False   ' Added at 2004-04-09
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '在此处放置用户代码以初始化页面
        Dim strSQL As String = ""

        strMainkey = G_objService.SB_MyTrim(Request("Mainkey"))

        ' OleDb uses positional ? placeholders, so the name given to the parameter below is
        ' ignored and only its order counts.
        strSQL = " CRMPic.orderPicID=?"

        Dim dt As New DataTable()
        Dim strSqlSpd As String = "Select * from CRMPic where  " & strSQL & "   and (PicFileName like '%.gif' or PicFileName like '%.pdf'  or PicFileName like '%.bmp' or PicFileName like '%.jpeg' or PicFileName like '%.psd'or PicFileName like '%.jpg' or PicFileName like '%.png')"
        Dim conn As New OleDb.OleDbConnection(G_objService.Sys_ConnString(0))
        Try
            ' An open failure is swallowed here; Fill opens a closed connection itself, so the
            ' error surfaces there instead.
            conn.Open()
        Catch ex As Exception

        End Try

        Dim da As OleDb.OleDbDataAdapter
        Dim cmd As OleDb.OleDbCommand

        cmd = New OleDb.OleDbCommand()
        cmd.Connection = conn
        cmd.CommandType = CommandType.Text
        cmd.CommandText = strSqlSpd
        cmd.Parameters.AddWithValue("@Mainkey", If(strMainkey, ""))
        da = New OleDb.OleDbDataAdapter()
        da.SelectCommand = cmd
        Dim ds As New DataSet()
        Try
            da.Fill(ds, "PicPath")
        Finally
            ' The connection is disposed whether or not Fill throws.
            conn.Dispose()
        End Try
        DataList1.DataSource = ds
        DataList1.DataBind()
    End Sub
    Public Function GetPosition(ByVal path As String) As String
        ' Backslashes become slashes, so "\a\b.jpg" yields the base followed by "/a/b.jpg".
        path = Replace(path, "\", "/")
        Dim strpath As String = "http://files.example:1500/UploadFiels/Client/CRM" & path
        Return strpath
    End Function
End Class
