' Holds one row of the SvcOrderProfitMonth table in memory and keeps it in step with a linked
' SvcOrderProfit record, whose key is stored in MonthProfitID. SetService must run first, since
' every database call goes through G_objService and the linked object needs the same service.
' Property setters move a loaded object from Original to Modify, and SaveToDB chooses insert,
' update or nothing from that status, while LoadFromDB, CopyFromDB, Delete and ClearData reset it.
' The batch methods MakeOrderBillOver and MakeProfitMonth close accounts and order bills for a
' period of at most 31 days, then write one monthly profit row per order bill from the closed
' accounts' totals.
Imports ADODB
Imports CalvoBex.SysConst

Public Class SvcOrderProfitMonth
	Inherits CalvoBex.SysBaseCargo
	'************************************************
	'SvcOrderProfitMonth.cls
	'建立时间:2005-5-9
	'************************************************
	Private lObjStatus As SysObjStatusConstants 
	''' <summary>
	''' Failure paths append ErrorToString() to this text, and it is only replaced where a method
	''' first assigns a fixed message, so a failure without one keeps earlier text in front.
	''' </summary>
	Private strErrorMsg As String
	
	'成员变量
	Private lOrderProfitMonthID As Integer
	Private lOrderBillID As Integer
	Private dtProfitDate As Date
	Private cMonProfit As Decimal
	Private strMonNote As String
	Private strMakingPersonNo As String
	Private dtMakingDate As Date
	Private cMonOldProfit As Decimal
	Private cIncomeRMB As Decimal
	Private cCostRMB As Decimal
	Private cIncomeUSD As Decimal
	Private cCostUSD As Decimal
	Private cUSDExchangeRate As Decimal
	Private strInvoiceCode As String
	''' <summary>
	''' Key of the linked SvcOrderProfit row held in objProfit; LoadFromDB and Delete only touch
	''' that table when this is above zero.
	''' </summary>
	Private lMonthProfitID As Integer
	
	''' <summary>
	''' Linked profit record; it only gets a service through SetService, and LoadFromDB replaces it
	''' when no link is stored.
	''' </summary>
	Private objProfit As New SvcOrderProfit
	
	Public Sub New() 
		MyBase.New()
		' Starting from ClearData leaves a new object in the New_ state with key -1, so its first
		' save inserts.
		SetDefaultNew()
	End Sub
	
	'设置
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		' When the service is not connected nothing is stored, G_objService keeps its old value
		' and the caller gets False.
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			objProfit.SetService(G_objService)
			Return True
		Else
			Return False
		End If
	End Function
	'object initial status
	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysObjStatusConstants)
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property
	'define the errmessage
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	'此处添加属性和方法来定义您的类
	Public Property OrderProfitMonthID() As Integer
		Get 
			OrderProfitMonthID = lOrderProfitMonthID
		End Get
		
		Set(ByVal Value As Integer)
			' Setting the key does not change the status, so this alone never turns an update into
			' an insert or back; LoadFromDB and CopyFromDB do that.
			lOrderProfitMonthID = Value
		End Set
         
	End Property
	Public Property OrderBillID() As Integer
		Get 
			OrderBillID = lOrderBillID
		End Get
		
		Set(ByVal Value As Integer)
			' Every data setter below follows this pattern: only a real change calls
			' ChangeObjStatus, so assigning the same value to a loaded object keeps it Original
			' and SaveToDB skips the update.
			If lOrderBillID <> Value Then
				lOrderBillID = Value
				ChangeObjStatus
			End If
		End Set
         
	End Property
	Public Property ProfitDate() As Date
		Get 
			ProfitDate = dtProfitDate
		End Get
		
		Set(ByVal Value As Date)
			If dtProfitDate <> Value Then
				dtProfitDate = Value
				ChangeObjStatus
			End If
		End Set
         
	End Property
	Public Property MonProfit() As Decimal
		Get 
			MonProfit = cMonProfit
		End Get
		
		Set(ByVal Value As Decimal)
			If cMonProfit <> Value Then
				cMonProfit = Value
				ChangeObjStatus
			End If
		End Set
         
	End Property
	Public Property MonNote() As String
		Get 
			MonNote = strMonNote
		End Get
		
		Set(ByVal Value As String)
			If strMonNote <> Value Then
				strMonNote = Value
				ChangeObjStatus
			End If
		End Set
         
	End Property
	Public Property MakingPersonNo() As String
		Get 
			MakingPersonNo = strMakingPersonNo
		End Get
		
		Set(ByVal Value As String)
			If strMakingPersonNo <> Value Then
				strMakingPersonNo = Value
				ChangeObjStatus
			End If
		End Set
         
	End Property
	Public Property MakingDate() As Date
		Get 
			MakingDate = dtMakingDate
		End Get
		
		Set(ByVal Value As Date)
			If dtMakingDate <> Value Then
				dtMakingDate = Value
				ChangeObjStatus
			End If
		End Set
         
	End Property
	Public Property MonOldProfit() As Decimal
		Get 
			MonOldProfit = cMonOldProfit
		End Get
		
		Set(ByVal Value As Decimal)
			If cMonOldProfit <> Value Then
				cMonOldProfit = Value
				ChangeObjStatus
			End If
		End Set
         
	End Property
	Public Property IncomeRMB() As Decimal
		Get 
			IncomeRMB = cIncomeRMB
		End Get
		
		Set(ByVal Value As Decimal)
			If cIncomeRMB <> Value Then
				cIncomeRMB = Value
				ChangeObjStatus
			End If
		End Set
         
	End Property
	Public Property CostRMB() As Decimal
		Get 
			CostRMB = cCostRMB
		End Get
		
		Set(ByVal Value As Decimal)
			If cCostRMB <> Value Then
				cCostRMB = Value
				ChangeObjStatus
			End If
		End Set
         
	End Property
	Public Property IncomeUSD() As Decimal
		Get 
			IncomeUSD = cIncomeUSD
		End Get
		
		Set(ByVal Value As Decimal)
			If cIncomeUSD <> Value Then
				cIncomeUSD = Value
				ChangeObjStatus
			End If
		End Set
         
	End Property
	Public Property CostUSD() As Decimal
		Get 
			CostUSD = cCostUSD
		End Get
		
		Set(ByVal Value As Decimal)
			If cCostUSD <> Value Then
				cCostUSD = Value
				ChangeObjStatus
			End If
		End Set
         
	End Property
	Public Property USDExchangeRate() As Decimal
		Get 
			USDExchangeRate = cUSDExchangeRate
		End Get
		
		Set(ByVal Value As Decimal)
			If cUSDExchangeRate <> Value Then
				cUSDExchangeRate = Value
				ChangeObjStatus
			End If
		End Set
         
	End Property
	Public Property InvoiceCode() As String
		Get 
			InvoiceCode = strInvoiceCode
		End Get
		
		Set(ByVal Value As String)
			If strInvoiceCode <> Value Then
				strInvoiceCode = Value
				ChangeObjStatus
			End If
		End Set
         
	End Property
	Public Property MonthProfitID() As Integer
		Get 
			MonthProfitID = lMonthProfitID
		End Get
		
		Set(ByVal Value As Integer)
			If lMonthProfitID <> Value Then
				lMonthProfitID = Value
				ChangeObjStatus
			End If
		End Set
         
	End Property
	''' <summary>
	''' Gives callers the linked record itself, so edits made to it are written when this object's
	''' SaveToDB runs.
	''' </summary>
	Public ReadOnly Property Obj_Profit() As SvcOrderProfit
		Get 
			Obj_Profit = objProfit
		End Get
	End Property
	'object begin from database
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		' With no argument the current key is reused; after ClearData that key is -1, so the call
		' returns False at once, with no query and no new message.
		If lKey < 0 Then lKey = lOrderProfitMonthID
		If lKey < 0 Then Return False
		
		LoadFromDB = False
		If G_objService.DB_IsConnect Then
			' LoadDataFromDB fills the columns but not the key or the status, which are set here
			' only after a row was found.
			If LoadDataFromDB(lKey) Then
				lOrderProfitMonthID = lKey
				LoadFromDB = True
				' A stored link reloads the linked profit; without one, a fresh SvcOrderProfit
				' with the same service replaces the old one, so no figures from an earlier row
				' stay attached.
				If lMonthProfitID >0 Then
					objProfit.LoadFromDB(lMonthProfitID)
				Else
					objProfit = New SvcOrderProfit
					objProfit.SetService(G_objService)
				End If
			Else
				' A missing row is treated as a failure and takes the same cleanup path.
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		
		lObjStatus = SysObjStatusConstants.Original
		Exit Function
