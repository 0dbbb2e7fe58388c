' Builds customer and agent credit, receivables and inactivity reports as XML for display grids or
' printing. Each public report function lays out a DataTable with fixed columns and fills the
' leading columns from a master-data query through modXMLGrid.MakeRsToTable. It then walks the
' rows, calling the private GetCreditUse and GetCreditAvergeAccDay helpers or running per-row
' queries to fill the computed columns. Columns are addressed by position, so each SELECT's field
' order must match the table's column order. The finished table goes to an XML builder chosen by
' lOpType, and that builder's result is the function's return value.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Data.SqlClient
Imports CalvoBex.CSysBase

Imports System.Xml

Module modAnalysisCredit
	
	'èÓÀ©/ùÚÇÚøÈÚÚöå........
   Public Function CustomerCreditAnalysis(ByVal lOpType As Integer, ByRef oXML As XmlDocument, ByVal strAttach As String) As Boolean
      ' Lists objects whose ObjTypeIdx has bit 0 set, further narrowed by strAttach through
      ' SB_AddSQLString, with their debit limit, amount used, usage percentage, unused amount and
      ' average settlement days. lOpType 0 renders through MakeToXML and any other value through
      ' modXMLPrt.MakeToXMLPrt; the return value is whatever that builder returns.
      Dim blnResult As Boolean
      Dim i As Integer
      Dim tbSource As DataTable
      Dim rs As Recordset
      Dim strSQL As String
      CustomerCreditAnalysis = False

      tbSource = New DataTable

      'Add Col
      tbSource.Columns.Add("ObjectNo", Type.GetType("System.String"))
      tbSource.Columns.Add("ObjectName", Type.GetType("System.String"))
      tbSource.Columns.Add("ValidFlag", Type.GetType("System.String"))
      tbSource.Columns.Add("ClassType", Type.GetType("System.String"))
      tbSource.Columns.Add("AccPayType", Type.GetType("System.String"))
      tbSource.Columns.Add("SalesNo", Type.GetType("System.String"))
      tbSource.Columns.Add("DebitCount", Type.GetType("System.String"))
      tbSource.Columns.Add("UseCount", Type.GetType("System.String"))
      tbSource.Columns.Add("UsePercent", Type.GetType("System.String"))
      tbSource.Columns.Add("UnUseCount", Type.GetType("System.String"))
      tbSource.Columns.Add("AvPayDay", Type.GetType("System.String"))
      tbSource.Columns.Add("StdPayDay", Type.GetType("System.String"))
      tbSource.Columns.Add("AvUnPayDay", Type.GetType("System.String"))

      '***„========================================ó≥=============================
      tbSource.Columns.Add("BLCount1Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount1Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCount2Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount2Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCount3Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount3Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCount4Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount4Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCount5Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount5Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCount6Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount6Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCount9Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount9Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCount12Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount12Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCountAllMon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCountAllMon", Type.GetType("System.String"))
      tbSource.Columns.Add("TotalPft", Type.GetType("System.String"))
      tbSource.Columns.Add("TotalPftPerBL", Type.GetType("System.String"))
      tbSource.Columns.Add("TotalPftPerTEU", Type.GetType("System.String"))

      '1.	Get All Cust Credit Info
      strSQL = "SELECT ObjectNo,ObjectNameC,MTObject.ValidFlag,ClassType,AccPayType,EmployeeNameC,DebitCount,0,0,0,0,AccPayDay " & _
                 "from MTObject,MTEmployee Where MTObject.SalesNo*=MTEmployee.EmployeeNo And (ObjTypeIdx & Power(2,0))!=0 "

      ' The SELECT returns twelve fields that map by position onto the first twelve columns. The
      ' literal zeros reserve UseCount, UsePercent, UnUseCount and AvPayDay for the loop below,
      ' and AccPayDay lands in StdPayDay. The *= join is an outer join that keeps objects with no
      ' matching employee. This function writes nothing into AvUnPayDay or the BL, TEU and profit
      ' columns.
      strSQL = G_objService.SB_AddSQLString(strSQL, strAttach)
      rs = G_objService.DBConnection.Execute(strSQL)
      Call modXMLGrid.MakeRsToTable(tbSource, rs, "", 0)
      rs.Close()

      ' These calls run after the rows are loaded so they have data to act on; indexes 2, 3 and 4
      ' are ValidFlag, ClassType and AccPayType.
      Call modXMLGrid.CvttDataTableConst(tbSource, 2, 1)
      Call modXMLGrid.CvttDataTableConst(tbSource, 3, 10200)
      Call modXMLGrid.CvttDataTableConst(tbSource, 4, 25)
      '2.	Get Row One
      For i = 0 To tbSource.Rows.Count - 1
         ' UseCount must be filled first because the percentage and unused amount below are both
         ' derived from it.
         tbSource.Rows(i).Item(7) = GetCreditUse(tbSource.Rows(i).Item(0))

         ' The guard skips rows with no positive debit limit, leaving UsePercent unset instead of
         ' dividing by zero. Example: UseCount 1234 and DebitCount 5000 give 1234/5000*10000 =
         ' 2468, which is rounded and then divided by 100 to show 24.68%.
         If G_objService.SB_MyVal(tbSource.Rows(i).Item(6)) > 0 Then
            tbSource.Rows(i).Item(8) = CStr(Math.Round(G_objService.SB_MyVal(tbSource.Rows(i).Item(7) / G_objService.SB_MyVal(tbSource.Rows(i).Item(6)) * 10000)) / 100) & "%"
         End If

         ' Example: a limit of 10000 and usage of 2500 give 7500; usage above the limit produces a
         ' negative value.
         tbSource.Rows(i).Item(9) = Int(G_objService.SB_MyVal(tbSource.Rows(i).Item(6)) - G_objService.SB_MyVal(tbSource.Rows(i).Item(7)))
         tbSource.Rows(i).Item(10) = GetCreditAvergeAccDay(tbSource.Rows(i).Item(0))
      Next i
      ' Totals are requested only for DebitCount, UseCount and UnUseCount (indexes 6, 7 and 9),
      ' after the loop has filled the computed columns.
      Call modXMLGrid.MakeDataTableTotal(tbSource, "6,7,9")

      If lOpType = 0 Then
         blnResult = MakeToXML(oXML, tbSource, False, -1, -1)
      Else 'iF lOpTYpe=1
         blnResult = modXMLPrt.MakeToXMLPrt(oXML, tbSource, 0)
      End If

      CustomerCreditAnalysis = blnResult
   End Function

   '--------------------------------------------------------------------------------
   '--------------------------------------------------------------------------------
   'Functino: ïË•Ëö≥∑àÓ∂°À≥≤é.
   '--------------------------------------------------------------------------------
   '--------------------------------------------------------------------------------
   Public Function CustomerAccountAnalysis(ByVal lOpType As Integer, ByRef oXML As XmlDocument, ByVal strAttach As String) As Boolean
      ' Lists bit-0 objects with the first and last dates, count and RMB/USD outstanding totals of
      ' their open SvcAccount records. Unlike the credit reports, strAttach is not applied to the
      ' master query but appended to the per-customer SvcAccount query, so it must be a fragment
      ' that starts with a connecting And.
      Dim blnResult As Boolean
      Dim i As Integer
      Dim tbSource As DataTable
      Dim rs As Recordset
      Dim strSQL As String

      CustomerAccountAnalysis = False

      tbSource = New DataTable

      'Add Col
      tbSource.Columns.Add("ObjectNo", Type.GetType("System.String"))
      tbSource.Columns.Add("RemberCode", Type.GetType("System.String"))
      tbSource.Columns.Add("ObjectName", Type.GetType("System.String"))
      tbSource.Columns.Add("SubtractName", Type.GetType("System.String"))
      tbSource.Columns.Add("Address", Type.GetType("System.String"))
      tbSource.Columns.Add("Tel1", Type.GetType("System.String"))
      tbSource.Columns.Add("AccPayMonType", Type.GetType("System.String"))
      tbSource.Columns.Add("AccCutDay", Type.GetType("System.String"))
      tbSource.Columns.Add("AccPayDay", Type.GetType("System.String"))
      tbSource.Columns.Add("ValidFlag", Type.GetType("System.String"))
      tbSource.Columns.Add("AccPayType", Type.GetType("System.String"))
      tbSource.Columns.Add("SalesNo", Type.GetType("System.String"))
      tbSource.Columns.Add("FirstDate", Type.GetType("System.String"))
      tbSource.Columns.Add("LastDate", Type.GetType("System.String"))
      tbSource.Columns.Add("TotalCount", Type.GetType("System.String"))
      tbSource.Columns.Add("TotalRMBAmount", Type.GetType("System.String"))
      tbSource.Columns.Add("TotalUSDAmount", Type.GetType("System.String"))

      Dim dblTotalRMBAmount, dblTotalUSDAmount As Double
      Dim rsData As Recordset
      Dim strSQLData As String

      '1.	Get All Cust Credit Info
      strSQL = "SELECT MTObject.ObjectNo,MTObject.RemberCode,ObjectNameC,SubtractName,MTObject.Address,Tel1,AccPayMonType,AccCutDay,AccPayDay,MTObject.ValidFlag,AccPayType,EmployeeNameC,0,0,0,0,0 " & _
                 "from MTObject,MTEmployee Where MTObject.SalesNo*=MTEmployee.EmployeeNo And (ObjTypeIdx & Power(2,0))!=0 "

      ' The seventeen selected fields match the seventeen table columns by position. The five
      ' trailing zeros are placeholders for FirstDate, LastDate, TotalCount and the two amount
      ' columns.
      rs = G_objService.DBConnection.Execute(strSQL)
      Call modXMLGrid.MakeRsToTable(tbSource, rs, "", 0)
      rs.Close()

      ' Indexes 6, 9 and 10 are AccPayMonType, ValidFlag and AccPayType.
      Call modXMLGrid.CvttDataTableConst(tbSource, 6, 214)
      Call modXMLGrid.CvttDataTableConst(tbSource, 9, 1)
      Call modXMLGrid.CvttDataTableConst(tbSource, 10, 25)
      ' Open records are those with CreditDebitType 1 and OverFlag not 1; UnPayAmount is the part
      ' of TotalFeeAmount not covered by OverFeeAmount.
      strSQL = "Select MakingDate,(TotalFeeAmount-OverFeeAmount) AS UnPayAmount,CurrencyType From SvcAccount Where SvcAccount.CreditDebitType=1 And SvcAccount.OverFlag!=1 " & strAttach
      '2.	Get Row One
      For i = 0 To tbSource.Rows.Count - 1
			' Each customer gets its own query ordered by MakingDate. Doubling single quotes keeps
			' a customer number that contains an apostrophe inside the string literal.
			strSQLData = strSQL & " And (SvcAccount.AccountObjectNo='" & Replace(tbSource.Rows(i).Item(0) & "", "'", "''") & "') Order By SvcAccount.MakingDate"
			rsData = New ADODB.Recordset
			' A static cursor is requested because the code below moves back with MoveFirst after
			' MoveLast and reads RecordCount.
			G_objService.DB_GetRecordSet(rsData, strSQLData, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)

			' Because rows arrive in MakingDate order, the last record supplies LastDate and the
			' first supplies FirstDate. MoveFirst also rewinds the cursor for the summing loop. A
			' customer with no open records keeps the placeholder zeros in columns 12 to 14.
			If Not rsData.EOF Then
				rsData.MoveLast()
				tbSource.Rows(i).Item(13) = G_objService.GetShowDate(CType(rsData.Fields("MakingDate").Value, Date))
				rsData.MoveFirst()
				tbSource.Rows(i).Item(12) = G_objService.GetShowDate(CType(rsData.Fields("MakingDate").Value, Date))
				tbSource.Rows(i).Item(14) = rsData.RecordCount
			End If

			' Both totals are reset for each customer; without this, amounts would carry over into
			' the next row. CurrencyType 0 is summed as RMB and every other value as USD.
			dblTotalRMBAmount = 0
			dblTotalUSDAmount = 0
			Do While Not rsData.EOF
				If G_objService.SB_MyVal(rsData.Fields("CurrencyType").Value) = 0 Then
					dblTotalRMBAmount = dblTotalRMBAmount + G_objService.SB_MyVal(rsData.Fields("UnPayAmount").Value)
				Else
					dblTotalUSDAmount = dblTotalUSDAmount + G_objService.SB_MyVal(rsData.Fields("UnPayAmount").Value)
				End If
				rsData.MoveNext()
			Loop


			' Int rounds down toward negative infinity: 1234.9 becomes 1234 and -3.5 becomes -4.
			tbSource.Rows(i).Item(15) = Int(dblTotalRMBAmount)
			tbSource.Rows(i).Item(16) = Int(dblTotalUSDAmount)
			rsData.Close()
      Next i

      If lOpType = 0 Then
         blnResult = modXMLGrid.MakeToXML(oXML, tbSource, False, -1, -1)
      Else 'iF lOpTYpe=1
         blnResult = modXMLPrt.MakeToXMLPrt(oXML, tbSource, 0)
      End If

      CustomerAccountAnalysis = blnResult
   End Function


   Public Function CustomerNoBizMonthly(ByVal lOpType As Integer, ByRef oXML As XmlDocument, ByVal strAttach As String, ByVal lMonthFrom As Integer, ByVal lMonthTo As Integer) As Boolean

      ' Lists customers whose most recent bill date falls in a day window before today, with
      ' branch, last order and house bill codes, contact, phone and address. Here lOpType selects
      ' the window, not the output form; the table always goes through modXMLGrid.MakeToXML.
      Dim blnResult As Boolean
      Dim blnHaveToTal As Boolean
      Dim lNeedTotal As Integer
      Dim strSQLTotal As String
      Dim rsTotal As ADODB.Recordset
      Dim str1 As String
      Dim lColumnNo As Integer
      Dim dbLMonth, dbRMonth As Date
      Dim i As Integer
      Dim tbData As DataTable
      Dim strSQL As String
      Dim rs As Recordset
      Dim lMin, lMax As Integer
      Dim row As DataRow

      tbData = New DataTable

      i = 1

      'Add Col
      tbData.Columns.Add("分公司", Type.GetType("System.String"))
      tbData.Columns.Add("客户", Type.GetType("System.String"))
      tbData.Columns.Add("最后CA号", Type.GetType("System.String"))
      tbData.Columns.Add("最后分单号", Type.GetType("System.String"))
      tbData.Columns.Add("开航/到达日期", Type.GetType("System.String"))
      tbData.Columns.Add("联系人", Type.GetType("System.String"))
      tbData.Columns.Add("电话", Type.GetType("System.String"))
      tbData.Columns.Add("地址", Type.GetType("System.String"))
      ' Each window excludes its lower bound and includes its upper bound, in days: 0 gives over
      ' 30 up to 60, 1 over 60 up to 90, 2 over 90 up to 120, and 3 over 210 up to 240. Any other
      ' lOpType leaves both bounds at 0, and since no difference can be above 0 and at most 0, the
      ' report comes back empty.
      If lOpType = 0 Then
         lMin = 30
         lMax = 60
      ElseIf lOpType = 1 Then
         lMin = 60
         lMax = 90
      ElseIf lOpType = 2 Then
         lMin = 90
         lMax = 120
      ElseIf lOpType = 3 Then
         lMin = 210
         lMax = 240
      End If
      '1.	Get All Cust Credit Info
      strSQL = "select aaa.CustomerNo,aaa.makingdate,SvcOrderCustomer.Contactor,SvcOrderCustomer.Tel," & _
            "SvcOrderBill.OrderBillID,SvcOrderBill.OrderBillCode,MTDepartment.DepartmentNameC,MTObject.Address,MTObject.ObjectNameC" & _
            ",SvcHbill.BLCode "
      ' The derived table aaa holds the latest bill date for each non-empty CustomerNo, taking
      ' ShippingDate when ImExType is 0 and ArriveDate otherwise. Top 100 percent lets the inner
      ' query carry an order by.
      strSQL = strSQL & " from (select top 100 percent max(Case When SvcOrderBill.ImExType=0 Then SvcOrderBill.ShippingDate Else SvcOrderBill.ArriveDate End) as makingdate,"
      strSQL = strSQL & " SvcOrderCustomer.CustomerNo as CustomerNo from SvcorderBill,SvcHBill,SvcOrderCustomer where SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
      strSQL = strSQL & " And SvcOrderBill.OrderBillID=SvcHBill.OrderBillID And SvcOrderCustomer.CustomerNo<>'' group by SvcOrderCustomer.CustomerNo order by SvcOrderCustomer.CustomerNo)aaa,"
      ' The outer query joins back to the bills, customers, departments and objects and keeps only
      ' bills whose own date equals the customer's latest date. A customer with several bills on
      ' that date therefore appears once per bill.
      strSQL = strSQL & " SvcorderBill,SvcHBill,SvcOrderCustomer,MTDepartment,MTObject where SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderBill.OrderBillID=SvcHBill.OrderBillID "
      strSQL = strSQL & " and aaa.CustomerNo=SvcOrderCustomer.CustomerNo And SvcOrderCustomer.CustomerNo=MTObject.ObjectNo and MTDepartment.DepartmentNo=SvcOrderBill.DepartmentNo"
      ' strAttach is inserted as raw SQL between the join conditions and the date filters, so it
      ' must begin with its own connecting keyword.
      strSQL = strSQL & strAttach
      strSQL = strSQL & " and (Select Case When SvcOrderBill.ImExType=0 Then SvcOrderBill.ShippingDate Else SvcOrderBill.ArriveDate End)=aaa.makingdate"
      ' DateDiff(day, latest, GetDate()) counts the days since the last bill. With lOpType 0, a
      ' last bill 45 days ago passes because 45 > 30 and 45 <= 60, while one exactly 30 days ago
      ' does not.
      strSQL = strSQL & " And DateDiff(day,aaa.makingdate,GetDate())> " & lMin & " And DateDiff(day,aaa.makingdate,GetDate())<=" & lMax & ""

      rs = G_objService.DBConnection.Execute(strSQL)

      Do While Not rs.EOF
            row = tbData.NewRow
			  row.Item("客户") = G_objService.SB_MyTrim(rs.Fields("ObjectNameC").Value)
			  row.Item("地址") = G_objService.SB_MyTrim(rs.Fields("Address").Value)
			  row.Item("分公司") = G_objService.SB_MyTrim(rs.Fields("DepartmentNameC").Value)
			  row.Item("最后CA号") = G_objService.SB_MyTrim(rs.Fields("OrderBillCode").Value)
			  row.Item("最后分单号") = G_objService.SB_MyTrim(rs.Fields("BLCode").Value)
			  ' Field 1 is aaa.makingdate, the latest date, read by position.
			  row.Item("开航/到达日期") = G_objService.SB_MyTrim(rs.Fields(1).Value)
			  row.Item("联系人") = G_objService.SB_MyTrim(rs.Fields("Contactor").Value)
			  row.Item("电话") = G_objService.SB_MyTrim(rs.Fields("Tel").Value)
			  tbData.Rows.Add(row)
			  rs.MoveNext()
		  Loop
		  ' An extra row with an empty first column is added after all result rows, so the table
		  ' has at least one row even when the query returns none.
		  row = tbData.NewRow
      row.Item(0) = ""
      tbData.Rows.Add(row)

      rs.Close()
      blnResult = modXMLGrid.MakeToXML(oXML, tbData, False, -1, -1)

      CustomerNoBizMonthly = blnResult

   End Function

   'Check Avergue
   'Credit Alert  è∏Ë§ÑﬁË¯.............
   Public Function CustomerCreditAlert(ByVal lOpType As Integer, ByRef oXML As XmlDocument, ByVal strAttach As String) As Boolean
      ' Reports only bit-0 objects whose credit use exceeds their debit limit. The layout differs
      ' from CustomerCreditAnalysis: column 8 holds use minus limit, and column 9 holds that
      ' excess as a percentage of the limit.
      Dim blnResult As Boolean
      Dim i As Integer
      Dim tbSource As DataTable
      Dim rs As Recordset
      Dim strSQL As String

      CustomerCreditAlert = False

      tbSource = New DataTable

      'Add Col
      tbSource.Columns.Add("ObjectNo", Type.GetType("System.String"))
      tbSource.Columns.Add("ObjectName", Type.GetType("System.String"))
      tbSource.Columns.Add("ValidFlag", Type.GetType("System.String"))
      tbSource.Columns.Add("ClassType", Type.GetType("System.String"))
      tbSource.Columns.Add("AccPayType", Type.GetType("System.String"))
      tbSource.Columns.Add("SalesNo", Type.GetType("System.String"))
      tbSource.Columns.Add("DebitCount", Type.GetType("System.String"))
      tbSource.Columns.Add("UseCount", Type.GetType("System.String"))
      tbSource.Columns.Add("UnUseCount", Type.GetType("System.String"))
      tbSource.Columns.Add("UsePercent", Type.GetType("System.String"))
      '1.	Get All Cust Credit Info
      strSQL = "SELECT ObjectNo,ObjectNameC,MTObject.ValidFlag,ClassType,AccPayType,EmployeeNameC,DebitCount,0,0,0 " & _
            "from MTObject,MTEmployee Where MTObject.SalesNo*=MTEmployee.EmployeeNo And (ObjTypeIdx & Power(2,0))!=0 "

      ' The ten selected fields match the ten table columns by position; the three zeros reserve
      ' UseCount, UnUseCount and UsePercent.
      strSQL = G_objService.SB_AddSQLString(strSQL, strAttach)
      rs = G_objService.DBConnection.Execute(strSQL)
      Call modXMLGrid.MakeRsToTable(tbSource, rs, "", 0)

      Call modXMLGrid.CvttDataTableConst(tbSource, 2, 1)
      Call modXMLGrid.CvttDataTableConst(tbSource, 3, 10200)
      Call modXMLGrid.CvttDataTableConst(tbSource, 4, 25)
      rs.Close()

      '2.	Get Row One
      For i = 0 To tbSource.Rows.Count - 1
         tbSource.Rows(i).Item(7) = GetCreditUse(tbSource.Rows(i).Item(0))
         ' Example: a use of 12000 against a limit of 10000 gives an excess of 2000, and column 9
         ' becomes 2000/10000*10000 = 2000, divided by 100 to give 20%.
         tbSource.Rows(i).Item(8) = Int(G_objService.SB_MyVal(tbSource.Rows(i).Item(7)) - G_objService.SB_MyVal(tbSource.Rows(i).Item(6)))
         If G_objService.SB_MyVal(tbSource.Rows(i).Item(6)) > 0 Then
            tbSource.Rows(i).Item(9) = CStr(Math.Round(G_objService.SB_MyVal(tbSource.Rows(i).Item(8) / G_objService.SB_MyVal(tbSource.Rows(i).Item(6)) * 10000)) / 100) & "%"
         End If
      Next i

      '3.	Delete Below Average
      For i = tbSource.Rows.Count - 1 To 0 Step -1
         ' Walking backward keeps the indexes of rows not yet visited stable when RemoveAt shifts
         ' later rows up. Rows whose excess is zero or negative, meaning use within the limit, are
         ' dropped.
         If G_objService.SB_MyVal(tbSource.Rows(i).Item(8)) <= 0 Then
            tbSource.Rows.RemoveAt(i)
         End If
      Next i

      ' Totals cover DebitCount, UseCount and the excess column, and they are computed only over
      ' the rows that survived the filter.
      Call modXMLGrid.MakeDataTableTotal(tbSource, "6,7,8")

      If lOpType = 0 Then
         blnResult = modXMLGrid.MakeToXML(oXML, tbSource, False, -1, -1)
      Else 'iF lOpTYpe=1
         blnResult = modXMLPrt.MakeToXMLPrt(oXML, tbSource, 0)
      End If

      CustomerCreditAlert = blnResult
   End Function

   '--------------------------------------------------------------------------------
   '--------------------------------------------------------------------------------
   'FUnction:...≈˝¥˙¿Ì»À..........
   '--------------------------------------------------------------------------------
   '--------------------------------------------------------------------------------
   Public Function AgentCreditAnalysis(ByVal lOpType As Integer, ByRef oXML As XmlDocument, ByVal strAttach As String) As Boolean
      ' Applies the same credit computation as CustomerCreditAnalysis to objects with bit 3 of
      ' ObjTypeIdx set (value 8), and adds country and port names to the query.
      Dim blnResult As Boolean
      Dim i As Integer
      Dim tbSource As DataTable
      Dim rs As Recordset
      Dim strSQL As String

      AgentCreditAnalysis = False

      tbSource = New DataTable

      'Add Col
      tbSource.Columns.Add("ObjectNo", Type.GetType("System.String"))
      tbSource.Columns.Add("ObjectName", Type.GetType("System.String"))
      tbSource.Columns.Add("ValidFlag", Type.GetType("System.String"))
      tbSource.Columns.Add("ClassType", Type.GetType("System.String"))
      tbSource.Columns.Add("AccPayType", Type.GetType("System.String"))
      tbSource.Columns.Add("SalesNo", Type.GetType("System.String"))
      tbSource.Columns.Add("DebitCount", Type.GetType("System.String"))
      tbSource.Columns.Add("UseCount", Type.GetType("System.String"))
      tbSource.Columns.Add("UsePercent", Type.GetType("System.String"))
      tbSource.Columns.Add("UnUseCount", Type.GetType("System.String"))
      tbSource.Columns.Add("AvPayDay", Type.GetType("System.String"))
      tbSource.Columns.Add("StdPayDay", Type.GetType("System.String"))
      tbSource.Columns.Add("AvUnPayDay", Type.GetType("System.String"))
      tbSource.Columns.Add("Country", Type.GetType("System.String"))
      tbSource.Columns.Add("Port", Type.GetType("System.String"))

      '***„========================================ó≥=============================
      tbSource.Columns.Add("BLCount1Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount1Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCount2Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount2Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCount3Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount3Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCount4Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount4Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCount5Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount5Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCount6Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount6Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCount9Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount9Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCount12Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCount12Mon", Type.GetType("System.String"))
      tbSource.Columns.Add("BLCountAllMon", Type.GetType("System.String"))
      tbSource.Columns.Add("TEUCountAllMon", Type.GetType("System.String"))
      tbSource.Columns.Add("TotalPft", Type.GetType("System.String"))
      tbSource.Columns.Add("TotalPftPerBL", Type.GetType("System.String"))
      tbSource.Columns.Add("TotalPftPerTEU", Type.GetType("System.String"))

      '1.	Get All Cust Credit Info
      strSQL = "SELECT ObjectNo,ObjectNameC,MTObject.ValidFlag,ClassType,AccPayType,EmployeeNameC,DebitCount,0,0,0,0,AccPayDay,CountryNameC,PortNameC " & _
                  "from MTObject,MTEmployee,MTCountry,MTPort Where MTObject.SalesNo*=MTEmployee.EmployeeNo " & _
               "And MTObject.CoutryNo*=MTCountry.CountryNo And MTObject.City*=MTPort.PortNo" & _
               " And (ObjTypeIdx & Power(2,3))!=0"

      ' The *= outer joins keep agents that lack a matching employee, country or port; those
      ' fields come back null.
      strSQL = G_objService.SB_AddSQLString(strSQL, strAttach)
      rs = G_objService.DBConnection.Execute(strSQL)
      Call modXMLGrid.MakeRsToTable(tbSource, rs, "", 0)
      rs.Close()
      Call modXMLGrid.CvttDataTableConst(tbSource, 2, 1)
      Call modXMLGrid.CvttDataTableConst(tbSource, 3, 10200)
      Call modXMLGrid.CvttDataTableConst(tbSource, 4, 25)
      '2.	Get Row One
      For i = 0 To tbSource.Rows.Count - 1
         ' The per-row steps mirror CustomerCreditAnalysis: usage first, then the percentage, the
         ' unused amount and the average settlement days.
         tbSource.Rows(i).Item(7) = GetCreditUse(tbSource.Rows(i).Item(0))

         If G_objService.SB_MyVal(tbSource.Rows(i).Item(6)) > 0 Then
            tbSource.Rows(i).Item(8) = CStr(Math.Round(G_objService.SB_MyVal(tbSource.Rows(i).Item(7) / G_objService.SB_MyVal(tbSource.Rows(i).Item(6)) * 10000)) / 100) & "%"
         End If

         tbSource.Rows(i).Item(9) = Int(G_objService.SB_MyVal(tbSource.Rows(i).Item(6)) - G_objService.SB_MyVal(tbSource.Rows(i).Item(7)))
         tbSource.Rows(i).Item(10) = GetCreditAvergeAccDay(tbSource.Rows(i).Item(0))
      Next i
      ' As in the customer report, totals cover indexes 6, 7 and 9 only.
      Call modXMLGrid.MakeDataTableTotal(tbSource, "6,7,9")

      If lOpType = 0 Then
         blnResult = MakeToXML(oXML, tbSource, False, -1, -1)
      Else 'iF lOpTYpe=1
         blnResult = modXMLPrt.MakeToXMLPrt(oXML, tbSource, 0)
      End If

      AgentCreditAnalysis = blnResult
   End Function

   '∑µªÿ“—”√,Ê€ú€”¶˝£˚...‘ÚúŸ—©
   Private Function GetCreditUse(ByVal strCustomerNo As String) As Integer
      ' Sums the unsettled part (FeeAmount minus FeeOverAmount) of one customer's fees that have
      ' AccountType 0, CreditDebitType 1 and FeeOverFlag not 1. Callers pass a DataRow item, which
      ' is converted to String through late binding under Option Strict Off.
      Dim strSQL As String
      Dim rsTemp As Recordset
      Dim blnResult As Boolean
      strSQL = "Select Sum(FeeAmount-FeeOverAmount) From SvcOrderFee " & _
               "Where SvcOrderFee.AccountType=0 And SvcOrderFee.CreditDebitType=1 And SvcOrderFee.FeeOverFlag!=1 " & _
               "And (SvcOrderFee.FeeObjectNo='" & Replace(strCustomerNo, "'", "''") & "')"

      ' A SUM without GROUP BY returns one row even when no fee matches, and that row's value is
      ' NULL; the EOF branch covers a result with no row at all.
      rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
      If Not rsTemp.EOF Then
         GetCreditUse = G_objService.SB_MyVal(rsTemp.Fields(0).Value)
      Else
         GetCreditUse = 0
      End If
      rsTemp.Close()
   End Function

   Private Function GetCreditAvergeAccDay(ByVal strCustomerNo As String) As Integer
      ' Averages, over one customer's settled fees (FeeOverFlag 1), the days from the bill's
      ' ShippingDate to the fee's FeeOverDate, skipping fees whose FeeOverDate is on or before
      ' 1910-01-01. DateDiff returns an integer, so SQL Server's AVG of it is also an integer and
      ' truncates: gaps of 10 and 11 days average to 10. A customer with no qualifying fees yields
      ' a single NULL row.
      Dim strSQL As String
      Dim rsTemp As Recordset
      Dim blnResult As Boolean
      strSQL = "Select AVG(DateDiff(day,SvcOrderBill.ShippingDate,SvcOrderFee.FeeOverDate)) From SvcOrderFee,SvcOrderBill Where SvcOrderFee.OrderBillID=SvcOrderBill.OrderBillID And SvcOrderFee.FeeOverFlag=1 " & _
               "And SvcOrderFee.FeeOverDate>'1910-01-01' " & _
               "And (SvcOrderFee.FeeObjectNo='" & Replace(strCustomerNo, "'", "''") & "')"

      rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)

      If Not rsTemp.EOF Then
         GetCreditAvergeAccDay = G_objService.SB_MyVal(rsTemp.Fields(0).Value)
      Else
         GetCreditAvergeAccDay = 0
      End If
      ' The recordset is closed on both branches before the function returns.
      rsTemp.Close()
   End Function

End Module
