' Renders a pie chart of the customers holding the most pallets in one warehouse. Page_Load builds
' a top-10 ranking query and hands it to DrawBloodPressurePre, which configures the chart control
' pre and adds the series built by GetBloodPressureDataPre. That function opens one OleDb
' connection and closes it in Finally. It adds one slice per ranked customer from
' PrcBloodPressurePre and then one slice for all remaining customers from PrcOtherDataPre.
' SetColor names and colours each slice by its position, running the same ranking again through
' G_objService, so names line up with values only because both queries sort by PalletCount
' descending.
Imports System
Imports System.IO
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex.BaseConst
Imports CalvoBex.BaseFunc
Imports CalvoBex
Imports System.Data.OleDb
Imports dotnetCHARTING
Imports System.Drawing.Color
Imports ADODB
Public Class FormCusInLC
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Supplies the connection string and the debug writer used in GetBloodPressureDataPre.
    ''' </summary>
    Dim oSvc As SysServer = New SysServer
    ''' <summary>
    ''' Starts empty for each page instance and is built up by concatenation in Page_Load before
    ''' being passed on.
    ''' </summary>
    Public newsql As String = ""
    ''' <summary>
    ''' Set from the request's Type value inside GetBloodPressureDataPre.
    ''' </summary>
    Public lType As Integer
    ''' <summary>
    ''' Read from the request's Title value and used as the series name.
    ''' </summary>
    Public strTitle As String = ""
#Region "Web 窗体设计器生成的代码"

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        ' Cleared in Init, so the flag is already false by the time Load runs.
        MyBase.m_bCheckLogin = False
    End Sub
#End Region


    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ''输出到seCharts控件中
        newsql = newsql & "Select top 10 MTObject.ObjectNameC,sum(WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty) as PcsQty,"
        newsql = newsql & "sum(WMSPalletDtl.PackageQty-WMSPalletDtl.OutPkgQty) as PkgQty,count(DISTINCT WMSPallet.PalletID) as PalletCount "
        newsql = newsql & "from MTObject,WMSInMain,WMSInItem,WMSPalletDtl,WMSPallet,MTLocation,MTWareHouse where WMSInMain.InCustomerNo=MTObject.ObjectNo "
        newsql = newsql & "and WMSInMain.InMainID=WMSInItem.InMainID And WMSInItem.InItemID=WMSPalletDtl.InItemID "
        newsql = newsql & "and WMSPalletDtl.PalletID=WMSPallet.PalletID and WMSPallet.PalletID=MTLocation.PalletID and MTLocation.FatherNo=MTWareHouse.WareHouseNo "
        newsql = newsql & "and (WMSInItem.InItemQty-WMSInItem.InItemOutQty)>0 and (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 "
        ' The warehouse number comes from parameter 110 of LG_GetParaStr, and PrcOtherDataPre and
        ' SetColor apply the same filter.
        newsql = newsql & "and (WMSInMain.InMainQty-WMSInMain.InMainOutQty)>0 and MTLocation.WareHouseNo='" & G_objService.LG_GetParaStr(110) & "'"
        ' The descending order puts the customer with the most pallets at row 0, which SetColor
        ' maps to its first name and colour.
        newsql = newsql & "group by MTObject.ObjectNameC order by PalletCount desc"
        ''*****************************************************************************
        DrawBloodPressurePre(newsql)
        '*****************************************************************************

    End Sub

    '**************************************************************************************
    Sub DrawBloodPressurePre(ByVal drawsql_pre As String)
        'Set the properties of the chart control
        pre.ImageFormat = ImageFormat.Png

        'Optional: Set the temp directory 
        pre.TempDirectory = "ChartImages"

        'Set the width of the chart
        pre.Width = Unit.Pixel(600)
        ' The pie is drawn at 600 by 300 pixels.
        pre.Height = Unit.Pixel(300)

        pre.Type = ChartType.Pies
        pre.Series.Type = SeriesType.Pies

        pre.DefaultSeries.Type = SeriesType.Pie
        pre.Series.Name = "Average"

        ' The series collection is built, including every database read, before the display
        ' defaults below are set.
        pre.SeriesCollection.Add(GetBloodPressureDataPre(drawsql_pre))

        'Set the Default development values
        pre.DefaultSeries.DefaultElement.ShowValue = True
        pre.ShadingEffect = True
        pre.Use3D = False
        ' Makes each slice partly see-through.
        pre.DefaultSeries.DefaultElement.Transparency = 20
        ' Places labels outside the pie so that small slices stay readable.
        pre.PieLabelMode = PieLabelMode.Outside

    End Sub
    ''' <summary>
    ''' Returns a collection with one series holding up to ten ranked slices plus one remaining
    ''' slice at the end.
    ''' </summary>
    Function GetBloodPressureDataPre(ByVal getsql_pre As String) As SeriesCollection
        Dim row As Integer = 0
        Dim k As Integer
        Dim oElement As Element
        Dim oElement_Other As Element

        Dim scMain As New SeriesCollection
        Dim sBloodPessurePre As New Series()

        ' Converts the Type value through SB_MyVal and then CInt.
        lType = CInt(G_objService.SB_MyVal(Request("Type")))
        strTitle = G_objService.SB_MyTrim(Request("Title"))


        'Getdata
        Dim oConnString As String = oSvc.Sys_ConnString(0)           'Web类型
        ''写入调试信息
        oSvc.Sys_WriteDebug("DBExecSQL-Conn", oConnString)


        Dim oConn As OleDbConnection
        oConn = New OleDbConnection(oConnString)
        ' The connection is opened before Try, so the Finally below closes it both on return and
        ' on an exception from any query.
        oConn.Open()
        Try

        sBloodPessurePre.Name = strTitle
        ' Red is only the series default, because SetColor gives every element its own colour.
        sBloodPessurePre.DefaultElement.Color = Color.Red
        Dim dtBloodPre As New DataTable

        dtBloodPre = PrcBloodPressurePre(oConn, getsql_pre, 0)
        ' k is the last row index. With 10 rows it stays 9, with 4 rows it becomes 3, and with no
        ' rows it is -1, so the loop is skipped and only the remaining slice is drawn.
        k = 9
        If Not (dtBloodPre.Rows.Count > 10) Then
            k = dtBloodPre.Rows.Count - 1
        End If
        For row = 0 To k
            oElement = New Element()
            ' Column 3 is PalletCount, so each slice's size is the customer's distinct pallet
            ' count.
            oElement.YValue = Convert.ToDouble(dtBloodPre.Rows(row).Item(3))
            ' The row index picks the name and colour for that rank.
            SetColor(oElement, row)
            sBloodPessurePre.Elements.Add(oElement)
        Next

        oElement_Other = New Element()
        Dim dtBloodPre_Other As New DataTable
        ' Runs the full ranking again to total everything outside the top ten.
        dtBloodPre_Other = PrcOtherDataPre(oConn, getsql_pre, 0)
        ' Column 2 of this result is the summed pallet count. Row 0 always exists because the
        ' aggregate has no group by.
        oElement_Other.YValue = Convert.ToDouble(dtBloodPre_Other.Rows(0).Item(2))
        ''设置颜色
        SetColor(oElement_Other, 10)

        ' The remaining slice is always added last, even when its value is 0.
        sBloodPessurePre.Elements.Add(oElement_Other)
        scMain.Add(sBloodPessurePre)
        'Return the populated collection back to the pie chart
        Return scMain
        Finally
            oConn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Fills a DataTable named PicPath from the given SQL on the caller's already open connection.
    ''' Because the connection was open, Fill leaves it open for the next query.
    ''' </summary>
    Function PrcBloodPressurePre(ByVal oConn_pre As OleDbConnection, ByVal addsql_pre As String, ByVal lType As Integer) As DataTable
        Dim dtFact As New DataTable
        Dim oCmd_pre As OleDbCommand = New OleDbCommand
        oCmd_pre.Connection = oConn_pre
        oCmd_pre.CommandType = CommandType.Text
        oCmd_pre.CommandText = addsql_pre
        Dim oSQLDa_pre As New OleDbDataAdapter
        oSQLDa_pre.SelectCommand = oCmd_pre

        'Fill the dataset.
        Dim oDs_pre As New DataSet

        oSQLDa_pre.Fill(oDs_pre, "PicPath")

        dtFact = oDs_pre.Tables("PicPath")
        Return dtFact

    End Function

    ''' <summary>
    ''' Sends one batch to the server. It stores the full, unlimited ranking in #temp, sums the
    ''' three quantities for every customer not among the top ten by pallet count, and drops #temp.
    ''' </summary>
    Function PrcOtherDataPre(ByVal oConn_pre As OleDbConnection, ByVal addsql_pre As String, ByVal lType As Integer) As DataTable
        Dim dtFact As New DataTable
        Dim oCmd_pre As OleDbCommand = New OleDbCommand
        oCmd_pre.Connection = oConn_pre
        oCmd_pre.CommandType = CommandType.Text
        Dim strSQL As String = ""
        strSQL += "Select MTObject.ObjectNameC,sum(WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty) as PcsQty,"
        ' Unlike the top-10 query, this one keeps every customer, so the exclusion below has the
        ' whole set to subtract from.
        strSQL += "sum(WMSPalletDtl.PackageQty-WMSPalletDtl.OutPkgQty) as PkgQty,count(DISTINCT WMSPallet.PalletID) as PalletCount  into #temp "
        strSQL += "from MTObject,WMSInMain,WMSInItem,WMSPalletDtl,WMSPallet,MTLocation,MTWareHouse where WMSInMain.InCustomerNo=MTObject.ObjectNo "
        strSQL += "and WMSInMain.InMainID=WMSInItem.InMainID And WMSInItem.InItemID=WMSPalletDtl.InItemID "
        strSQL += "and WMSPalletDtl.PalletID=WMSPallet.PalletID and WMSPallet.PalletID=MTLocation.PalletID and MTLocation.FatherNo=MTWareHouse.WareHouseNo "
        strSQL += "and (WMSInItem.InItemQty-WMSInItem.InItemOutQty)>0 and (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 "
        strSQL += "and (WMSInMain.InMainQty-WMSInMain.InMainOutQty)>0 and MTLocation.WareHouseNo='" & G_objService.LG_GetParaStr(110) & "' "
        strSQL += "group by MTObject.ObjectNameC order by PalletCount desc "

        ' When there are ten or fewer customers, the filtered sums are NULL. The CASE turns them
        ' into 0, so the remaining slice reads 0 rather than failing the conversion. With 12
        ' customers, it sums the pallet counts of ranks 11 and 12.
        strSQL += "select case when sum(pcsqty) is null then 0 else sum(pcsqty) end,case when sum(pkgqty) is null then 0 else sum(pkgqty) end,"
        strSQL += "case when Sum(palletcount) is null then 0 else Sum(palletcount) end from #temp where ObjectNameC not in (select top 10 ObjectNameC from #temp order by palletcount desc) "
        ' Dropping #temp at the end of the batch frees the session temp table before the
        ' connection is closed.
        strSQL += "drop table #temp "

        oCmd_pre.CommandText = strSQL
        Dim oSQLDa_pre As New OleDbDataAdapter
        oSQLDa_pre.SelectCommand = oCmd_pre

        'Fill the dataset.
        Dim oDs_pre As New DataSet

        ' Only the final select returns rows, so OtherCus gets a single row of three unnamed
        ' numeric columns.
        oSQLDa_pre.Fill(oDs_pre, "OtherCus")

        dtFact = oDs_pre.Tables("OtherCus")
        Return dtFact

    End Function
    ''' <summary>
    ''' Names and colours an element by index. Every call reruns the ranking query through
    ''' G_objService.DB_ExecSelectSQL as an ADODB Recordset, so one chart runs it eleven times.
    ''' </summary>
    Public Sub SetColor(ByVal set_element As Element, ByVal set_int As Integer)
        Dim strSQL As String = ""
        strSQL += "Select top 10 MTObject.ObjectNameC,sum(WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty) as PcsQty,"
        strSQL += "sum(WMSPalletDtl.PackageQty-WMSPalletDtl.OutPkgQty) as PkgQty,count(DISTINCT WMSPallet.PalletID) as PalletCount "
        strSQL += "from MTObject,WMSInMain,WMSInItem,WMSPalletDtl,WMSPallet,MTLocation,MTWareHouse where WMSInMain.InCustomerNo=MTObject.ObjectNo "
        strSQL += "and WMSInMain.InMainID=WMSInItem.InMainID And WMSInItem.InItemID=WMSPalletDtl.InItemID "
        strSQL += "and WMSPalletDtl.PalletID=WMSPallet.PalletID and WMSPallet.PalletID=MTLocation.PalletID and MTLocation.FatherNo=MTWareHouse.WareHouseNo "
        strSQL += "and (WMSInItem.InItemQty-WMSInItem.InItemOutQty)>0 and (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 "
        strSQL += "and (WMSInMain.InMainQty-WMSInMain.InMainOutQty)>0 and MTLocation.WareHouseNo='" & G_objService.LG_GetParaStr(110) & "'"
        strSQL += "group by MTObject.ObjectNameC order by PalletCount desc"
        Dim Dt_pre As Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        Dim Cus0 As String = "", Cus1 As String = "", Cus2 As String = ""
        Dim Cus3 As String = "", Cus4 As String = "", Cus5 As String = ""
        Dim Cus6 As String = "", Cus7 As String = "", Cus8 As String = ""
        Dim Cus9 As String = ""
        ' Starts at -1 so that the first increment maps the first record to Cus0.
        Dim i As Integer = -1
        Do While Not Dt_pre.EOF
            i = i + 1
            If (i = 0) Then
                Cus0 = G_objService.SB_MyTrim(Dt_pre.Fields("ObjectNameC").Value)
            ElseIf (i = 1) Then
                Cus1 = G_objService.SB_MyTrim(Dt_pre.Fields("ObjectNameC").Value)
            ElseIf (i = 2) Then
                Cus2 = G_objService.SB_MyTrim(Dt_pre.Fields("ObjectNameC").Value)
            ElseIf (i = 3) Then
                Cus3 = G_objService.SB_MyTrim(Dt_pre.Fields("ObjectNameC").Value)
            ElseIf (i = 4) Then
                Cus4 = G_objService.SB_MyTrim(Dt_pre.Fields("ObjectNameC").Value)
            ElseIf (i = 5) Then
                Cus5 = G_objService.SB_MyTrim(Dt_pre.Fields("ObjectNameC").Value)
            ElseIf (i = 6) Then
                Cus6 = G_objService.SB_MyTrim(Dt_pre.Fields("ObjectNameC").Value)
            ElseIf (i = 7) Then
                Cus7 = G_objService.SB_MyTrim(Dt_pre.Fields("ObjectNameC").Value)
            ElseIf (i = 8) Then
                Cus8 = G_objService.SB_MyTrim(Dt_pre.Fields("ObjectNameC").Value)
            ElseIf (i = 9) Then
                Cus9 = G_objService.SB_MyTrim(Dt_pre.Fields("ObjectNameC").Value)
            End If
            Dt_pre.MoveNext()
        Loop
        ' With fewer than ten ranked rows, the unfilled names stay empty. An index outside 0 to 10
        ' leaves the element untouched.
        Select Case set_int
            Case 0
                set_element.Name = Cus0
                set_element.Color = System.Drawing.Color.FromArgb(0, 255, 0)
            Case 1
                set_element.Name = Cus1
                set_element.Color = System.Drawing.Color.FromArgb(254, 46, 100)
            Case 2
                set_element.Name = Cus2
                set_element.Color = System.Drawing.Color.FromArgb(255, 255, 0)
            Case 3
                set_element.Name = Cus3
                set_element.Color = System.Drawing.Color.FromArgb(132, 132, 132)
            Case 4
                set_element.Name = Cus4
                set_element.Color = System.Drawing.Color.FromArgb(255, 120, 0)
            Case 5
                set_element.Name = Cus5
                set_element.Color = System.Drawing.Color.FromArgb(255, 120, 120)
            Case 6
                set_element.Name = Cus6
                set_element.Color = System.Drawing.Color.FromArgb(255, 210, 210)
            Case 7
                set_element.Name = Cus7
                set_element.Color = System.Drawing.Color.FromArgb(255, 220, 30)
            Case 8
                set_element.Name = Cus8
                set_element.Color = System.Drawing.Color.FromArgb(255, 30, 30)
            Case 9
                set_element.Name = Cus9
                set_element.Color = System.Drawing.Color.FromArgb(255, 120, 60)
            Case 10
                ' Index 10 gets a fixed label instead of a customer name, matching the slice added
                ' from PrcOtherDataPre.
                set_element.Name = "其他"
                set_element.Color = System.Drawing.Color.FromArgb(55, 10, 230)
        End Select
    End Sub
End Class