L1:
		' Failure resets every field to its default and sets New_, so a later SaveToDB would
		' insert rather than update.
		ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function
	'copy from Database
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		If lKey < 0 Then lKey = lOrderProfitMonthID
		If lKey < 0 Then Return False
		' An unchanged object already holding this key needs no reload: dropping the key and
		' setting New_ is enough for the next SaveToDB to insert a copy.
		If lKey = lOrderProfitMonthID And lObjStatus = SysObjStatusConstants.Original Then
			lOrderProfitMonthID = -1
			lObjStatus = SysObjStatusConstants.New_
			Return True
		End If
		' Otherwise the row is loaded first; MonthProfitID and the linked object are kept, and the
		' New_ save path writes the linked profit before inserting.
		If LoadFromDB(lKey) Then
			lOrderProfitMonthID = -1
			lObjStatus = SysObjStatusConstants.New_
			Return True
		Else
			Return False
		End If
	End Function
	'save object to Database
	Public Function SaveToDB() As Boolean
		On Error GoTo L1
		If G_objService.DB_IsConnect Then
			Dim strSQL As String
			Select Case lObjStatus
				Case SysObjStatusConstants.New_
					'如果没有保存利润则需要保存利润表
					If objProfit.SaveToDB(0, -1) Then
						lMonthProfitID = Obj_Profit.OrderProfitID
					Else
						strErrorMsg = "保存利润数据错误!"
						GoTo L1
					End If
					strSQL = GetInsertSQL
					' DB_GetInsertID runs the insert and returns the new key; only a value above
					' zero counts as success.
					lOrderProfitMonthID = G_objService.DB_GetInsertID(strSQL, False)
					If lOrderProfitMonthID > 0 Then
						lObjStatus = SysObjStatusConstants.Original
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L1
					End If
				Case SysObjStatusConstants.Modify
					strSQL = GetUpdateSQL
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysObjStatusConstants.Original
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L1
					End If
				Case SysObjStatusConstants.Original
					SaveToDB = True
				' Copy and any other status are rejected here.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L1
			End Select
			' After the row is written, a linked profit is saved once more, so changes made
			' through Obj_Profit on a Modify or Original object also reach its table.
			If lMonthProfitID > 0 Then objProfit.SaveToDB(0, -1)
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		Exit Function
L1:
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
	End Function
	'delete object from database
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		Dim strSQL As String = ""
		On Error GoTo L1
		' With no argument the current key is used; -1 stops here with a message and no query.
		If lKey < 0 Then lKey = lOrderProfitMonthID
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		Delete = False
		If G_objService.DB_IsConnect Then
			' The row is read first only to learn MonthProfitID; if no row is found, Delete
			' returns False with no message and still clears the object.
			If (LoadDataFromDB(lKey)) Then
				If lMonthProfitID > 0 Then
					' Both deletes go in one batch separated by a line break, the linked profit
					' first; with no link only the month row is deleted.
					strSQL = "Delete From SvcOrderProfit Where OrderProfitID= " & lMonthProfitID & vbCrLf
				End If
				strSQL &= "Delete From SvcOrderProfitMonth Where OrderProfitMonthID= " & lKey
				If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
					lObjStatus = SysObjStatusConstants.New_
					Delete = True
				Else
					strErrorMsg = "删除数据错误!"
					GoTo L1
				End If
				Delete = True
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		' Reached on success and when the row was missing; either way the object ends in the New_
		' defaults.
		ClearData()
		Exit Function
