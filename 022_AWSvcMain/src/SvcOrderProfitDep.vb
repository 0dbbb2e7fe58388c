' Keeps one SvcOrderProfitDep row in memory, a department's share of an order's profit, and writes
' it back with SQL text built here and run through G_objService. A status field records whether
' the row is new, changed or matches the database. Each instance owns a SvcOrderProfit record
' whose key it stores as DepProfitID, and loading and saving carry on to that record. SetService
' must succeed before the load, save or delete paths can reach the database. MakeProfitDep
' rebuilds an order's rows: it spreads each car bill's fees onto its truck bills, deletes the
' order's rows, then inserts one row per fee department.
Option Strict Off
Option Explicit On
Imports CalvoBex
Imports AWSysPrevlige
Imports System.Runtime.CompilerServices

Public Class SvcOrderProfitDep
    Inherits SysBaseCargo
    '通用变量
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failing paths set a short message here and their error handlers then append ErrorToString();
    ''' ErrorMessage returns the result.
    ''' </summary>
    Private strErrorMsg As String

    '对象属性
    Private lOrderProfitDepID As Integer '查询、引用代码
    Private lProfitDepType As Integer
    Private lOrderBillID As Integer
    Private lCarBillID As Integer
    ''' <summary>
    ''' Stored in the table's OrderProfitID column and used as objProfit's key; a value above 0 is
    ''' what makes LoadFromDB and SaveToDB carry on to the profit record.
    ''' </summary>
    Private lDepProfitID As Integer
    ''' <summary>
    ''' MakeProfitDep matches this code against TrkCarBill.DepartmentNo to add the car bill amounts
    ''' for the department.
    ''' </summary>
    Private strProfitDepartmentNo As String '部门代码(文本)
    Private strProfitSectionNo As String '科室编号
    Private dtMakingDate As Date '制作日期
    Private strMakingPersonNo As String '制作人代码
    ''' <summary>
    ''' One profit record per instance, created in the constructor; callers set its amounts through
    ''' Obj_Profit and SaveToDB persists them.
    ''' </summary>
    Private objProfit As SvcOrderProfit

    '加载默认设置
    Public Sub New()
        MyBase.New()
        ' Created before anything else so that SetService can hand it the same service object.
        objProfit = New SvcOrderProfit
        '设置默认的基本信息
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection; on False both G_objService and
    ''' the profit record's service stay as they were.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            objProfit.SetService(G_objService)
            Return True
        Else
            Return False
        End If
    End Function

    '读取对象状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Writes the status directly without going through ChangeObjStatus, so a caller can
            ' force a state, for example Normal, which makes SaveToDB skip this row.
            If (lObjStatus <> Value) Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '取错误信息(只读)
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '属性 (设置)
    '查询、引用主键
    Public Property OrderProfitDepID() As Integer
        Get
            OrderProfitDepID = lOrderProfitDepID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the key does not mark the object changed; the key only picks the row for
            ' LoadFromDB's default and for the Where clause of GetUpdateSQL.
            lOrderProfitDepID = Value
        End Set
    End Property

    '利润部门类别
    Public Property ProfitDepType() As Integer
        Get
            ProfitDepType = lProfitDepType
        End Get
        Set(ByVal Value As Integer)
            ' Only a value that actually differs calls ChangeObjStatus, so assigning the current
            ' value leaves a Normal object Normal and SaveToDB writes no row.
            If lProfitDepType <> Value Then
                lProfitDepType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '订单主键
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '单车单主键
    Public Property CarBillID() As Integer
        Get
            CarBillID = lCarBillID
        End Get
        Set(ByVal Value As Integer)
            If lCarBillID <> Value Then
                lCarBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '利润表（单车利润）主键
    Public Property DepProfitID() As Integer
        Get
            DepProfitID = lDepProfitID
        End Get
        Set(ByVal Value As Integer)
            If lDepProfitID <> Value Then
                lDepProfitID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '部门编号
    Public Property ProfitDepartmentNo() As String
        Get
            ProfitDepartmentNo = strProfitDepartmentNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so replacing one with the other
            ' does not count as a change.
            If strProfitDepartmentNo <> Value Then
                strProfitDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '科室编号
    Public Property ProfitSectionNo() As String
        Get
            ProfitSectionNo = strProfitSectionNo
        End Get
        Set(ByVal Value As String)
            If strProfitSectionNo <> Value Then
                strProfitSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '制作日期
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If (dtMakingDate <> Value) Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '制作人员代码
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only reference to the owned record: the object stays the same, but its amounts can be
    ''' set, as MakeProfitDep does before saving.
    ''' </summary>
    Public ReadOnly Property Obj_Profit() As SvcOrderProfit
        Get
            Obj_Profit = objProfit
        End Get
    End Property

    '从数据库读取记录
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle
        ' A negative or omitted key falls back to the current ID; a new object still holds -1, so
        ' the call returns False without touching data or the error text.
        If lKey < 0 Then lKey = lOrderProfitDepID
        If (lKey < 0) Then
            LoadFromDB = False
            Exit Function
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the fields itself, and the linked profit record is read only
            ' when the row names one (DepProfitID > 0).
            If LoadDataFromDB(lKey) Then
                lOrderProfitDepID = lKey
                LoadFromDB = True
                If lDepProfitID > 0 Then objProfit.LoadFromDB(lDepProfitID)
            Else
                ' A missing row goes through the handler, which clears the object, so a failed
                ' load never leaves values from an earlier row behind.
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' Normal is set only here, after a successful read, because the fields were filled
        ' directly and not through the setters that would mark them Updated.
        lObjStatus = SysConst.SysObjStatusConstants.Status_Normal
        Exit Function

ErrorHandle:
        '清空所有属性,回复到新建状态
        ClearData(False)

        '添加错误信息
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '从数据库中读取记录到新建对象,(不是对自己操作为复制)
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Turns this object into an unsaved copy of a row. For example, an object loaded with ID
        ' 42 and still Normal that calls CopyFromDB() keeps its values, gets ID -1 and status New,
        ' and its next save inserts a second row.
        If lKey < 0 Then lKey = lOrderProfitDepID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If
        If lKey = lOrderProfitDepID And lObjStatus = SysConst.SysObjStatusConstants.Status_Normal Then
            lOrderProfitDepID = -1
            lObjStatus = SysConst.SysObjStatusConstants.Status_New
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lOrderProfitDepID = -1
            lObjStatus = SysConst.SysObjStatusConstants.Status_New
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    '存储到数据库
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandle
        Dim strSQL As String

        '检查连接是否存在
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                '对象尚不存在则插入记录
                Case SysConst.SysObjStatusConstants.Status_New
                    ' The profit record is saved before the insert so that its generated
                    ' OrderProfitID can go into this row. If that save fails, lDepProfitID keeps
                    ' its earlier value, which is -1 after ClearData.
                    If objProfit.SaveToDB(0, -1) Then
                        lDepProfitID = Obj_Profit.OrderProfitID
                    End If
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key; only a value above 0
                    ' is taken as success and moves the object to Normal.
                    lOrderProfitDepID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderProfitDepID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.Status_Normal
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If
                    '对象存在且修改过则更新此纪录
                Case SysConst.SysObjStatusConstants.Status_Updated
                    strSQL = GetUpdateSQL()
                    If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
                        lObjStatus = SysConst.SysObjStatusConstants.Status_Normal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                Case SysConst.SysObjStatusConstants.Status_Normal
                    SaveToDB = True '无需任何动作
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
            ' Runs for every accepted status, including Normal, so amounts changed through
            ' Obj_Profit are saved even when this row itself is unchanged; the result of this call
            ' does not change the return value.
            If lDepProfitID > 0 Then
                objProfit.SaveToDB(0, -1)
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '删除记录
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        On Error GoTo ErrorHandle
        ' The same fallback as LoadFromDB: with no key given, the current ID is used, and a new
        ' object (-1) is refused with a message.
        If lKey < 0 Then lKey = lOrderProfitDepID
        If (lKey < 0) Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False

        '连接数据库(无连接则出错)
        If G_objService.DB_IsConnect Then
            ' Removes only this table's row; objProfit's record stays in its own table.
            strSQL = "Delete From SvcOrderProfitDep Where OrderProfitDepID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.Status_New
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        '初始化数据
        ClearData(False)

        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads one row by primary key and copies every column into the fields through the service's
    ''' conversion helpers; the OrderProfitID column becomes lDepProfitID. No row returns False
    ''' without setting an error message.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandle
        Dim rsTmp As ADODB.Recordset
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From SvcOrderProfitDep Where OrderProfitDepID = " & CStr(lKey), False)
        If rsTmp.EOF Then
            rsTmp.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        LoadDataFromDB = True

        lOrderProfitDepID = G_objService.SB_MyVal(rsTmp.Fields("OrderProfitDepID").Value)
        lProfitDepType = G_objService.SB_MyVal(rsTmp.Fields("ProfitDepType").Value)
        lOrderBillID = G_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value)
        lCarBillID = G_objService.SB_MyVal(rsTmp.Fields("CarBillID").Value)
        lDepProfitID = G_objService.SB_MyVal(rsTmp.Fields("OrderProfitID").Value)
        strProfitDepartmentNo = G_objService.SB_MyTrim(rsTmp.Fields("ProfitDepartmentNo").Value)
        strProfitSectionNo = G_objService.SB_MyTrim(rsTmp.Fields("ProfitSectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
        rsTmp.Close()
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was opened, because the error may occur before or
        ' after the query returns.
        If Not rsTmp Is Nothing AndAlso rsTmp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTmp.Close()
        LoadDataFromDB = False
    End Function

    '获取更新数据库的SQL语句
    Private Function GetUpdateSQL() As String
        ' Writes every column each time, not only the changed ones. Text values go through
        ' SB_FormatSQLString before being quoted, the date is formatted as yyyy-MM-dd HH:mm:ss,
        ' and the row is chosen by the current OrderProfitDepID.
        Dim strSQL As String
        strSQL = "Update SvcOrderProfitDep Set "
        strSQL = strSQL + "ProfitDepType=" + CStr(lProfitDepType) + ","
        strSQL = strSQL + "OrderBillID=" + CStr(lOrderBillID) + ","
        strSQL = strSQL + "CarBillID=" + CStr(lCarBillID) + ","
        strSQL = strSQL + "OrderProfitID=" + CStr(lDepProfitID) + ","
        strSQL = strSQL + "ProfitDepartmentNo='" + G_objService.SB_FormatSQLString(strProfitDepartmentNo) + "',"
        strSQL = strSQL + "ProfitSectionNo='" + G_objService.SB_FormatSQLString(strProfitSectionNo) + "',"
        strSQL = strSQL + "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "MakingPersonNo='" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "'"
        strSQL = strSQL + " Where OrderProfitDepID=" + CStr(lOrderProfitDepID)
        GetUpdateSQL = strSQL
    End Function

    '获取插入数据库的SQL语句
    Private Function GetInsertSQL() As String
        ' The column list and the Values list are built in the same order, eight entries each, and
        ' must stay aligned when a column is added; the key is left to the database.
        Dim strSQL As String
        '新增纪录
        strSQL = "Insert Into SvcOrderProfitDep ("
        '不插入编号,采用自动编号
        strSQL = strSQL & "ProfitDepType,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "CarBillID,"
        strSQL = strSQL & "OrderProfitID,"
        strSQL = strSQL & "ProfitDepartmentNo,"
        strSQL = strSQL & "ProfitSectionNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo"
        strSQL = strSQL & ") Values("

        strSQL = strSQL + CStr(lProfitDepType) + ","
        strSQL = strSQL + CStr(lOrderBillID) + ","
        strSQL = strSQL + CStr(lCarBillID) + ","
        strSQL = strSQL + CStr(lDepProfitID) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strProfitDepartmentNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strProfitSectionNo) + "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "'"

        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '清空所有属性,回复到新建状态
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Restores the new-object state: every ID goes to -1, the type to 0, and the date to a
        ' fixed placeholder. objProfit is not reset here, so its amounts stay until it is replaced
        ' or reloaded.
        lObjStatus = SysConst.SysObjStatusConstants.Status_New
        '对象属性
        lOrderProfitDepID = -1 '查询、引用代码
        lProfitDepType = 0
        lOrderBillID = -1
        lCarBillID = -1
        lDepProfitID = -1
        strProfitDepartmentNo = "" '部门代码(文本)
        strProfitSectionNo = "" '科室编号
        dtMakingDate = CDate("1900-01-01") '制作日期
        strMakingPersonNo = "" '制作人代码

    End Sub

    '设置缺省的数值
    Private Sub SetDefaultNew()

        '清空所有属性,回复到新建状态
        ClearData()

    End Sub
    '改变对象状态
    Private Sub ChangeObjStatus()
        ' Only Normal moves to Updated. A New object stays New so that it is still inserted,
        ' Updated needs no change, and Deleted is left as it is.
        Dim lValue As SysConst.SysObjStatusConstants
        lValue = lObjStatus
        Select Case lValue
            Case SysConst.SysObjStatusConstants.Status_New
            Case SysConst.SysObjStatusConstants.Status_Updated
            Case SysConst.SysObjStatusConstants.Status_Normal
                lObjStatus = SysConst.SysObjStatusConstants.Status_Updated
            Case SysConst.SysObjStatusConstants.Status_Deleted
        End Select
    End Sub

    Public Function MakeProfitDep(ByVal lOBLID As Integer) As Boolean
        Dim strSQL As String
        Dim rsTmp As ADODB.Recordset
        Dim rsTmp2 As ADODB.Recordset
        Dim lCarBillID As Integer
        Dim objDepProfit As SvcOrderProfitDep
        '取当前订单中的车单并分摊费用
        strSQL = "Select TrkCarBill.TrkCarBillID from SvcTruckBill,TrkCarDetail,TrkCarBill Where "
        strSQL = strSQL & " SvcTruckBill.TruckBillID = TrkCarDetail.TruckBillID"
        strSQL = strSQL & " And TrkCarDetail.TrkCarBillID=TrkCarBill.TrkCarBillID And SvcTruckBill.OrderBillID=" & lOBLID
        lCarBillID = 0

        ' Each join row sends its car bill to SubSeperateFeeCarBill. A car bill reached through
        ' several truck bills is handled once per row, and since that method assigns amounts
        ' rather than adding to them, repeat runs give the same values.
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not rsTmp.EOF
            lCarBillID = G_objService.SB_MyVal(rsTmp.Fields("TrkCarBillID").Value)
            If lCarBillID > 0 Then
                SubSeperateFeeCarBill(lCarBillID)
            End If
            rsTmp.MoveNext()
        Loop
        ' The order's rows are deleted before new ones are inserted, so running this again
        ' replaces the department rows instead of adding duplicates.
        strSQL = "Delete SvcOrderProfitDep Where OrderBillID=" & CStr(lOBLID)
        G_objService.DB_ExecUpdateSQL(strSQL, False)

        Dim dblIncomeRMB As Decimal
        Dim dblCostRMB As Decimal

        dblIncomeRMB = 0
        dblCostRMB = 0


        ' A new object, with its own profit record, is made for every department and starts in
        ' status New, so each SaveToDB inserts a new row.
        objDepProfit = New SvcOrderProfitDep
        objDepProfit.SetService(G_objService)
        ' Stays True unless a department's SaveToDB fails; a failure does not stop the loop, so
        ' the other departments are still saved.
        MakeProfitDep = True

        '先开始分解费用到分公司
        strSQL = "Select SvcOrderFee.DepartmentNo" + _
                 ",SUM(CASE CreditDebitType WHEN 1 then TotalFeeAmount END) AS DebitRMB" + _
                 ",SUM(CASE CreditDebitType WHEN 0 then TotalFeeAmount END) AS CreditRMB" + _
                 " From SvcOrderFee Where "
        ' Groups the order's fees by department: CreditDebitType 1 is summed as DebitRMB and used
        ' as income, and type 0 as CreditRMB and used as cost.
        strSQL = strSQL + " SvcOrderFee.OrderBillID=" & lOBLID & " Group By SvcOrderFee.DepartmentNo"
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not rsTmp.EOF
            objDepProfit = New SvcOrderProfitDep
            objDepProfit.SetService(G_objService)
            ' The fresh object is cleared to status New with ID -1, so SaveToDB takes the insert
            ' path and also saves the new profit record first.
            objDepProfit.ClearData()

            '头部分有效数据
            objDepProfit.OrderBillID = lOBLID
            objDepProfit.MakingDate = Now
            objDepProfit.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objDepProfit.ProfitDepType = 0
            objDepProfit.ProfitDepartmentNo = G_objService.SB_MyTrim(rsTmp.Fields("DepartmentNo").Value)

            objDepProfit.Obj_Profit.IncomeRMB = CDec(G_objService.SB_MyVal(rsTmp.Fields("DebitRMB").Value))
            objDepProfit.Obj_Profit.CostRMB = CDec(G_objService.SB_MyVal(rsTmp.Fields("CreditRMB").Value))
            '需要加上那些没有分配到费用项目的部分

            strSQL = "Select SUM(TMSCarIncome) AS TotalCarIncome,SUM(TMSCarCost) AS TotalCarCost From SvcTruckBill,TrkCarDetail,TrkCarBill "
            strSQL = strSQL & " Where SvcTruckBill.TruckBillID = TrkCarDetail.TruckBillID"
            ' Adds the car amounts that SubSeperateFeeCarBill just wrote to truck bills of this
            ' order whose car bill belongs to the department; departments with no fee row on the
            ' order get no row.
            strSQL = strSQL & " And TrkCarDetail.TrkCarBillID=TrkCarBill.TrkCarBillID And SvcTruckBill.OrderBillID=" & lOBLID & " And TrkCarBill.DepartmentNo='" & G_objService.SB_FormatSQLString(objDepProfit.ProfitDepartmentNo) & "'"

            rsTmp2 = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not rsTmp2.EOF Then
                objDepProfit.Obj_Profit.IncomeRMB = objDepProfit.Obj_Profit.IncomeRMB _
                                  + G_objService.SB_MyVal(rsTmp2.Fields("TotalCarIncome").Value)
                objDepProfit.Obj_Profit.CostRMB = objDepProfit.Obj_Profit.CostRMB _
                                  + G_objService.SB_MyVal(rsTmp2.Fields("TotalCarCost").Value)
            End If

            ' For example, fees giving income 1000 and cost 600 plus car amounts of 200 and 150
            ' give income 1200, cost 750 and TotalProfit 450.
            objDepProfit.Obj_Profit.TotalProfit = objDepProfit.Obj_Profit.IncomeRMB - objDepProfit.Obj_Profit.CostRMB
            If Not objDepProfit.SaveToDB() Then MakeProfitDep = False

            rsTmp.MoveNext()
        Loop
    End Function

    Private Function SubSeperateFeeCarBill(ByVal lCarBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rsTmp As ADODB.Recordset
        Dim dblIncomeRMB As Decimal
        Dim dblCostRMB As Decimal

        dblIncomeRMB = 0
        dblCostRMB = 0

        strSQL = "Select SUM(CASE CreditDebitType WHEN 1 then TotalFeeAmount END) AS DebitRMB" + _
                 ",SUM(CASE CreditDebitType WHEN 0 then TotalFeeAmount END) AS CreditRMB" + _
                 " From SvcOrderFee Where "
        ' Totals the fees recorded against this one car bill, income (type 1) and cost (type 0)
        ' separately.
        strSQL = strSQL + " SvcOrderFee.TrkCarBillID=" & lCarBillID
        rsTmp = New ADODB.Recordset
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rsTmp.EOF Then
            dblIncomeRMB = CDec(G_objService.SB_MyVal(rsTmp.Fields("DebitRMB").Value))
            dblCostRMB = CDec(G_objService.SB_MyVal(rsTmp.Fields("CreditRMB").Value))
        End If

        ' With no fee amounts, every truck bill on the car bill has its car income and cost set to
        ' 0, so stale values do not flow into MakeProfitDep's department totals.
        If dblIncomeRMB = 0 And dblCostRMB = 0 Then
            strSQL = "Update SvcTruckBill Set TMSCarIncome=0,TMSCarCost=0 From SvcTruckBill,TrkCarDetail,TrkCarBill Where "
            strSQL = strSQL & " SvcTruckBill.TruckBillID = TrkCarDetail.TruckBillID"
            strSQL = strSQL & " And TrkCarDetail.TrkCarBillID=TrkCarBill.TrkCarBillID And TrkCarBill.TrkCarBillID=" & lCarBillID
            SubSeperateFeeCarBill = G_objService.DB_ExecUpdateSQL(strSQL, False)
        Else
            Dim lWeightCount As Decimal
            lWeightCount = 0
            strSQL = "Select TrkCarBill.TrkCarBillID,TrkCarBill.DepartmentNo,SvcTruckBill.TruckBillID,FeeWeightCount,TrkTransType from SvcTruckBill,TrkCarDetail,TrkCarBill Where "
            strSQL = strSQL & " SvcTruckBill.TruckBillID = TrkCarDetail.TruckBillID"
            strSQL = strSQL & " And TrkCarDetail.TrkCarBillID=TrkCarBill.TrkCarBillID And TrkCarBill.TrkCarBillID=" & lCarBillID
            ' A static cursor makes RecordCount available and allows the MoveFirst used for the
            ' second pass below.
            G_objService.DB_GetRecordSet(rsTmp, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
            ' A single truck bill on the car bill receives the full income and cost.
            If rsTmp.RecordCount = 1 Then
                strSQL = "Update SvcTruckBill Set TMSCarIncome=" & CStr(dblIncomeRMB) & _
                         ",TMSCarCost=" & CStr(dblCostRMB) & " From SvcTruckBill Where SvcTruckBill.TruckBillID=" & rsTmp.Fields("TruckBillID").Value
                SubSeperateFeeCarBill = G_objService.DB_ExecUpdateSQL(strSQL, False)
            Else
                '如果有多个订单要根据订单的重量来定
                Do While Not rsTmp.EOF
                    ' First pass: adds up FeeWeightCount over all truck bills on the car bill to
                    ' get the divisor for the shares.
                    lWeightCount = lWeightCount + G_objService.SB_MyVal(rsTmp.Fields("FeeWeightCount").Value)
                    rsTmp.MoveNext()
                Loop

                If lWeightCount > 0 Then
                    rsTmp.MoveFirst()
                    Do While Not rsTmp.EOF
                        ' Each truck bill gets the amounts times its weight share. For example,
                        ' income 900 with weights 2 and 1 gives 600 and 300.
                        strSQL = "Update SvcTruckBill Set TMSCarIncome=" & CStr(CDbl(dblIncomeRMB) * (G_objService.SB_MyVal(rsTmp.Fields("FeeWeightCount").Value) / lWeightCount)) & _
                                 ",TMSCarCost=" & CStr(CDbl(dblCostRMB) * (G_objService.SB_MyVal(rsTmp.Fields("FeeWeightCount").Value) / lWeightCount)) & " From SvcTruckBill Where SvcTruckBill.TruckBillID=" & rsTmp.Fields("TruckBillID").Value
                        G_objService.DB_ExecUpdateSQL(strSQL, False)
                        rsTmp.MoveNext()
                    Loop
                    ' The weighted path returns True whatever the individual updates returned.
                    SubSeperateFeeCarBill = True
                ElseIf rsTmp.RecordCount > 0 Then
                    rsTmp.MoveFirst()
                    ' When the weights add up to 0, the first truck bill receives the full amounts
                    ' and the rest keep their earlier values; with no rows at all, nothing is
                    ' written and the function returns its default False.
                    strSQL = "Update SvcTruckBill Set TMSCarIncome=" & CStr(dblIncomeRMB) & _
                                                        ",TMSCarCost=" & CStr(dblCostRMB) & " From SvcTruckBill Where SvcTruckBill.TruckBillID=" & rsTmp.Fields("TruckBillID").Value
                    SubSeperateFeeCarBill = G_objService.DB_ExecUpdateSQL(strSQL, False)

                End If

            End If
        End If
    End Function

    Private Function SubGetCarBillFee(ByVal lOBLID As Integer) As String

    End Function
End Class
