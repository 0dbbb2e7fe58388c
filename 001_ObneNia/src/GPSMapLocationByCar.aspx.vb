' Builds a script string for the BMap map API that places every valid, GPS-equipped vehicle on a
' map as a marker with a label, a click-to-open info window and a right-click menu for showing its
' track. Page_Load reads FromType and calls GetCarLocation. GetCarLocation fills oData from a
' vehicle and driver query. SubPrcCarBillInfo then merges trip details into that table, using
' SubGetRowIdx to find rows and GetSubCustomerCode to get order codes. Only after that merge is
' the script appended row by row into strAllCarLoc, because the info windows read the merged
' columns.
Imports System
Imports System.Data
Imports System.Web
Imports ADODB

Partial Public Class GPSMapLocationByCar 
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' One row per vehicle. Its columns are created inside GetCarLocation, so a second call on the
    ''' same instance would fail when it adds a column name that already exists.
    ''' </summary>
    Public oData As New DataTable()
    ''' <summary>
    ''' Starts empty and is only ever appended to, so it holds the finished script once
    ''' GetCarLocation returns.
    ''' </summary>
    Public strAllCarLoc As String = ""
    Public lFromType As Integer = 0
    Public oMT As New AWSvcMain.MTVehicle()

    Public Sub New()
        ' Page_Load is attached here with AddHandler rather than a Handles clause, so it runs on
        ' every Load event, after the Init handler below.
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub SysGPSCarLoc_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        ' Set during Init so the flag is already in place before Page_Load fetches any data.
        Me.m_bCheckLogin = True
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        lFromType = G_objService.SB_MyVal(Request("FromType"))
        GetCarLocation()
    End Sub

    Private Sub GetCarLocation()
        ' 获取车辆位置给客户端使用
  
        oData.Columns.Add("CarCode", Type.GetType("System.String"))
        oData.Columns.Add("GPSTime", Type.GetType("System.String"))
        ' Longitude and Latitude are typed Double so they go into BMap.Point as bare numbers. The
        ' other columns are strings, so numeric values stored in them keep their text form.
        oData.Columns.Add("Longitude", Type.GetType("System.Double"))
        oData.Columns.Add("Latitude", Type.GetType("System.Double"))
        oData.Columns.Add("DriverNameC", Type.GetType("System.String"))      '司机姓名
        oData.Columns.Add("Mobile", Type.GetType("System.String"))           '司机手机
        oData.Columns.Add("CarStatus", Type.GetType("System.String"))        '车辆状态
        oData.Columns.Add("GPSStatus", Type.GetType("System.String"))        '设备状态
        oData.Columns.Add("Location", Type.GetType("System.String"))         '车辆位置
        oData.Columns.Add("Speed", Type.GetType("System.String"))            '行驶速度
        oData.Columns.Add("CarType", Type.GetType("System.String"))          '车辆类型
        oData.Columns.Add("LineName", Type.GetType("System.String"))         '线路名称
        oData.Columns.Add("UseType", Type.GetType("System.String"))          '1自营，0外部
        oData.Columns.Add("ETD", Type.GetType("System.String"))              '计划品离时间
        oData.Columns.Add("ATD", Type.GetType("System.String"))              '实际离开时间
        oData.Columns.Add("CarBodyCode", Type.GetType("System.String"))      '车板号
        oData.Columns.Add("CarBillCode", Type.GetType("System.String"))      '车次号
        oData.Columns.Add("CustomerCode", Type.GetType("System.String"))      '订单号
        oData.Columns.Add("CarBillID", Type.GetType("System.String"))        '车次ID
        oData.Columns.Add("GPSType", Type.GetType("System.String"))           '设备类型
        Dim strSQL As String
        ' Takes vehicles with ValidFlag=1 and a non-empty GPSCarCode. The *= operator is the old
        ' outer-join form, so a vehicle with no matching driver still returns a row, with null
        ' driver fields.
        strSQL = "Select  GPSType,DriverNo.EmployeeNameC as DriverNameC,MTVehicle.VehicleNo,VehicleNameC,VehicleType,UseType,LinerNo,"
        strSQL = strSQL + "  StatusType,GPSLongitude,GPSLatitude,GPSTime,GPSLocation,GPSStatus,GPSSpeed,GPSExchTime,DriverNo.Mobile,MTVehicle.CarBillID " _
             & "   From MTVehicle,MTEmployee As DriverNo   " _
             & "   Where  MTVehicle.ValidFlag=1 And LEN(GPSCarCode)>0  And MTVehicle.DriverNo *= DriverNo.EmployeeNo "
        Dim oRs As ADODB.Recordset
        oRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' ETD, ATD, CarBillCode, CarBodyCode, CustomerCode and LineName are left null in this
        ' loop. Only SubPrcCarBillInfo fills them in.
        Do While Not oRs.EOF
            Dim nNewDataRow As DataRow
            nNewDataRow = oData.NewRow()
            nNewDataRow("CarCode") = G_objService.SB_MyTrim(oRs.Fields("VehicleNameC").Value)
            nNewDataRow("GPSTime") = Format(oRs.Fields("GPSTime").Value, "yyyy-MM-dd HH:mm:ss")
            nNewDataRow("Longitude") = G_objService.SB_MyVal(oRs.Fields("GPSLongitude").Value)
            nNewDataRow("Latitude") = G_objService.SB_MyVal(oRs.Fields("GPSLatitude").Value)
            nNewDataRow("DriverNameC") = G_objService.SB_MyTrim(oRs.Fields("DriverNameC").Value)
            nNewDataRow("Mobile") = G_objService.SB_MyTrim(oRs.Fields("Mobile").Value)
            nNewDataRow("CarStatus") = G_objService.SB_MyVal(oRs.Fields("StatusType").Value)
            nNewDataRow("GPSStatus") = G_objService.SB_MyVal(oRs.Fields("GPSStatus").Value)
            nNewDataRow("Location") = G_objService.SB_MyTrim(oRs.Fields("GPSLocation").Value)
            nNewDataRow("Speed") = G_objService.SB_MyVal(oRs.Fields("GPSSpeed").Value)
            ' Turns the numeric VehicleType into a display name using the CarType constant list.
            nNewDataRow("CarType") = G_objService.CO_ConvertToString(CalvoBex.SysConst.AllConstants.CarType, CInt(G_objService.SB_MyVal(oRs.Fields("VehicleType").Value)))
            nNewDataRow("UseType") = G_objService.SB_MyVal(oRs.Fields("UseType").Value)
            nNewDataRow("CarBillID") = G_objService.SB_MyVal(oRs.Fields("CarBillID").Value)
            nNewDataRow("GPSType") = G_objService.SB_MyVal(oRs.Fields("GPSType").Value)
            oData.Rows.Add(nNewDataRow)
            oRs.MoveNext()
        Loop
        ' Closed before SubPrcCarBillInfo runs, since that method opens its own recordset.
        oRs.Close()
        ' Must run before the loop below, because the info window text reads the trip columns.
        ' Rows without a bill keep DBNull there, and Convert.ToString turns that into empty text.
        SubPrcCarBillInfo()
        Dim ii As Integer
        Dim strImg As String = ""
        For ii = 0 To oData.Rows.Count - 1
            ' Each vehicle gets its own point variable, so row 2 emits myPoint2=new
            ' BMap.Point(lng,lat);. The click handler refers to that indexed name, while myMark
            ' and myLable are reused from row to row.
            strAllCarLoc = strAllCarLoc & vbCr & vbLf & "myPoint" & ii & "=new BMap.Point(" & oData.Rows(ii)("Longitude") & "," & oData.Rows(ii)("Latitude") & ");"
            ' UseType 0 picks the Local icon set and any other value picks the Long set. Inside
            ' each set, CarStatus 0 gives green. Otherwise GPSStatus picks the colour: 0 blue, 10
            ' yellow, 11 red, anything else gray. For example, UseType 1, CarStatus 2 and
            ' GPSStatus 10 give myIconLongYellow.
            If G_objService.SB_MyVal(oData.Rows(ii)("UseType")) = 0 Then
                     '如果是自有车辆
                    If G_objService.SB_MyVal(oData.Rows(ii)("CarStatus")) = 0 Then  '正常
                        strImg = "myIconLocalGreen"
                    Else
                        Select Case G_objService.SB_MyVal(oData.Rows(ii)("GPSStatus"))
                                Case 0
                                    strImg = "myIconLocalBlue"
                                Case 10
                                    strImg = "myIconLocalYellow"
                                Case 11
                                    strImg = "myIconLocalRed"
                                Case Else
                                    strImg = "myIconLocalGray"
                        End Select
                    End If
            Else
                  '如果是外部用长途车图标
                    If G_objService.SB_MyVal(oData.Rows(ii)("CarStatus")) = 0 Then
                        strImg = "myIconLongGreen"
                    Else
                        Select Case G_objService.SB_MyVal(oData.Rows(ii)("GPSStatus"))
                                Case 0
                                    strImg = "myIconLongBlue"
                                Case 10
                                    strImg = "myIconLongYellow"
                                Case 11
                                    strImg = "myIconLongRed"
                                Case Else
                                    strImg = "myIconLongGray"
                        End Select
                    End If
            End If
            ' The icon names are emitted as bare identifiers, so the page's own script has to
            ' define them before this code runs.
            strAllCarLoc = strAllCarLoc & "myMark=new BMap.Marker(myPoint" & ii & ", {icon:" & strImg & ",enableDragging:true,offset:new BMap.Size(30,-14)});"
            strAllCarLoc = strAllCarLoc & "myLable = new BMap.Label('" & JsHtml(oData.Rows(ii)("CarCode")) & "',{position:myPoint" & ii & ",offset:new BMap.Size(-5,-20)});"
            strAllCarLoc = strAllCarLoc & "myMark.setLabel(myLable);"
            strAllCarLoc = strAllCarLoc & "map.addOverlay(myMark);"
            ' The doubled quotes in VB produce a double-quoted JS string named htm plus the index.
            ' JsHtml escapes quotes in each value, so no value can end this string early.
            strAllCarLoc = strAllCarLoc & "var htm" & ii & "= ""<div style='background:#E7F0F5;color:#0082CB;border:1px solid #333;width:220px;height:250px;'>"
            strAllCarLoc = strAllCarLoc & "车次:" & JsHtml(oData.Rows(ii)("CarBillCode")) & "<BR>"
            strAllCarLoc = strAllCarLoc & "线路:" & JsHtml(oData.Rows(ii)("LineName")) & "<BR>"
            strAllCarLoc = strAllCarLoc & "计划:" & JsHtml(oData.Rows(ii)("ETD")) & "<BR>"
            strAllCarLoc = strAllCarLoc & "实际:" & JsHtml(oData.Rows(ii)("ATD")) & "<BR>"
            strAllCarLoc = strAllCarLoc & "车型:" & JsHtml(oData.Rows(ii)("CarType")) & "<BR>"
            strAllCarLoc = strAllCarLoc & "车板:" & JsHtml(oData.Rows(ii)("CarBodyCode")) & "<BR>"
            strAllCarLoc = strAllCarLoc & "时间:" & JsHtml(oData.Rows(ii)("GPSTime")) & "<BR>"
            strAllCarLoc = strAllCarLoc & "位置:" & JsHtml(oData.Rows(ii)("Location")) & "<BR>"
            ' Speed is written with one decimal place, so 42 becomes "42.0".
            strAllCarLoc = strAllCarLoc & "速度:" & Format(G_objService.SB_MyVal(oData.Rows(ii)("Speed")), "0.0") & "公里/小时<BR>"
            strAllCarLoc = strAllCarLoc & "司机:" & JsHtml(oData.Rows(ii)("DriverNameC")) & "<BR>"
            strAllCarLoc = strAllCarLoc & "手机:" & JsHtml(oData.Rows(ii)("Mobile")) & "<BR>"
            ' The trailing quote and semicolon close the htm string that was opened above.
            strAllCarLoc = strAllCarLoc & "订单:" & JsHtml(oData.Rows(ii)("CustomerCode")) & "<BR>"";"
            ' The click opens the info window with this row's own htm and point variables. CRLF
            ' ends each vehicle's block of script.
            strAllCarLoc = strAllCarLoc & "myMark.addEventListener('click',function(){var opts = {width:50,height:280,title:'<div>车号：" & JsHtml(oData.Rows(ii)("CarCode")) & "</div>'};map.openInfoWindow(new BMap.InfoWindow(htm" & ii & ", opts), myPoint" & ii & ");});" & Chr(13) & Chr(10)
            strAllCarLoc = strAllCarLoc & "var oMenu" & ii & "=new BMap.ContextMenu();"
            ' JsText skips HTML encoding here because the car code is passed as a plain JS string
            ' argument to ShowGPSTrack, not shown as markup.
            strAllCarLoc = strAllCarLoc & "oMenu" & ii & ".addItem(new BMap.MenuItem('显示轨迹',function(){ShowGPSTrack('" & JsText(oData.Rows(ii)("CarCode")) & "');}));"
            strAllCarLoc = strAllCarLoc & "myMark.addContextMenu(oMenu" & ii & ");"
        Next
    End Sub

    Private Sub SubPrcCarBillInfo()
        '补充车辆订单的信息
        Dim ii As Integer
        Dim strSQL As String = ""
        ' Adds " Or TrkCarBill.TrkCarBillID=n" for each positive bill ID. Rows with 0 or no bill
        ' are left out.
        For ii = 0 To oData.Rows.Count - 1
            Dim lCarBillID As Integer = G_objService.SB_MyVal(oData.Rows(ii)("CarBillID"))
            If lCarBillID > 0 Then
                strSQL = strSQL & " Or TrkCarBill.TrkCarBillID=" & lCarBillID
            End If
        Next
        If strSQL.Length > 0 Then
            ' Drops the leading " Or " (4 characters). For IDs 7 and 9 the result is
            ' "(TrkCarBill.TrkCarBillID=7 Or TrkCarBill.TrkCarBillID=9)".
            strSQL = "(" & Right(strSQL, strSQL.Length - 4) & ")"
        Else
            ' If no vehicle has a bill, no query is run and all trip columns stay null.
            Exit Sub
        End If
        ' The outer join to MTLiner keeps bills that have no liner, with LinerNameC returned as
        ' null.
        strSQL = "Select TrkCarBillID,CarPreDepartDate,CarActArrDate,CarBillFlowNo,CarBodyCode,DriverNo,DriverMobile,LinerNameC From TrkCarBill,MTLiner Where TrkCarBill.CarBillLinerNo*=MTLiner.LinerNo And " & strSQL
        Dim lBillID As Integer
        Dim lIdx As Integer
        Dim oRs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not oRs.EOF
            lBillID = G_objService.SB_MyVal(oRs.Fields("TrkCarBillID").Value)
            ' Returns the first row with this bill ID, or -1. If two vehicles share a bill, only
            ' the first one receives its details.
            lIdx = SubGetRowIdx(lBillID)
            If lIdx >= 0 Then
                ' ETD comes from the planned departure date and ATD from CarActArrDate. Both are
                ' formatted to the minute.
                oData.Rows(lIdx)("ETD") = Format(G_objService.DB_MyDate(oRs.Fields("CarPreDepartDate").Value), "yyyy-MM-dd HH:mm")
                oData.Rows(lIdx)("ATD") = Format(G_objService.DB_MyDate(oRs.Fields("CarActArrDate").Value), "yyyy-MM-dd HH:mm")
                oData.Rows(lIdx)("CarBillCode") = G_objService.SB_MyTrim(oRs.Fields("CarBillFlowNo").Value)
                oData.Rows(lIdx)("CarBodyCode") = G_objService.SB_MyTrim(oRs.Fields("CarBodyCode").Value)
                ' Runs one extra query for each bill returned.
                oData.Rows(lIdx)("CustomerCode") = GetSubCustomerCode(lBillID) '订单号
                ' The bill's driver and mobile overwrite the values taken from the vehicle query.
                ' DriverNo is written into the name column.
                oData.Rows(lIdx)("DriverNameC") = G_objService.SB_MyTrim(oRs.Fields("DriverNo").Value)
                oData.Rows(lIdx)("Mobile") = G_objService.SB_MyTrim(oRs.Fields("DriverMobile").Value)
                oData.Rows(lIdx)("LineName") = G_objService.SB_MyTrim(oRs.Fields("LinerNameC").Value)
            End If
            oRs.MoveNext()
        Loop
        oRs.Close()
    End Sub

    Private Function JsHtml(ByVal oValue As Object) As String
        ' HTML-encodes first so any markup in a value shows as text inside the info window. The JS
        ' encoding then escapes quotes and backslashes so the value stays inside its string
        ' literal.
        Return HttpUtility.JavaScriptStringEncode(HttpUtility.HtmlEncode(Convert.ToString(oValue)))
    End Function

    Private Function JsText(ByVal oValue As Object) As String
        Return HttpUtility.JavaScriptStringEncode(Convert.ToString(oValue))
    End Function

    ''' <summary>
    ''' A linear scan over oData for every bill, so the merge costs rows times bills. Returns -1
    ''' when nothing matches.
    ''' </summary>
    Private Function SubGetRowIdx(ByVal lMyCarBillID As Integer) As Integer
        Dim ii As Integer
        Dim lCarBillID As Integer
        For ii = 0 To oData.Rows.Count - 1
            lCarBillID = G_objService.SB_MyVal(oData.Rows(ii)("CarBillID"))
            If lCarBillID = lMyCarBillID Then
                Return ii
            End If
        Next
        Return -1
    End Function

    Private Function GetSubCustomerCode(ByVal lCarBillID As Integer) As String
        Dim strOrder As String = ""
        ' Follows the transport bills of this car bill to their order bills. Group By returns each
        ' OrderBillCode only once.
        Dim strSQL As String = "Select OrderBillCode From TrkTransBill,SvcOrderBill,SvcOrderCustomer Where TrkTransBill.OrderBillID=SvcOrderBill.OrderBillID And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And TrkTransBill.TrkCarBillID=" & lCarBillID
        strSQL = strSQL & "   Group  By OrderBillCode"
        Dim oRs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not oRs.EOF
            ' Blank codes are skipped and the rest are joined with "/", so A1 and B2 give "A1/B2".
            ' With no codes the result is an empty string.
            If G_objService.SB_MyTrim(oRs.Fields("OrderBillCode").Value).Length > 0 Then
                If strOrder.Length = 0 Then
                    strOrder = G_objService.SB_MyTrim(oRs.Fields("OrderBillCode").Value)
                Else
                    strOrder = strOrder & "/" & G_objService.SB_MyTrim(oRs.Fields("OrderBillCode").Value)
                End If
            End If
            oRs.MoveNext()
        Loop
        oRs.Close()
        Return strOrder
    End Function

End Class
