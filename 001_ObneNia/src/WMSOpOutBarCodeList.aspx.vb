''' <summary>
''' Shows, in the grid grdMessage, every detail record tied to the outbound pre-item whose ID
''' arrives as the OutPreItemID request value. Page_Init turns on the login check. Page_Load builds
''' one select over WMSInItemDtl, WMSPallet and MTLOCATION, fills a DataSet through OleDb and binds
''' it to the grid.
''' </summary>
Public Class WMSOpOutBarCodeList
    Inherits WelraVio.SysPageBase
    '出货预计单项目ID
    Public lOutPreItemID As Integer 'As Long

    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 ASP.NET Web 窗体设计器所必需的
        'Web 窗体设计器修改它。
        '不要使用代码编辑器修改它。
        InitializeComponent()

        m_bCheckLogin = True
    End Sub


    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lOutPreItemID = G_objService.SB_MyVal(Request("OutPreItemID"))

        Dim strSQL As String = ""
        ' The *= operator is an outer join on the location number, so a pallet whose location has
        ' no MTLOCATION row still appears, with a null LoCationNameC.
        strSQL = "Select WMSInItemDtl.*,WMSLNO.LOCATIONNAMEC as LoCationNameC ,WMSPallet.LocationNo " & _
               "from WMSInItemDtl,WMSPallet,MTLOCATION AS WMSLNO " & _
               "where WMSInItemDtl.PalletID=WMSPallet.PalletID and WMSPALLET.LOCATIONNO *= WMSLNO.LOCATIONNO and WMSInItemDtl.OutPreItemID='" & lOutPreItemID & "' "


        Dim MyTable As New DataTable
        Dim MyConnection As New OleDb.OleDbConnection( _
             G_objService.Sys_ConnString(0))
        Try
            MyConnection.Open()
        Catch ex As Exception

        End Try
        Dim mycmd As New OleDb.OleDbCommand
        mycmd.Connection = MyConnection
        mycmd.CommandType = CommandType.Text
        mycmd.CommandText = strSQL
        Dim da = New OleDb.OleDbDataAdapter
        da.SelectCommand = mycmd
        Dim xDataSet = New DataSet
        Try
            ' The connection is closed whether or not Fill throws.
            da.Fill(xDataSet, "PicPath")
        Finally
            MyConnection.Close()
        End Try

        grdMessage.DataSource = xDataSet
        grdMessage.DataBind()
    End Sub

End Class