L1:
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function
	'Load Data From DB By Key
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		' Reads one row by key into the fields and returns False for no row or any error, closing
		' the recordset in both cases.
		On Error GoTo L0
		Dim rsTmp As ADODB.Recordset
		Dim strSQL As String = "Select * From SvcOrderProfitMonth Where OrderProfitMonthID = " & lKey
		rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
		If rsTmp.EOF Then
			rsTmp.Close()
			LoadDataFromDB = False
			Exit Function
		End If
		LoadDataFromDB = True
		lOrderBillID = G_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value)
		dtProfitDate = G_objService.DB_MyDate(rsTmp.Fields("ProfitDate").Value)
		cMonProfit = G_objService.SB_MyVal(rsTmp.Fields("MonProfit").Value)
		strMonNote = G_objService.SB_MyTrim(rsTmp.Fields("MonNote").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
		dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
		cMonOldProfit = G_objService.SB_MyVal(rsTmp.Fields("MonOldProfit").Value)
		cIncomeRMB = G_objService.SB_MyVal(rsTmp.Fields("IncomeRMB").Value)
		cCostRMB = G_objService.SB_MyVal(rsTmp.Fields("CostRMB").Value)
		cIncomeUSD = G_objService.SB_MyVal(rsTmp.Fields("IncomeUSD").Value)
		cCostUSD = G_objService.SB_MyVal(rsTmp.Fields("CostUSD").Value)
		cUSDExchangeRate = G_objService.SB_MyVal(rsTmp.Fields("USDExchangeRate").Value)
		strInvoiceCode = G_objService.SB_MyTrim(rsTmp.Fields("InvoiceCode").Value)
		lMonthProfitID = G_objService.SB_MyVal(rsTmp.Fields("MonthProfitID").Value)
		rsTmp.Close()
		Exit Function
L0:
		strErrorMsg = strErrorMsg & ErrorToString()
		' The recordset is closed here only if it exists and is open, since the error may come
		' from the query itself.
		If Not rsTmp Is Nothing AndAlso rsTmp.State <> ObjectStateEnum.adStateClosed Then rsTmp.Close()
		LoadDataFromDB = False
	End Function
	'Make Update SQL String
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		' Dates are written as quoted text in yyyy-MM-dd HH:mm:ss, strings go through
		' SB_FormatSQLString and numbers are joined as they convert to text; the key appears only
		' in the Where clause.
		strSQL = "Update SvcOrderProfitMonth Set "
		strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
		strSQL = strSQL & "ProfitDate='" & Format(dtProfitDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MonProfit=" & cMonProfit & ","
		strSQL = strSQL & "MonNote='" & G_objService.SB_FormatSQLString(strMonNote) & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MonOldProfit=" & cMonOldProfit & ","
		strSQL = strSQL & "IncomeRMB=" & cIncomeRMB & ","
		strSQL = strSQL & "CostRMB=" & cCostRMB & ","
		strSQL = strSQL & "IncomeUSD=" & cIncomeUSD & ","
		strSQL = strSQL & "CostUSD=" & cCostUSD & ","
		strSQL = strSQL & "USDExchangeRate=" & cUSDExchangeRate & ","
		strSQL = strSQL & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
		strSQL = strSQL & "MonthProfitID=" & lMonthProfitID & ""
		strSQL = strSQL & " Where OrderProfitMonthID=" & lOrderProfitMonthID
		GetUpdateSQL = strSQL
	End Function
	'Make Insert INTO SQL String
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		' The column list and the Values list must stay in the same order; OrderProfitMonthID is
		' left out because the database assigns it and DB_GetInsertID returns it.
		strSQL = "Insert Into SvcOrderProfitMonth ("
		strSQL = strSQL & "OrderBillID,"
		strSQL = strSQL & "ProfitDate,"
		strSQL = strSQL & "MonProfit,"
		strSQL = strSQL & "MonNote,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "MonOldProfit,"
		strSQL = strSQL & "IncomeRMB,"
		strSQL = strSQL & "CostRMB,"
		strSQL = strSQL & "IncomeUSD," 
		strSQL = strSQL & "CostUSD,"
		strSQL = strSQL & "USDExchangeRate,"
		strSQL = strSQL & "InvoiceCode,"
		strSQL = strSQL & "MonthProfitID"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & lOrderBillID & ","
		strSQL = strSQL & "'" & Format(dtProfitDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & cMonProfit & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMonNote) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & cMonOldProfit & ","
		strSQL = strSQL & cIncomeRMB & ","
		strSQL = strSQL & cCostRMB & ","
		strSQL = strSQL & cIncomeUSD & ","
		strSQL = strSQL & cCostUSD & ","
		strSQL = strSQL & cUSDExchangeRate & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
		strSQL = strSQL & lMonthProfitID & ""
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function
	'***************************************
	'rebuild datamember
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		' Resets only this row's fields; the linked objProfit stays as it was, which is why
		' MakeProfitMonth replaces it right after calling this. The 1900 dates fall before the
		' cutoff that the batch methods check.
		lObjStatus = SysObjStatusConstants.New_
		lOrderProfitMonthID = -1
		lOrderBillID = -1
		dtProfitDate = CDate("1900-01-01")
		cMonProfit = 0
		strMonNote = ""
		strMakingPersonNo = ""
		dtMakingDate = CDate("1900-01-01")
		cMonOldProfit = 0
		cIncomeRMB = 0
		cCostRMB = 0
		cIncomeUSD = 0
		cCostUSD = 0
		cUSDExchangeRate = 0
		strInvoiceCode = ""
		lMonthProfitID = -1
	End Sub
	'rebuild datamember to default new
	Private Sub SetDefaultNew()
		ClearData()
	End Sub
	
	'when datamember changed, modify the status
	Private Sub ChangeObjStatus()
		' Only Original moves to Modify; a New_ object stays New_ so edits before the first save
		' still insert, and Modify or Copy stay as they are.
		Select Case lObjStatus
			Case SysObjStatusConstants.New_				  '新增
			Case SysObjStatusConstants.Modify			  '更新
			Case SysObjStatusConstants.Original			  '正常
				lObjStatus = SysObjStatusConstants.Modify '修改，只实现了一级Undo的功能
			Case SysObjStatusConstants.Copy               '拷贝
		End Select
	End Sub
	'Make OrderBill Has been all over
    Public Function MakeOrderBillOver(ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal strDepartmentNo As String, ByVal strAttSQL As String) As Boolean
        Dim iDays As Integer
        Dim objAcc As SvcAccount
        Dim objOBL As SvcOrderBill
        Dim rsTmp As Recordset
        Dim strSQL As String
        ' Both dates must be on or after the 1910 cutoff and the end may not come before the
        ' start; ClearData's 1900 defaults fail this check.
        If DateDiff(DateInterval.Day, CDate("1910-01-01"), dtFromDate) < 0 Or DateDiff(DateInterval.Day, CDate("1910-01-01"), dtToDate) < 0 Or DateDiff(DateInterval.Day, dtFromDate, dtToDate) < 0 Then
            strErrorMsg = "请检查开始日期和结束日期不能为空并且输入正确!"
            Return False
        End If
        ' The range counts both ends: the 1st to the 31st of a month gives 31 and passes, while
        ' one more day gives 32 and is refused.
        iDays = DateDiff(DateInterval.Day, dtFromDate, dtToDate) + 1
        If iDays > 31 Then
            strErrorMsg = "结转周期不能超过一个月!"
            Return False
        End If
        '先处理所有已经打印过的
        '未处于帐务结算完成状态
        objAcc = New SvcAccount
        objAcc.SetService(G_objService)
        ' First pass: on bills whose OverFlag is already above zero, each account with a non-zero
        ' AccountType, FinCloseFlag 0 and a MakingDate before the day after dtToDate, that is up
        ' to the end of dtToDate, is closed as of dtToDate.
        strSQL = "Select SvcAccount.AccountID From SvcAccount,SvcOrderBill "
        strSQL = strSQL & " Where SvcAccount.OrderBillID=SvcOrderBill.OrderBillID and SvcAccount.AccountID>0 And SvcOrderBill.OverFlag>0 And SvcAccount.AccountType!=0"
        ' strAttSQL is appended as it is, so it must be empty or begin with And.
        strSQL = strSQL & " And SvcAccount.FinCloseFlag=0 And SvcAccount.MakingDate<'" & Format(DateAdd(DateInterval.Day, 1, dtToDate), "yyyy-MM-dd") & "' " & strAttSQL
        If strDepartmentNo.Length > 0 Then strSQL = strSQL & " And SvcOrderBill.DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "'"
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not rsTmp.EOF
            Call objAcc.MakeAccFinClose(rsTmp.Fields("AccountID").Value, dtToDate)
            rsTmp.MoveNext()
        Loop
        '完成所有已经打印完所有账务的结转
        objOBL = New SvcOrderBill
        objOBL.SetService(G_objService)
        ' Second pass: bills with OverFlag 0 that have type-0 accounts printed within the range,
        ' one row per bill with its latest PrintDate; the 23:59:59 upper bound makes the whole
        ' last day count.
        strSQL = "Select SvcAccount.OrderBillID,Max(PrintDate) AS MaxPrintDate from SvcAccount,SvcOrderBill "
        strSQL = strSQL & " Where SvcAccount.OrderBillID=SvcOrderBill.OrderBillID and SvcAccount.AccountID>0 And SvcOrderBill.OverFlag=0 And SvcAccount.AccountType=0"
        strSQL = strSQL & " And SvcAccount.PrintDate>='" & Format(dtFromDate, "yyyy-MM-dd") & "' And SvcAccount.PrintDate<='" & Format(dtToDate, "yyyy-MM-dd 23:59:59") & "' " & strAttSQL
        If strDepartmentNo.Length > 0 Then strSQL = strSQL & " And SvcOrderBill.DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "'"
        strSQL = strSQL & " Group By SvcAccount.OrderBillID"
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not rsTmp.EOF
            ' Each such bill goes to OverOBL with its latest print date, then its own open
            ' non-zero-type accounts are closed; the first pass does not reach these because it
            ' only selects bills with OverFlag above zero.
            objOBL.OverOBL(2, 1, rsTmp.Fields("OrderBillID").Value, G_objService.GetShowDate(rsTmp.Fields("MaxPrintDate").Value))
            'Make AccFinClose
            Call SubMakeOBLAccFinClose(rsTmp.Fields("OrderBillID").Value, dtToDate)
            rsTmp.MoveNext()
        Loop
        Return True
    End Function
    ''' <summary>
    ''' Same account filter as the first pass of MakeOrderBillOver, limited to one bill and without
    ''' the OverFlag, department or strAttSQL conditions.
    ''' </summary>
    Private Sub SubMakeOBLAccFinClose(ByVal lOBLID As Integer, ByVal dtToDate As Date)
        Dim objAcc As SvcAccount
        Dim rsTmp As Recordset
        Dim strSQL As String
        objAcc = New SvcAccount
        objAcc.SetService(G_objService)
        strSQL = "Select SvcAccount.AccountID From SvcAccount,SvcOrderBill "
        strSQL = strSQL & " Where SvcAccount.OrderBillID=SvcOrderBill.OrderBillID and SvcAccount.AccountID>0 And SvcAccount.AccountType!=0"
        strSQL = strSQL & " And SvcAccount.FinCloseFlag=0 And SvcAccount.MakingDate<'" & Format(DateAdd(DateInterval.Day, 1, dtToDate), "yyyy-MM-dd") & "' "
        strSQL = strSQL & " And (SvcAccount.OrderBillID=" & lOBLID & ")"
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not rsTmp.EOF
            Call objAcc.MakeAccFinClose(rsTmp.Fields("AccountID").Value, dtToDate)
            rsTmp.MoveNext()
        Loop
    End Sub
    Public Function MakeProfitMonth(ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal strDepartmentNo As String, ByVal strAttSQL As String) As Boolean
        Dim iDays As Integer
        Dim objProfit As SvcOrderProfitMonth
        Dim rsTmp As Recordset
        Dim strSQL As String
        Dim iProfitID As Integer
        ' Same date checks as MakeOrderBillOver: the cutoff, the order of the dates and at most 31
        ' days counting both ends.
        If DateDiff(DateInterval.Day, CDate("1910-01-01"), dtFromDate) < 0 Or DateDiff(DateInterval.Day, CDate("1910-01-01"), dtToDate) < 0 Or DateDiff(DateInterval.Day, dtFromDate, dtToDate) < 0 Then
            strErrorMsg = "请检查开始日期和结束日期不能为空并且输入正确!"
            Return False
        End If
        iDays = DateDiff(DateInterval.Day, dtFromDate, dtToDate) + 1
        If iDays > 31 Then
            strErrorMsg = "结转周期不能超过一个月!"
            Return False
        End If
        ' Per order bill, sums TotalFeeAmount of the accounts closed within the range, split by
        ' CurrencyType 0, 1 and 3 under the RMB, USD and EUR aliases and by CreditDebitType, 1 as
        ' Debit and 0 as Credit, plus the latest FinCloseDate.
        strSQL = "Select SvcAccount.OrderBillID,SUM(CASE CurrencyType WHEN 0 THEN CASE CreditDebitType WHEN 1 then TotalFeeAmount END END) AS DebitRMB,SUM(CASE CurrencyType WHEN 0 THEN CASE CreditDebitType WHEN 0 then TotalFeeAmount END END) AS CreditRMB,SUM(CASE CurrencyType WHEN 1 THEN CASE CreditDebitType WHEN 1 then TotalFeeAmount END END) AS DebitUSD,SUM(CASE CurrencyType WHEN 1 THEN CASE CreditDebitType WHEN 0 then TotalFeeAmount END END) AS CreditUSD,SUM(CASE CurrencyType WHEN 3 THEN CASE CreditDebitType WHEN 1 then TotalFeeAmount END END) AS DebitEUR,SUM(CASE CurrencyType WHEN 3 THEN CASE CreditDebitType WHEN 0 then TotalFeeAmount END END) AS CreditEUR,Max(FinCloseDate) AS MaxCloseDate "
        strSQL = strSQL & " From SvcAccount,SvcOrderBill Where SvcAccount.OrderBillID=SvcOrderBill.OrderBillID And SvcAccount.FinCloseFlag>0"
        strSQL = strSQL & " And FinCloseDate>='" & Format(dtFromDate, "yyyy-MM-dd") & "' And FinCloseDate<='" & Format(dtToDate, "yyyy-MM-dd 23:59:59") & "' " & strAttSQL
        If strDepartmentNo.Length > 0 Then strSQL = strSQL & " And SvcOrderBill.DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "'"
        strSQL = strSQL & " Group By SvcAccount.OrderBillID"
        ' One instance is reused for every bill, so each pass must either load a row or clear all
        ' fields and replace the linked record.
        objProfit = New SvcOrderProfitMonth
        objProfit.SetService(G_objService)
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not rsTmp.EOF
            ' An existing row for this bill in the range is updated rather than a second one
            ' inserted, so running the same period again refreshes its figures.
            iProfitID = SubGetOrderProfitMonthID(G_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value), dtFromDate, dtToDate)
            If iProfitID > 0 Then
                If Not objProfit.LoadFromDB(iProfitID) Then
                    strErrorMsg = objProfit.ErrorMessage
                    Return False
                End If
            Else
                objProfit.ClearData()
                ' ClearData keeps the old linked record, so a new one is made here; otherwise the
                ' previous bill's profit record would be saved again for this one.
                objProfit.objProfit = New SvcOrderProfit
                objProfit.objProfit.SetService(G_objService)
                objProfit.OrderBillID = G_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value)
                ' For a new row ProfitDate is the bill's latest close date; a loaded row keeps its
                ' stored date, and the rate lookups below use it.
                objProfit.ProfitDate = G_objService.DB_MyDate(rsTmp.Fields("MaxCloseDate").Value)
                objProfit.MakingDate = Now
                objProfit.MakingPersonNo = G_objService.LG_GetParaStr(101)
            End If
            ' Debit totals become income and credit totals become cost.
            objProfit.IncomeRMB = G_objService.SB_MyVal(rsTmp.Fields("DebitRMB").Value)
            objProfit.CostRMB = G_objService.SB_MyVal(rsTmp.Fields("CreditRMB").Value)
            objProfit.IncomeUSD = G_objService.SB_MyVal(rsTmp.Fields("DebitUSD").Value)
            objProfit.CostUSD = G_objService.SB_MyVal(rsTmp.Fields("CreditUSD").Value)
            ' The extra filter limits the rate lookup to entries with ExchDate on or before
            ' ProfitDate.
            objProfit.USDExchangeRate = G_objService.SV_GetDefTsExchRate(1, 0, " And ExchDate<='" & Format(objProfit.ProfitDate, "yyyy-MM-dd") & "'")
            ' Example: RMB income 1000 and cost 400, plus USD income 200 and cost 50 at rate 7,
            ' gives 600 + 150 × 7 = 1650.
            objProfit.cMonProfit = objProfit.IncomeRMB - objProfit.CostRMB + (objProfit.IncomeUSD - objProfit.CostUSD) * objProfit.USDExchangeRate
            '赋值明细信息
            objProfit.objProfit.IncomeRMB = G_objService.SB_MyVal(rsTmp.Fields("DebitRMB").Value)
            objProfit.objProfit.CostRMB = G_objService.SB_MyVal(rsTmp.Fields("CreditRMB").Value)
            objProfit.objProfit.IncomeUSD = G_objService.SB_MyVal(rsTmp.Fields("DebitUSD").Value)
            objProfit.objProfit.CostUSD = G_objService.SB_MyVal(rsTmp.Fields("CreditUSD").Value)
            objProfit.objProfit.USDExchangeRate = G_objService.SV_GetDefTsExchRate(1, 0, " And ExchDate<='" & Format(objProfit.ProfitDate, "yyyy-MM-dd") & "'")
            objProfit.objProfit.IncomeEUR = G_objService.SB_MyVal(rsTmp.Fields("DebitEUR").Value)
            objProfit.objProfit.CostEUR = G_objService.SB_MyVal(rsTmp.Fields("CreditEUR").Value)
            objProfit.objProfit.EURExchangeRate = G_objService.SV_GetDefTsExchRate(3, 0, " And ExchDate<='" & Format(objProfit.ProfitDate, "yyyy-MM-dd") & "'")
            ' EUR is added on top: income 100 and cost 20 at rate 8 add 80 × 8 = 640, so the
            ' example total becomes 2290.
            objProfit.cMonProfit = objProfit.cMonProfit + (objProfit.objProfit.IncomeEUR - objProfit.objProfit.CostEUR) * objProfit.objProfit.EURExchangeRate
            ' The first failed load or save ends the run with that error, and bills already saved
            ' stay saved.
            If Not objProfit.SaveToDB() Then
                strErrorMsg = objProfit.ErrorMessage
                Return False
            End If
            rsTmp.MoveNext()
        Loop
        Return True
    End Function
    Private Function SubGetOrderProfitMonthID(ByVal lOBLID As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date) As Integer
        Dim rsTmp As Recordset
        Dim strSQL As String
        ' Matches the bill's rows whose ProfitDate lies in the range up to 23:59:59 of the last
        ' day; if several match, the first one returned is used, and -1 means none.
        strSQL = "Select OrderProfitMonthID From SvcOrderProfitMonth Where (OrderBillID=" & lOBLID & ") And ProfitDate>='" & Format(dtFromDate, "yyyy-MM-dd") & "' And ProfitDate<='" & Format(dtToDate, "yyyy-MM-dd 23:59:59") & "'"
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsTmp.EOF = False Then
            Return G_objService.SB_MyVal(rsTmp.Fields("OrderProfitMonthID").Value)
        Else
            Return -1
        End If
    End Function
End Class
