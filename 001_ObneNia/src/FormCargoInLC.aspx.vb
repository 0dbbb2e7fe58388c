Imports CalvoBex
Imports dotnetCHARTING
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Linq
Imports System.Web
Imports System.Web.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.Serialization
Imports AWSysMonthGrp


Partial Public Class FormCargoInLC
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' SQL text that Page_Load builds up by appending to this field; it is passed to the chart
    ''' routines, and GetBloodPressureDataPre uses it to fetch the top cargo rows.
    ''' </summary>
    Public newsql As String = ""
    ''' <summary>
    ''' Filled from the Type request parameter in GetBloodPressureDataPre; the query helpers take
    ''' their own lType parameter, which hides this field.
    ''' </summary>
    Public lType As Integer        '判断右键选中菜单类型

    ''' <summary>
    ''' Taken from the Title request parameter and used as the name of the pie series.
    ''' </summary>
    Public strTitle As String = "" '里程碑变更记录

    ''' <summary>
    ''' Shared service object that supplies the OleDb connection string and writes the debug line
    ''' before the connection opens.
    ''' </summary>
    Dim oSvc As New CalvoBex.SysServer


    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' Set during Init so the flag is already in place when Load runs.
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Ranks cargo names by the number of distinct pallet detail rows that still hold pieces,
        ' and keeps only the top ten. Only items with stock left and pallet rows with pieces left
        ' are counted, and only pallets placed in a location that belongs to a warehouse are
        ' joined in. Column 3 (PalletCount) is the value each slice shows.
        newsql += "Select top 10 WMSInItem.InItemCargoName,sum(WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty) as PcsQty,"
        newsql += "sum(WMSPalletDtl.PackageQty-WMSPalletDtl.OutPkgQty) as PkgQty,count(DISTINCT WMSPalletDtl.PalletDtlID) as PalletCount "
        newsql += "from WMSInItem,WMSPalletDtl,WMSPallet,MTLocation,MTWareHouse where WMSInItem.InItemID=WMSPalletDtl.InItemID "
        newsql += "and WMSPalletDtl.PalletID=WMSPallet.PalletID and WMSPallet.PalletID=MTLocation.PalletID and MTLocation.FatherNo=MTWareHouse.WareHouseNo "
        newsql += "and (WMSInItem.InItemQty-WMSInItem.InItemOutQty)>0 and (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 "
        newsql += "group by WMSInItem.InItemCargoName order by PalletCount desc"

        ' The whole chart is set up on every request, and the data is read again each time.
        Call DrawBloodPressurePre(newsql)

    End Sub


    ''' <summary>
    ''' Sets up the pre chart control as a 600x300 PNG pie. The series built by
    ''' GetBloodPressureDataPre is attached before the default element styling is set.
    ''' </summary>
    Sub DrawBloodPressurePre(ByVal drawsql_pre As String)
        pre.ImageFormat = dotnetCHARTING.ImageFormat.Png
        pre.TempDirectory = "ChartImages"
        pre.Width = 600
        pre.Height = 300

        pre.Type = ChartType.Combo
        pre.Series.Type = SeriesType.Pie
        pre.DefaultSeries.Type = SeriesType.Pie

        pre.Series.Name = "Average"
        ' GetBloodPressureDataPre opens its own connection and returns one series that holds up to
        ' ten cargo slices plus the "other" slice.
        pre.SeriesCollection.Add(GetBloodPressureDataPre(drawsql_pre))
        pre.DefaultSeries.DefaultElement.ShowValue = True
        pre.ShadingEffect = True
        pre.Use3D = False
        pre.DefaultSeries.DefaultElement.Transparency = 20
        pre.PieLabelMode = PieLabelMode.Outside

    End Sub

    ''' <summary>
    ''' Builds the pie data in three steps: the ranked top-ten rows, then one summed row for every
    ''' cargo outside the top ten, then names and colours from SetColor by position.
    ''' </summary>
    Function GetBloodPressureDataPre(ByVal getsql_pre As String) As dotnetCHARTING.SeriesCollection

        lType = CInt(G_objService.SB_MyVal(Request("Type")))
        strTitle = G_objService.SB_MyTrim(Request("Title"))


        Dim provider As String
        ' Index 0 selects the connection string used for this OleDb connection, which both query
        ' helpers share until it is closed below.
        provider = oSvc.Sys_ConnString(0)

        oSvc.Sys_WriteDebug("DBExecSQL-Conn", "Open")
        Dim oConn As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection(provider)
        oConn.Open()

        Dim ss As dotnetCHARTING.SeriesCollection = New SeriesCollection()
        Dim s1 As dotnetCHARTING.Series = New Series()

        s1.Name = strTitle

        s1.DefaultElement.Color = System.Drawing.Color.Red


        Dim dtCargo As System.Data.DataTable = New DataTable()
        ' The trailing 0 fills the helper's lType parameter, which the helper body does not read.
        dtCargo = PrcBloodPressurePre(oConn, getsql_pre, 0)
        Dim datapoint As Integer = 10
        ' The query returns at most ten rows, so datapoint always ends up as Rows.Count - 1. With
        ' 7 rows the loop runs from 0 to 6; with no rows it becomes -1 and the loop does not run.
        If dtCargo.Rows.Count <= 10 Then
            datapoint = dtCargo.Rows.Count - 1
        End If
        Dim e As dotnetCHARTING.Element
        '图表内容
        For i As Integer = 0 To datapoint
            e = New dotnetCHARTING.Element
            ' Column index 3 is PalletCount, so each slice is sized by pallet count, not by pieces
            ' or packages.
            e.YValue = Convert.ToDouble(dtCargo.Rows(i)(3))
            ' SetColor names the slice from the i-th row of its own copy of the ranking query. The
            ' slice name and colour therefore depend only on position i.
            SetColor(e, i)
            s1.Elements.Add(e)
        Next
        '其他
        Dim other As dotnetCHARTING.Element = New dotnetCHARTING.Element()
        Dim dtOther As System.Data.DataTable = New DataTable()
        ' Gets the totals for every cargo that ranks below the top ten, using the same filters as
        ' the main query.
        dtOther = PrcOtherDataPre(oConn, getsql_pre, 0)
        ' Column index 2 is the summed PalletCount of the remaining cargoes. It is 0 when ten or
        ' fewer cargoes exist.
        other.YValue = Convert.ToDouble(dtOther.Rows(0)(2))
        ' Index 10 is reserved for the "other" slice, which gets a fixed label and colour.
        SetColor(other, 10)
        s1.Elements.Add(other)
        ss.Add(s1)

        oConn.Close()

        Return ss

    End Function


    '获取图表内容
    Public Function PrcBloodPressurePre(ByVal oConn_pre As System.Data.OleDb.OleDbConnection, ByVal addsql_pre As String, ByVal lType As Integer) As System.Data.DataTable

        ' Runs the given SQL on the open connection and returns the first result table, named
        ' PicPath.
        Dim oCmd As New System.Data.OleDb.OleDbCommand
        Dim adapter As System.Data.OleDb.OleDbDataAdapter
        Dim dsTemp As DataSet
        Dim dtTemp As New DataTable

        oCmd.Connection = oConn_pre
        oCmd.CommandType = CommandType.Text
        oCmd.CommandText = addsql_pre

        adapter = New System.Data.OleDb.OleDbDataAdapter
        adapter.SelectCommand = oCmd
        dsTemp = New DataSet
        adapter.Fill(dsTemp, "PicPath")
        dtTemp = dsTemp.Tables("PicPath")
        Return dtTemp

    End Function
    '获取其他
    Public Function PrcOtherDataPre(ByVal oConn_pre As System.Data.OleDb.OleDbConnection, ByVal addsql_pre As String, ByVal lType As Integer) As System.Data.DataTable

        ' Returns one row with three columns: the pieces, packages and pallet counts of all
        ' cargoes outside the top ten.
        Dim oCmd As New System.Data.OleDb.OleDbCommand
        Dim adapter As System.Data.OleDb.OleDbDataAdapter
        Dim dsTemp As DataSet
        Dim dtTemp As New DataTable

        oCmd.Connection = oConn_pre
        oCmd.CommandType = CommandType.Text

        Dim sql1 As String = ""
        sql1 += "Select WMSInItem.InItemCargoName,sum(WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty) as PcsQty,"
        ' The grouped totals are stored in the session temp table #temp so they can be ranked and
        ' filtered again in the same batch.
        sql1 += "sum(WMSPalletDtl.PackageQty-WMSPalletDtl.OutPkgQty) as PkgQty,count(DISTINCT WMSPalletDtl.PalletDtlID) as PalletCount into #temp "
        sql1 += "from WMSInItem,WMSPalletDtl,WMSPallet,MTLocation,MTWareHouse where WMSInItem.InItemID=WMSPalletDtl.InItemID "
        sql1 += "and WMSPalletDtl.PalletID=WMSPallet.PalletID and WMSPallet.PalletID=MTLocation.PalletID and MTLocation.FatherNo=MTWareHouse.WareHouseNo "
        sql1 += "and (WMSInItem.InItemQty-WMSInItem.InItemOutQty)>0 and (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 "
        sql1 += "group by WMSInItem.InItemCargoName  order by PalletCount desc "
        ' An aggregate without GROUP BY always yields exactly one row. The CASE turns a null sum
        ' into 0 when nothing is left after the exclusion. For example, with 14 cargoes, the four
        ' with the fewest pallets are summed.
        sql1 += "select case when sum(pcsqty) is null then 0 else sum(pcsqty) end,case when sum(pkgqty) is null then 0 else sum(pkgqty) end,"
        ' The top ten is recomputed from #temp with the same ordering by palletcount, so the
        ' excluded names match the slices drawn.
        sql1 += "case when Sum(palletcount) is null then 0 else Sum(palletcount) end from #temp where InItemCargoName not in (select top 10 InItemCargoName from #temp order by palletcount desc) "
        ' Dropping #temp at the end of the batch lets the same connection run this method again
        ' without a name clash.
        sql1 += "drop table #temp "
        oCmd.CommandText = sql1

        adapter = New System.Data.OleDb.OleDbDataAdapter
        adapter.SelectCommand = oCmd
        dsTemp = New DataSet
        adapter.Fill(dsTemp, "OtherCargo")
        dtTemp = dsTemp.Tables("OtherCargo")
        Return dtTemp

    End Function

    ''' <summary>
    ''' Gives set_element the name and colour for slice position set_int. It runs the ranking query
    ''' again through ADODB each time it is called, which is up to eleven times per page.
    ''' </summary>
    Sub SetColor(ByVal set_element As Element, ByVal set_int As Integer)
        Dim getsql As String = ""
        getsql += "Select top 10 WMSInItem.InItemCargoName,sum(WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty) as PcsQty,"
        getsql += "sum(WMSPalletDtl.PackageQty-WMSPalletDtl.OutPkgQty) as PkgQty,count(DISTINCT WMSPalletDtl.PalletDtlID) as PalletCount "
        getsql += "from WMSInItem,WMSPalletDtl,WMSPallet,MTLocation,MTWareHouse where WMSInItem.InItemID=WMSPalletDtl.InItemID "
        getsql += "and WMSPalletDtl.PalletID=WMSPallet.PalletID and WMSPallet.PalletID=MTLocation.PalletID and MTLocation.FatherNo=MTWareHouse.WareHouseNo "
        getsql += "and (WMSInItem.InItemQty-WMSInItem.InItemOutQty)>0 and (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 "
        getsql += "group by WMSInItem.InItemCargoName order by PalletCount desc"


        Dim adoRst As ADODB.Recordset
        adoRst = G_objService.DB_ExecSelectSQL(getsql, False)

        Dim s0 As String = ""
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String = ""
        Dim s4 As String = ""
        Dim s5 As String = ""
        Dim s6 As String = ""
        Dim s7 As String = ""
        Dim s8 As String = ""
        Dim s9 As String = ""

        ' Starts at -1 so the first row read becomes index 0. Any row past index 9 leaves s0 to s9
        ' unchanged.
        Dim i As Integer = -1
        Do While Not adoRst.EOF
            i = i + 1
            If i = 0 Then
                s0 = G_objService.SB_MyTrim(adoRst.Fields("InItemCargoName").Value)
            ElseIf i = 1 Then
                s1 = G_objService.SB_MyTrim(adoRst.Fields("InItemCargoName").Value)
            ElseIf i = 2 Then
                s2 = G_objService.SB_MyTrim(adoRst.Fields("InItemCargoName").Value)
            ElseIf i = 3 Then
                s3 = G_objService.SB_MyTrim(adoRst.Fields("InItemCargoName").Value)
            ElseIf i = 4 Then
                s4 = G_objService.SB_MyTrim(adoRst.Fields("InItemCargoName").Value)
            ElseIf i = 5 Then
                s5 = G_objService.SB_MyTrim(adoRst.Fields("InItemCargoName").Value)
            ElseIf i = 6 Then
                s6 = G_objService.SB_MyTrim(adoRst.Fields("InItemCargoName").Value)
            ElseIf i = 7 Then
                s7 = G_objService.SB_MyTrim(adoRst.Fields("InItemCargoName").Value)
            ElseIf i = 8 Then
                s8 = G_objService.SB_MyTrim(adoRst.Fields("InItemCargoName").Value)
            ElseIf i = 9 Then
                s9 = G_objService.SB_MyTrim(adoRst.Fields("InItemCargoName").Value)
            End If

            adoRst.MoveNext()
        Loop
        adoRst.Close()

        ' Positions with no matching row keep an empty name. This only matters if set_int goes
        ' past the number of ranked rows.
        Select Case set_int
            Case 0
                set_element.Name = s0
                set_element.Color = System.Drawing.Color.FromArgb(0, 255, 0)
            Case 1
                set_element.Name = s1
                set_element.Color = System.Drawing.Color.FromArgb(254, 46, 100)
            Case 2
                set_element.Name = s2
                set_element.Color = System.Drawing.Color.FromArgb(255, 255, 0)
            Case 3
                set_element.Name = s3
                set_element.Color = System.Drawing.Color.FromArgb(132, 132, 132)
            Case 4
                set_element.Name = s4
                set_element.Color = System.Drawing.Color.FromArgb(255, 120, 0)
            Case 5
                set_element.Name = s5
                set_element.Color = System.Drawing.Color.FromArgb(255, 120, 120)
            Case 6
                set_element.Name = s6
                set_element.Color = System.Drawing.Color.FromArgb(255, 210, 210)
            Case 7
                set_element.Name = s7
                set_element.Color = System.Drawing.Color.FromArgb(255, 220, 30)
            Case 8
                set_element.Name = s8
                set_element.Color = System.Drawing.Color.FromArgb(255, 30, 30)
            Case 9
                set_element.Name = s9
                set_element.Color = System.Drawing.Color.FromArgb(255, 120, 60)
            ' Case 10 does not use the recordset, so the "other" slice is named even when no cargo
            ' rows exist.
            Case 10
                set_element.Name = "其他"
                set_element.Color = System.Drawing.Color.FromArgb(55, 10, 230)
        End Select

    End Sub
End Class
