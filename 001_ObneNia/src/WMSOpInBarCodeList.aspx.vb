' Lists the barcode detail rows of one inbound item in grdMessage, adding each row's pallet
' location number and location name. Init turns the login check on. The item comes from the
' InItemID request value; each load queries once through OleDb and binds the result.
Imports System.Data.OleDb
Public Class WMSOpInBarCodeList
    Inherits WelraVio.SysPageBase
    Public lInItemID As Integer

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 ASP.NET Web 窗体设计器所必需的。
        '不要使用代码编辑器修改它。
        InitializeComponent()
        m_bCheckLogin = True
    End Sub

#End Region

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        lInItemID = CInt(G_objService.SB_MyVal(Request("InItemID")))
        Dim sTable As String = ""
        ' The *= is an old-style left outer join, so a pallet with no matching location still
        ' appears with an empty name. The integer is quoted, so InItemID 57 gives InItemID='57'.
        sTable = "Select WMSInItemDtl.*,WMSLNO.LOCATIONNAMEC as LoCationNameC ,WMSPallet.LocationNo from WMSInItemDtl,WMSPallet,MTLOCATION AS WMSLNO where WMSInItemDtl.PalletID=WMSPallet.PalletID and WMSPALLET.LOCATIONNO *= WMSLNO.LOCATIONNO and WMSInItemDtl.InItemID='" & lInItemID & "' "
        Dim dtBarCode As DataTable = New DataTable()

        Dim connection As OleDbConnection = New OleDbConnection(G_objService.Sys_ConnString(0))

        ' An error from Open is discarded; Fill reopens a closed connection, so any real failure
        ' surfaces there.
        Try
            connection.Open()
        Catch ex As Exception

        End Try
        Try
        Dim sqlComm As OleDbCommand = New OleDbCommand
        sqlComm.Connection = connection
        sqlComm.CommandType = CommandType.Text
        sqlComm.CommandText = sTable
        Dim da As OleDbDataAdapter = New OleDbDataAdapter
        da.SelectCommand = sqlComm
        Dim ds As DataSet = New DataSet
        da.Fill(ds, "PicPath")
        grdMessage.DataSource = ds
        grdMessage.DataBind()
        Finally
            ' Runs even if Fill or DataBind throws, so the connection is always closed.
            connection.Close()
        End Try
    End Sub

End Class
