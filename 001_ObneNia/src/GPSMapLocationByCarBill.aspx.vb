' Builds the client-side map script that plots each truck car bill's vehicle at its last GPS
' position. GetCarLocation first loads the bills into the page-level table oData. SubPrcCarInfo
' then copies GPS and vehicle fields into the rows whose car code matches, finding each row with
' SubGetRowIdx. Rows still without a longitude are dropped. Each remaining row becomes BMap
' marker, label, info-window and context-menu script, which is appended to the public
' strAllCarLoc.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI.HtmlControls
Imports CalvoBex.CommFun
Imports CalvoBex
Imports AWSysMonthGrp
Imports CalvoBex.SysConst

Partial Public Class GPSMapLocationByCarBill
	Inherits WelraVio.SysPageBase
	''' <summary>
	''' oData holds one row per car bill, and strAllCarLoc collects the generated script. Both start
	''' empty, because ASP.NET creates a new page instance for every request.
	''' </summary>
	Public oData As New DataTable, strAllCarLoc As String = "", lFromType As Integer = 0
	Public oMT As New AWSvcMain.MTVehicle
	Private Sub SysGPSCarLoc_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
		m_bCheckLogin = True
	End Sub

	Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
		lFromType = G_objService.SB_MyVal(Request("FromType"))
		GetCarLocation()
	End Sub

	Private Sub GetCarLocation()
		' Only Longitude and Latitude are typed Double, so the numeric values assigned later
		' (CarBillID, CarStatus, GPSStatus, Speed, UseType) are stored as text.
		oData.Columns.Add("CarCode", Type.GetType("System.String"))
		oData.Columns.Add("GPSTime", Type.GetType("System.String"))
		oData.Columns.Add("Longitude", Type.GetType("System.Double"))
		oData.Columns.Add("Latitude", Type.GetType("System.Double"))
		oData.Columns.Add("DriverNameC", Type.GetType("System.String"))
		oData.Columns.Add("Mobile", Type.GetType("System.String"))
		oData.Columns.Add("CarStatus", Type.GetType("System.String"))
		oData.Columns.Add("GPSStatus", Type.GetType("System.String"))
		oData.Columns.Add("Location", Type.GetType("System.String"))
		oData.Columns.Add("Speed", Type.GetType("System.String"))
		oData.Columns.Add("CarType", Type.GetType("System.String"))
		oData.Columns.Add("LineName", Type.GetType("System.String"))
		oData.Columns.Add("UseType", Type.GetType("System.String"))
		oData.Columns.Add("ETD", Type.GetType("System.String"))
		oData.Columns.Add("ATD", Type.GetType("System.String"))
		oData.Columns.Add("CarBodyCode", Type.GetType("System.String"))
		oData.Columns.Add("CarBillCode", Type.GetType("System.String"))
		oData.Columns.Add("CustomerCode", Type.GetType("System.String"))
		oData.Columns.Add("CarBillID", Type.GetType("System.String"))
		oData.Columns.Add("GPSType", Type.GetType("System.String"))
		Dim oMyData As DataRow
		Dim objRsT As ADODB.Recordset
		Dim strSQLT As String
		strSQLT = "Select TrkCarBillID,CarPreDepartDate,CarActArrDate,CarBillFlowNo,CarBodyCode,DriverNo,DriverMobile,LinerNameC,CarCode "
		' The *= operator is the old SQL Server left outer join, so bills without a matching liner
		' still come back, with a null LinerNameC. Len(CarCode)>0 keeps only bills that name a
		' car.
		strSQLT = strSQLT & " From TrkCarBill,MTLiner Where TrkCarBill.CarBillLinerNo*=MTLiner.LinerNo "
		strSQLT = strSQLT & " And Len(CarCode)>0"
		objRsT = G_objService.DB_ExecSelectSQL(strSQLT, False)
		Dim lCarBillID As Integer = 0
		Do While Not objRsT.EOF
			oMyData = oData.NewRow
			lCarBillID = G_objService.SB_MyVal(objRsT.Fields("TrkCarBillID").Value())
			oMyData("CarBillID") = lCarBillID
			oMyData("CarCode") = G_objService.SB_MyTrim(objRsT.Fields("CarCode").Value())
			oMyData("ETD") = Format(G_objService.DB_MyDate(objRsT.Fields("CarPreDepartDate").Value()), "yyyy-MM-dd HH:mm")
			oMyData("ATD") = Format(G_objService.DB_MyDate(objRsT.Fields("CarActArrDate").Value()), "yyyy-MM-dd HH:mm")
			oMyData("CarBillCode") = G_objService.SB_MyTrim(objRsT.Fields("CarBillFlowNo").Value())
			oMyData("CarBodyCode") = G_objService.SB_MyTrim(objRsT.Fields("CarBodyCode").Value())
			' This runs one extra query per bill row.
			oMyData("CustomerCode") = GetSubCustomerCode(lCarBillID)
			oMyData("DriverNameC") = G_objService.SB_MyTrim(objRsT.Fields("DriverNo").Value())
			oMyData("Mobile") = G_objService.SB_MyTrim(objRsT.Fields("DriverMobile").Value())
			oMyData("LineName") = G_objService.SB_MyTrim(objRsT.Fields("LinerNameC").Value())
			oData.Rows.Add(oMyData)
			objRsT.MoveNext()
		Loop
		objRsT.Close()
		' This has to run after every bill row exists, because it places vehicle data by looking
		' up CarCode among the rows already in oData.
		SubPrcCarInfo()
		Dim I As Integer = 0
		' The loop runs backwards so that RemoveAt does not shift rows that have not been checked
		' yet. Rows that SubPrcCarInfo never filled have no longitude and are removed, so only
		' vehicles with a position get plotted.
		For I = oData.Rows.Count - 1 To 0 Step -1
			If G_objService.SB_MyTrim(oData.Rows(I)("Longitude")).Length = 0 Then
				oData.Rows.RemoveAt(I)
			End If
		Next
		Dim strMyImage As String = ""
		For I = 0 To oData.Rows.Count - 1 Step 1
			strAllCarLoc = strAllCarLoc & vbCr & vbLf & "myPoint" & I & "=new BMap.Point(" & oData.Rows(I)("Longitude") & "," & oData.Rows(I)("Latitude") & ");"
			' UseType 0 picks a "Local" icon, and any other value picks a "Long" icon. CarStatus 0
			' means green whatever the GPS state. Otherwise GPSStatus decides: 0 is blue, 10
			' yellow, 11 red, anything else gray. For example, UseType 1, CarStatus 2 and
			' GPSStatus 11 give myIconLongRed.
			If G_objService.SB_MyVal(oData.Rows(I)("UseType")) = 0 Then
				If G_objService.SB_MyVal(oData.Rows(I)("CarStatus")) = 0 Then
					strMyImage = "myIconLocalGreen"
				Else
					Select Case G_objService.SB_MyVal(oData.Rows(I)("GPSStatus"))
						Case 0
							strMyImage = "myIconLocalBlue"
						Case 10
							strMyImage = "myIconLocalYellow"
						Case 11
							strMyImage = "myIconLocalRed"
						Case Else
							strMyImage = "myIconLocalGray"
					End Select
				End If
			Else
				If G_objService.SB_MyVal(oData.Rows(I)("CarStatus")) = 0 Then
					strMyImage = "myIconLongGreen"
				Else
					Select Case G_objService.SB_MyVal(oData.Rows(I)("GPSStatus"))
						Case 0
							strMyImage = "myIconLongBlue"
						Case 10
							strMyImage = "myIconLongYellow"
						Case 11
							strMyImage = "myIconLongRed"
						Case Else
							strMyImage = "myIconLongGray"
					End Select
				End If
			End If
			' strMyImage is written as a bare identifier, not a quoted string, so it must match an
			' icon variable defined in the page's script.
			strAllCarLoc = strAllCarLoc & "myMark=new BMap.Marker(myPoint" & I & ", {icon:" & strMyImage & ",enableDragging:true,offset:new BMap.Size(30,-14)});"
			strAllCarLoc = strAllCarLoc & "myLable = new BMap.Label('" & HtmlInJs(oData.Rows(I)("CarCode")) & "',{position:myPoint" & I & ",offset:new BMap.Size(-5,-20)});"
			strAllCarLoc = strAllCarLoc & "myMark.setLabel(myLable);"
			strAllCarLoc = strAllCarLoc & "map.addOverlay(myMark);"
			' The info-window HTML sits inside a double-quoted JS string. HtmlInJs escapes quotes
			' and markup in every value so that data cannot end the string early.
			strAllCarLoc = strAllCarLoc & "var htm" & I & "= ""<div style='background:#E7F0F5;color:#0082CB;border:1px solid #333;width:220px;height:250px;'>"
			strAllCarLoc = strAllCarLoc & "车次:" & HtmlInJs(oData.Rows(I)("CarBillCode")) & "<BR>"
			strAllCarLoc = strAllCarLoc & "线路:" & HtmlInJs(oData.Rows(I)("LineName")) & "<BR>"
			strAllCarLoc = strAllCarLoc & "计划:" & HtmlInJs(oData.Rows(I)("ETD")) & "<BR>"
			strAllCarLoc = strAllCarLoc & "实际:" & HtmlInJs(oData.Rows(I)("ATD")) & "<BR>"
			strAllCarLoc = strAllCarLoc & "车型:" & HtmlInJs(oData.Rows(I)("CarType")) & "<BR>"
			strAllCarLoc = strAllCarLoc & "车板:" & HtmlInJs(oData.Rows(I)("CarBodyCode")) & "<BR>"
			strAllCarLoc = strAllCarLoc & "时间:" & HtmlInJs(oData.Rows(I)("GPSTime")) & "<BR>"
			strAllCarLoc = strAllCarLoc & "位置:" & HtmlInJs(oData.Rows(I)("Location")) & "<BR>"
			' Speed is formatted as a number to one decimal place, so it needs no encoding.
			strAllCarLoc = strAllCarLoc & "速度:" & Format(G_objService.SB_MyVal(oData.Rows(I)("Speed")), "0.0") & "公里/小时<BR>"
			strAllCarLoc = strAllCarLoc & "司机:" & HtmlInJs(oData.Rows(I)("DriverNameC")) & "<BR>"
			strAllCarLoc = strAllCarLoc & "手机:" & HtmlInJs(oData.Rows(I)("Mobile")) & "<BR>"
			strAllCarLoc = strAllCarLoc & "订单:" & HtmlInJs(oData.Rows(I)("CustomerCode")) & "<BR>"";"
			strAllCarLoc = strAllCarLoc & "myMark.addEventListener('click',function(){var opts = {width:50,height:280,title:'<div>车号：" & HtmlInJs(oData.Rows(I)("CarCode")) & "</div>'};map.openInfoWindow(new BMap.InfoWindow(htm" & I & ", opts), myPoint" & I & ");});" & vbCr & vbLf
			strAllCarLoc = strAllCarLoc & "var oMenu" & I & "=new BMap.ContextMenu();"
			' The car code here is only a JS string argument and is never rendered as HTML, so it
			' is JavaScript-encoded but not HTML-encoded.
			strAllCarLoc = strAllCarLoc & "oMenu" & I & ".addItem(new BMap.MenuItem('显示轨迹',function(){ShowGPSTrack('" & HttpUtility.JavaScriptStringEncode(Convert.ToString(oData.Rows(I)("CarCode"))) & "');}));"
			strAllCarLoc = strAllCarLoc & "myMark.addContextMenu(oMenu" & I & ");"
		Next
	End Sub
	''' <summary>
	''' Gathers all car codes into one OR list so that a single query fetches every vehicle. Codes
	''' one character long or shorter are skipped, and single quotes are doubled for the SQL
	''' literal.
	''' </summary>
	Private Sub SubPrcCarInfo()
		Dim I As Integer, strCarCodes As String = ""
		For I = 0 To oData.Rows.Count - 1
			Dim strMyCarCode As String = G_objService.SB_MyTrim(oData.Rows(I)("CarCode"))
			If strMyCarCode.Length > 1 Then
				strCarCodes = strCarCodes & " Or MTVehicle.VehicleNameC='" & strMyCarCode.Replace("'", "''") & "'"
			End If
		Next
		If strCarCodes.Length > 0 Then
			' This strips the leading " Or " (4 characters). For example, " Or
			' MTVehicle.VehicleNameC='X'" becomes "(MTVehicle.VehicleNameC='X')". With no usable
			' codes it exits, every row stays without a longitude, and all of them are removed
			' later.
			strCarCodes = "(" & Microsoft.VisualBasic.Right(strCarCodes, strCarCodes.Length - 4) & ")"
		Else
			Exit Sub
		End If
		Dim objRs As ADODB.Recordset, strSQL As String
		strSQL = "Select  GPSType,DriverNo.EmployeeNameC as DriverNameC,MTVehicle.VehicleNo,VehicleNameC,VehicleType,UseType,LinerNo,"
		strSQL = strSQL & "StatusType,GPSLongitude,GPSLatitude,GPSTime,GPSLocation,GPSStatus,GPSSpeed,GPSExchTime,DriverNo.Mobile,MTVehicle.CarBillID "
		strSQL = strSQL & " From MTVehicle,MTEmployee As DriverNo   "
		' Only vehicles with ValidFlag 1 and a non-empty GPSCarCode are returned. The outer join
		' keeps vehicles that have no driver record.
		strSQL = strSQL & " Where  MTVehicle.ValidFlag=1 And LEN(GPSCarCode)>0  And MTVehicle.DriverNo *= DriverNo.EmployeeNo "
		strSQL = strSQL & " And " & strCarCodes
		objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
		Do While Not objRs.EOF
			Dim strMyVehicleNameC = G_objService.SB_MyTrim(objRs.Fields("VehicleNameC").Value())
			' SubGetRowIdx returns only the first match. When two bills share a car code, the
			' second gets no GPS data and is removed afterwards.
			Dim lRowIdx = SubGetRowIdx(strMyVehicleNameC)
			If lRowIdx >= 0 Then
				oData.Rows(lRowIdx)("GPSTime") = Format(objRs.Fields("GPSTime").Value, "yyyy-MM-dd HH:mm:ss")
				oData.Rows(lRowIdx)("Longitude") = G_objService.SB_MyVal(objRs.Fields("GPSLongitude").Value)
				oData.Rows(lRowIdx)("Latitude") = G_objService.SB_MyVal(objRs.Fields("GPSLatitude").Value)
				' This overwrites the driver and mobile values taken from the bill with those from
				' the vehicle's employee record.
				oData.Rows(lRowIdx)("DriverNameC") = G_objService.SB_MyTrim(objRs.Fields("DriverNameC").Value)
				oData.Rows(lRowIdx)("Mobile") = G_objService.SB_MyTrim(objRs.Fields("Mobile").Value)
				oData.Rows(lRowIdx)("CarStatus") = G_objService.SB_MyVal(objRs.Fields("StatusType").Value)
				oData.Rows(lRowIdx)("GPSStatus") = G_objService.SB_MyVal(objRs.Fields("GPSStatus").Value)
				oData.Rows(lRowIdx)("Location") = G_objService.SB_MyTrim(objRs.Fields("GPSLocation").Value)
				oData.Rows(lRowIdx)("Speed") = G_objService.SB_MyVal(objRs.Fields("GPSSpeed").Value)
				' Converts the numeric vehicle type into its display text through the vehicle-type
				' constant set.
				oData.Rows(lRowIdx)("CarType") = G_objService.CO_ConvertToString(AllConstants.SET_TYPEIDVEHICLETYPE, CInt(G_objService.SB_MyVal(objRs.Fields("VehicleType").Value)))
				oData.Rows(lRowIdx)("UseType") = G_objService.SB_MyVal(objRs.Fields("UseType").Value)
				oData.Rows(lRowIdx)("GPSType") = G_objService.SB_MyVal(objRs.Fields("GPSType").Value)
			End If
			objRs.MoveNext()
		Loop
		objRs.Close()
	End Sub
	''' <summary>
	''' Does a linear scan comparing trimmed car codes and returns -1 when nothing matches. It runs
	''' once per vehicle record, so the total cost grows with vehicles times rows.
	''' </summary>
	Private Function SubGetRowIdx(ByVal strMyCarCode As String) As Integer
		Dim I As Integer, Code As String
		For I = 0 To oData.Rows.Count - 1
			Code = G_objService.SB_MyTrim(oData.Rows(I)("CarCode"))
			If Code = strMyCarCode Then Return I
		Next
		Return -1
	End Function

	''' <summary>
	''' The value is HTML-encoded first and then JavaScript-encoded, because it is shown as HTML but
	''' embedded in a JS string literal. For example, a ' becomes &amp;#39; before the JS escaping
	''' is applied.
	''' </summary>
	Private Function HtmlInJs(ByVal oValue As Object) As String
		Return HttpUtility.JavaScriptStringEncode(HttpUtility.HtmlEncode(Convert.ToString(oValue)))
	End Function

	''' <summary>
	''' Joins a bill's distinct, non-blank order codes with "/". For example, A1 and B2 give
	''' "A1/B2", and a bill with no orders gives "". The ID is an Integer, so concatenating it into
	''' the SQL needs no quoting.
	''' </summary>
	Private Function GetSubCustomerCode(lCarBillID As Integer) As String
		Dim strCode As String = "", objRs As ADODB.Recordset
		Dim strSQLT As String = "Select OrderBillCode From TrkTransBill,SvcOrderBill,SvcOrderCustomer Where TrkTransBill.OrderBillID=SvcOrderBill.OrderBillID And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And TrkTransBill.TrkCarBillID=" & lCarBillID
		strSQLT = strSQLT & "   Group  By OrderBillCode"
		objRs = G_objService.DB_ExecSelectSQL(strSQLT, False)
		Do While Not objRs.EOF
			If G_objService.SB_MyTrim(objRs.Fields("OrderBillCode").Value()).Length > 0 Then
				If strCode.Length = 0 Then
					strCode = G_objService.SB_MyTrim(objRs.Fields("OrderBillCode").Value())
				Else
					strCode = strCode & "/" & G_objService.SB_MyTrim(objRs.Fields("OrderBillCode").Value())
				End If
			End If
			objRs.MoveNext()
		Loop
		objRs.Close()
		Return strCode
	End Function

End Class
