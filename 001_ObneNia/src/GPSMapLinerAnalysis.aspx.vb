' Builds Baidu Maps (BMap) JavaScript that draws one trunk line between two fixed city codes,
' labelled with vehicle counts and freight volume and weight totals. Page_Load turns two optional
' date pickers into SQL filter fragments. GetCarLocation appends those fragments to its aggregate
' queries, loads the results into oData, fills in city names and coordinates through CvtCityData,
' and builds the script text in strAllCarLoc. The order matters: the filters must exist before the
' queries run, and the coordinates must be filled in before the script loop reads them.
Imports CalvoBex.G_objService
Imports ADODB

Public Class GPSMapLinerAnalysis
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' GetCarLocation adds this table's columns each time it runs, so a second call on the same
    ''' page instance would fail, because Columns.Add rejects duplicate column names.
    ''' </summary>
    Public oData As New DataTable
    ''' <summary>
    ''' Collects the generated script. Each row of oData adds its own block, and the string starts
    ''' empty on every request.
    ''' </summary>
    Public strAllCarLoc As String = ""
    Public lFromType As Integer = 0
    ''' <summary>
    ''' Parsed start and end of the date range. The value 1900/01/01 marks a picker that was left
    ''' empty.
    ''' </summary>
    Public dtDate As Date
    Public dtDate1 As Date
    Public OrderAttSQL As String = "" '订单筛选条件
    ''' <summary>
    ''' Appended as is to the end of all three queries in GetCarLocation, so it must be empty or
    ''' begin with " and".
    ''' </summary>
    Public CarAttSQL As String = ""  '车辆监控筛选条件
    Public BeginDate As String = ""   '起始日期
    Public BeginDate1 As String = ""   '终止日期

    Private Sub SysGPSCarLoc_Init(sender As Object, e As EventArgs) Handles Me.Init
        m_bCheckLogin = False '不检查是否登录
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lFromType = CInt(G_objService.SB_MyVal(Request("FromType")))

        '获取时间设置
        BeginDate = dtTrkBeginDate.Value
        BeginDate1 = dtTrkBeginDate1.Value

        ' An empty picker value becomes the 1900/01/01 marker, because CDate would throw on an
        ' empty string.
        If BeginDate.Length = 0 Then
            BeginDate = "1900/01/01"
        Else
        End If

        If BeginDate1.Length = 0 Then
            BeginDate1 = "1900/01/01"
        Else
        End If
        ' CDate parses with the current culture. Non-empty text it cannot read throws here, before
        ' any query runs.
        dtDate = CDate(BeginDate)
        dtDate1 = CDate(BeginDate1)
        ' Invariant culture keeps the SQL literal in yyyy-MM-dd HH:mm:ss form whatever the server
        ' culture is. A date-only picker value gets 00:00:00 as its time.
        Dim strBeginSQL As String = dtDate.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
        Dim strBeginSQL1 As String = dtDate1.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
        ' There are three cases: only an end date, both dates, or only a start date. If both
        ' pickers are empty, no branch matches and the filters stay empty, so every record is
        ' counted. A date-only end value becomes midnight at the start of that day, so later times
        ' on that day fall outside the <= bound.
        If dtDate = CDate("1900/01/01") And dtDate1 <> CDate("1900/01/01") Then
            OrderAttSQL = " and  SvcOrderBill.MakingDate <='" & strBeginSQL1 & "' "
            CarAttSQL = "  and  TrkCarBill.PreOutStockDate <='" & strBeginSQL1 & "' "
        ElseIf dtDate <> CDate("1900/01/01") And dtDate1 <> CDate("1900/01/01") Then
            OrderAttSQL = "  and  SvcOrderBill.MakingDate >='" & strBeginSQL & "'   and  SvcOrderBill.MakingDate <='" & strBeginSQL1 & "' "
            CarAttSQL = "  and   TrkCarBill.PreOutStockDate   >='" & strBeginSQL & "'   and  TrkCarBill.PreOutStockDate <='" & strBeginSQL1 & "' "
        ElseIf dtDate <> CDate("1900/01/01") And dtDate1 = CDate("1900/01/01") Then
            OrderAttSQL = "  and  SvcOrderBill.MakingDate >='" & strBeginSQL & "' "
            CarAttSQL = "  and   TrkCarBill.PreOutStockDate   >='" & strBeginSQL & "' "
        End If

        ' Must run after the filters above are built, because its queries read CarAttSQL.
        GetCarLocation()

        ' These keys are set to empty strings rather than removed, so later reads return "" and
        ' not Nothing.
        Session("Date") = "" '清空SESSION
        Session("Date1") = "" '清空SESSION
    End Sub
    '获取干线车辆分布
    Private Sub GetCarLocation()
        ' Three single-row results: freight totals for TransferResult 1, freight totals for
        ' TransferResult 2, and a count of vehicle bills on the line.
        Dim rsTruckBill1, rsTruckBill2, rsCar1 As Recordset
        Dim strSQL1 As String = ""
        Dim strSQL2 As String = ""
        Dim strSQL3 As String = ""
        ' Sums across the SvcTruckBill, TrkCarDetail and TrkCarBill join. SUM still returns one
        ' row when nothing matches, but its values are NULL, which lands in the row below as
        ' DBNull.
        strSQL1 = "          select sum(CarQtyCount)  as 'FromQtyCount' ,sum(TrkVolumnCount)   as 'FromVolCount' ,sum(FeeWeightCount)   as 'FromWTCount'  from SvcTruckBill,TrkCarDetail,TrkCarBill "
        strSQL1 = strSQL1 & "   where  SvcTruckBill.TruckBillID=TrkCarDetail.TruckBillID  "
        ' TransferResult=1 feeds the From* columns of the row.
        strSQL1 = strSQL1 & "    and  TrkCarDetail.TrkCarBillID=TrkCarBill.TrkCarBillID   and  TrkCarFromCity='0201'  and  TrkCarToCity='1202'  and SvcTruckBill.TransferResult=1  " & CarAttSQL
        strSQL2 = "            select sum(CarQtyCount)  as 'FromQtyCount' ,sum(TrkVolumnCount)   as 'FromVolCount' ,sum(FeeWeightCount)   as 'FromWTCount'  from SvcTruckBill,TrkCarDetail,TrkCarBill "
        strSQL2 = strSQL2 & "   where  SvcTruckBill.TruckBillID=TrkCarDetail.TruckBillID  "
        ' TransferResult=2 feeds the To* columns. The aliases are still named From*, which is why
        ' the To* assignments read FromQtyCount and similar fields.
        strSQL2 = strSQL2 & "    and  TrkCarDetail.TrkCarBillID=TrkCarBill.TrkCarBillID   and  TrkCarFromCity='0201'  and  TrkCarToCity='1202'  and SvcTruckBill.TransferResult=2  " & CarAttSQL
        rsTruckBill1 = G_objService.DB_ExecSelectSQL(strSQL1, False)
        rsTruckBill2 = G_objService.DB_ExecSelectSQL(strSQL2, False)
        ' count(*) always returns one row, with 0 when no bill matches the line and date filter.
        strSQL3 = " select count( * ) as  'FromCarCount'  from TrkCarBill where TrkCarFromCity='0201'  and  TrkCarToCity='1202' " & CarAttSQL
        rsCar1 = G_objService.DB_ExecSelectSQL(strSQL3, False)

        ' The coordinate columns are Double so CvtCityData can store numbers in them. The count
        ' columns are strings that are only concatenated into the HTML.
        With oData
            .Columns.Add("LineName", Type.GetType("System.String"))
            .Columns.Add("CityFromNo", Type.GetType("System.String"))
            .Columns.Add("CityNameFrom", Type.GetType("System.String"))
            .Columns.Add("LongitudeFrom", Type.GetType("System.Double"))
            .Columns.Add("LatitudeFrom", Type.GetType("System.Double"))
            .Columns.Add("CityToNo", Type.GetType("System.String"))
            .Columns.Add("CityNameTo", Type.GetType("System.String"))
            .Columns.Add("LongitudeTo", Type.GetType("System.Double"))
            .Columns.Add("LatitudeTo", Type.GetType("System.Double"))
            .Columns.Add("FromCarCount", Type.GetType("System.String"))
            .Columns.Add("FromBillCount", Type.GetType("System.String"))
            .Columns.Add("FromQtyCount", Type.GetType("System.String"))
            .Columns.Add("FromWTCount", Type.GetType("System.String"))
            .Columns.Add("FromVolCount", Type.GetType("System.String"))
            .Columns.Add("ToCarCount", Type.GetType("System.String"))
            .Columns.Add("ToBillCount", Type.GetType("System.String"))
            .Columns.Add("ToQtyCount", Type.GetType("System.String"))
            .Columns.Add("ToWTCount", Type.GetType("System.String"))
            .Columns.Add("ToVolCount", Type.GetType("System.String"))
            .Columns.Add("CityName", Type.GetType("System.String"))
        End With
        Dim drNewRow As DataRow
        drNewRow = oData.NewRow()
        drNewRow("LineName") = "上海--大连"
        drNewRow("CityFromNo") = "0201"
        drNewRow("CityToNo") = "1202"
        drNewRow("FromCarCount") = rsCar1.Fields("FromCarCount").Value
        ' No query supplies bill counts, so these are fixed at 0.
        drNewRow("FromBillCount") = 0
        drNewRow("FromQtyCount") = rsTruckBill1.Fields("FromQtyCount").Value
        drNewRow("FromWTCount") = rsTruckBill1.Fields("FromWTCount").Value
        drNewRow("FromVolCount") = rsTruckBill1.Fields("FromVolCount").Value
        drNewRow("ToCarCount") = rsCar1.Fields("FromCarCount").Value
        drNewRow("ToBillCount") = 0
        drNewRow("ToQtyCount") = rsTruckBill2.Fields("FromQtyCount").Value
        drNewRow("ToWTCount") = rsTruckBill2.Fields("FromWTCount").Value
        drNewRow("ToVolCount") = rsTruckBill2.Fields("FromVolCount").Value
        oData.Rows.Add(drNewRow)

        drNewRow = oData.NewRow()
        drNewRow("LineName") = "上海--大连"
        drNewRow("CityFromNo") = "0201"
        drNewRow("CityToNo") = "1202"
        drNewRow("FromCarCount") = rsCar1.Fields("FromCarCount").Value
        drNewRow("FromBillCount") = 0
        drNewRow("FromQtyCount") = rsTruckBill1.Fields("FromQtyCount").Value
        drNewRow("FromWTCount") = rsTruckBill1.Fields("FromWTCount").Value
        drNewRow("FromVolCount") = rsTruckBill1.Fields("FromVolCount").Value
        drNewRow("ToCarCount") = rsCar1.Fields("FromCarCount").Value
        drNewRow("ToBillCount") = 0
        drNewRow("ToQtyCount") = rsTruckBill2.Fields("FromQtyCount").Value
        drNewRow("ToWTCount") = rsTruckBill2.Fields("FromWTCount").Value
        drNewRow("ToVolCount") = rsTruckBill2.Fields("FromVolCount").Value
        oData.Rows.Add(drNewRow)

        ' Fills CityName* and the coordinates. It must run before the loop, which reads them into
        ' BMap.Point calls.
        Call CvtCityData(oData)

        ' Each row gets its own numbered script variables. Row 0 defines myPoint0 and htm0, and
        ' row 1 defines myPoint1 and htm1.
        For i As Integer = 0 To oData.Rows.Count - 1
            ' If CvtCityData found no city, the Double cells stay DBNull and join as empty text,
            ' which leaves the BMap.Point call with no numbers.
            strAllCarLoc = strAllCarLoc & "myPoint" & CStr(i) & "=new BMap.Point(" & oData.Rows(i).Item("LongitudeTo") & "," & oData.Rows(i).Item("LatitudeTo") & ");" & Chr(13) & Chr(10)
            ' Draws a red polyline from the origin coordinates to the destination point defined
            ' just above.
            strAllCarLoc = strAllCarLoc & "oLine = new BMap.Polyline([new BMap.Point(" & oData.Rows(i).Item("LongitudeFrom") & "," & oData.Rows(i).Item("LatitudeFrom") & "),myPoint" & i & "], {strokeColor:'red', strokeWeight:2, strokeOpacity:0.9});" & Chr(13) & Chr(10)
            strAllCarLoc = strAllCarLoc & "map.addOverlay(oLine);" & Chr(13) & Chr(10)
            ' Opens a JavaScript double-quoted string that closes at the end of the second
            ' direction line. The name htm is redeclared for every row because RichMarker uses it
            ' at once.
            strAllCarLoc = strAllCarLoc & "var htm = ""<div style='background:#E7F0F5;color:#0082CB;border:1px solid #333;width:200px;'>"

            strAllCarLoc = strAllCarLoc & "线路:" & oData.Rows(i).Item("LineName") & "<BR>"

            strAllCarLoc = strAllCarLoc & oData.Rows(i).Item("CityNameFrom") & "-->" & oData.Rows(i).Item("CityNameTo") & ": " & oData.Rows(i).Item("FromCarCount") & "车  " & oData.Rows(i).Item("FromVolCount") & "立方米  " & oData.Rows(i).Item("FromWTCount") & "吨<BR>"
            strAllCarLoc = strAllCarLoc & oData.Rows(i).Item("CityNameTo") & "-->" & oData.Rows(i).Item("CityNameFrom") & ": " & oData.Rows(i).Item("ToCarCount") & "车  " & oData.Rows(i).Item("ToVolCount") & "立方米    " & oData.Rows(i).Item("ToWTCount") & "吨</div>"";" & Chr(13) & Chr(10)
            ' Uses the map, markers and BMapLib objects, which must already exist in the page
            ' script where this text runs. The negative anchor moves the rich label away from the
            ' point.
            strAllCarLoc = strAllCarLoc & "myMark=new BMapLib.RichMarker(htm,myPoint" & CStr(i) & ",{'anchor': new BMap.Size(-5,-75), 'enableDragging':true});" & Chr(13) & Chr(10)
            strAllCarLoc = strAllCarLoc & "markers.push(myMark);;" & Chr(13) & Chr(10) & Chr(13) & Chr(10)

            ' A second, icon marker at the same destination point carries the city-name label and
            ' the click window.
            strAllCarLoc = strAllCarLoc & "myMark=new BMap.Marker(myPoint" & CStr(i) & ", {icon:myIconLC,enableDragging:true,offset:new BMap.Size(0,0)});"
            strAllCarLoc = strAllCarLoc & "myLable = new BMap.Label('" & oData.Rows(i).Item("CityNameTo") & "',{position:myPoint" & i & ",offset:new BMap.Size(-5,-20)});"
            strAllCarLoc = strAllCarLoc & "myMark.setLabel(myLable);"

            strAllCarLoc = strAllCarLoc & "map.addOverlay(myMark);"
            ' The index suffix matters here. JavaScript var is function-scoped, so if every click
            ' handler shared one name, each would show the last row's text when clicked.
            strAllCarLoc = strAllCarLoc & "var htm" & CStr(i) & "= ""<div style='background:#E7F0F5;color:#0082CB;border:1px solid #333;width:220px;height:200px;'>"
            strAllCarLoc = strAllCarLoc & "线路:" & oData.Rows(i).Item("LineName") & "<BR>"
            strAllCarLoc = strAllCarLoc & "<BR>"
            strAllCarLoc = strAllCarLoc & "路线:" & oData.Rows(i).Item("CityNameFrom") & "-->" & oData.Rows(i).Item("CityNameTo") & "<BR>"
            strAllCarLoc = strAllCarLoc & "车数:" & oData.Rows(i).Item("FromCarCount") & " 车<BR>"
            strAllCarLoc = strAllCarLoc & "立方:" & oData.Rows(i).Item("FromVolCount") & " 立方米<BR>"
            strAllCarLoc = strAllCarLoc & "重量:" & oData.Rows(i).Item("FromWTCount") & " 吨<BR>"
            strAllCarLoc = strAllCarLoc & "<BR>"
            strAllCarLoc = strAllCarLoc & "路线:" & oData.Rows(i).Item("CityNameTo") & "-->" & oData.Rows(i).Item("CityNameFrom") & "<BR>"
            strAllCarLoc = strAllCarLoc & "车数:" & oData.Rows(i).Item("ToCarCount") & " 车<BR>"
            strAllCarLoc = strAllCarLoc & "立方:" & oData.Rows(i).Item("ToVolCount") & " 立方米<BR>"
            strAllCarLoc = strAllCarLoc & "重量:" & oData.Rows(i).Item("ToWTCount") & " 吨<BR>"";"
            ' The listener attaches to whichever marker myMark holds at this point, and opens an
            ' info window built from this row's htm and myPoint variables.
            strAllCarLoc = strAllCarLoc & "myMark.addEventListener('click',function(){var opts = {width:50,height:230,title:'<div>城市：" & oData.Rows(i).Item("CityNameTo") & "</div>'};map.openInfoWindow(new BMap.InfoWindow(htm" & i & ", opts), myPoint" & i & ");});" & Chr(13) & Chr(10)
        Next

    End Sub

    ''' <summary>
    ''' Looks up the origin and destination city codes of each row in MTCity. When a lookup returns
    ''' no record, that side's name and coordinates stay DBNull. The trimmed coordinate text is
    ''' converted to Double by the column on assignment, so a non-numeric value raises an exception.
    ''' </summary>
    Private Sub CvtCityData(oData As DataTable)
        Dim rsTemp As Recordset
        For i As Integer = 0 To oData.Rows.Count - 1
            rsTemp = G_objService.DB_ExecSelectSQL("select * from MTCity where CityNo='" & oData.Rows(i).Item("CityFromNo") & "'", False)
            If rsTemp.EOF = False Then
                oData.Rows(i).Item("CityNameFrom") = G_objService.SB_MyTrim(rsTemp.Fields("CityNameC").Value)
                oData.Rows(i).Item("LongitudeFrom") = G_objService.SB_MyTrim(rsTemp.Fields("CityLongitude").Value)
                oData.Rows(i).Item("LatitudeFrom") = G_objService.SB_MyTrim(rsTemp.Fields("CityLatitude").Value)
            End If
            rsTemp = G_objService.DB_ExecSelectSQL("select * from MTCity where CityNo='" & oData.Rows(i).Item("CityToNo") & "'", False)
            If rsTemp.EOF = False Then
                oData.Rows(i).Item("CityNameTo") = G_objService.SB_MyTrim(rsTemp.Fields("CityNameC").Value)
                oData.Rows(i).Item("LongitudeTo") = G_objService.SB_MyTrim(rsTemp.Fields("CityLongitude").Value)
                oData.Rows(i).Item("LatitudeTo") = G_objService.SB_MyTrim(rsTemp.Fields("CityLatitude").Value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clicking this button posts back, and Page_Load then rebuilds the map from the posted picker
    ''' values before this empty handler runs.
    ''' </summary>
    Private Sub BtnSearch_ServerClick(sender As Object, e As EventArgs) Handles BtnSearch.ServerClick

    End Sub
End Class
