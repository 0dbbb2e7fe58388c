' Lists the MTObject rows of one city in DataList1 and builds each item's onward link. Page_Load
' stores the City query value in strCityNo before binding, and GetPosition reads that field during
' binding, so it relies on Page_Load having run first.
Imports System.Drawing.Color
Imports CalvoBex.AWFun
Imports CalvoBex.MTTable
Imports dotnetCHARTING
Imports System.Data.OleDb
Imports AWSysWeb.ClientScript
Imports System.IO

Public Class VisualCityWareHouse
    Inherits WelraVio.SysPageBase
    Protected WithEvents DataList1 As System.Web.UI.WebControls.DataList
    Public strCityNo As String

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN:  Web 窗体设计器所必需的方法调用
        '不要使用代码编辑器修改它。
        InitializeComponent()
        m_bCheckLogin = False
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '根据城市编号获取下面的分仓
        Dim strSQL As String
        strCityNo = G_objService.SB_MyTrim(Me.Request("City"))
        ' POWER(2,5) is 32, so only rows whose OBJTYPEIDX has the 32 bit set are kept.
        strSQL = "Select * from MTObject where  (MTOBJECT.OBJTYPEIDX & POWER(2,5))!=0 and City=?"
        Dim dt As New DataTable
        Dim conn As New OleDbConnection(G_objService.Sys_ConnString(0))
        Try
            conn.Open()
        Catch ex As Exception

        End Try
        Dim com As New OleDbCommand()
        com.Connection = conn
        com.CommandType = CommandType.Text
        com.CommandText = strSQL
        ' OleDb binds ? placeholders by position, so the parameter name does not matter; a missing
        ' City becomes an empty string.
        com.Parameters.AddWithValue("@City", If(strCityNo, ""))
        Dim da As New OleDbDataAdapter()
        da.SelectCommand = com
        Dim ds As New DataSet
        Try
            da.Fill(ds, "PicPath")
        Finally
            ' The Finally block releases the connection even if Fill throws.
            conn.Dispose()
        End Try
        DataList1.DataSource = ds
        DataList1.DataBind()
    End Sub

    Function GetPosition(ByVal path As String) As String
        Return "CurrWareHouseAll.aspx" & "?City=" & Uri.EscapeDataString(If(strCityNo, "")) & "&FatherNo=" & path
    End Function

End Class
