' Maps one row of the BCOrder table onto an in-memory object and turns that order into a batch of
' detail barcodes. The property setters, ChangeObjStatus and SaveToDB share lObjStatus as a small
' state machine. A new object is inserted, an edit of a loaded object moves it to Changed so the
' next save issues an UPDATE, and an unchanged loaded object saves as a no-op. LoadFromDB,
' CopyFromDB and Delete all treat an ID of -1 as "no record". MakeBarCode loads its own copy of an
' order, validates it, builds a 16-character base code from rule segments and the order date,
' marks the order finished, then writes numbered WMSInItemDtl rows.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Public Class BCOrder
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB's choice between INSERT, UPDATE and no-op; loads set it to Load, edits
    ''' through setters move Load to Changed, and ClearData, Delete and CopyFromDB reset it to New.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Failure text is appended here rather than replaced, so the message can hold text from
    ''' earlier failed calls on the same object.
    ''' </summary>
    Private strErrorMsg As String

    Private lBCOrderID As Integer  '主键
    Private strBCOrderFlowNo As String '条码订单流水号
    Private strBCOrderCode As String '条码订单单号
    Private dtBCOrderDate As Date '订单日期
    Private strBCOrderObjectNo As String '业务单位编号
    Private strBCOrderCargoNo As String '条码订单商品号
    Private strBCOrderNote As String '条码订单摘要
    Private lMakeCount As Integer '生成数量
    Private dtMakingDate As Date '生成时间
    Private strMakingPersonNo As String '生成人ID
    Private strDepartmentNo As String '部门编号
    Private lBCOrderOverFlag As Integer '完成否
    Private dtBCOrderOverDate As Date '完成时间
    Private strBCOrderOverPersonNo As String '完成操作者
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' The service is only stored when it reports a live connection; on False the object keeps
    ''' whatever service it had before, and every database method below goes through G_objService.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    Public Property BCOrderID() As Integer
        Get
            BCOrderID = lBCOrderID
        End Get
        Set(ByVal Value As Integer)
            lBCOrderID = Value
        End Set
    End Property

    Public Property BCOrderFlowNo() As String
        Get
            BCOrderFlowNo = strBCOrderFlowNo
        End Get
        Set(ByVal Value As String)
            If strBCOrderFlowNo <> Value Then
                strBCOrderFlowNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BCOrderCode() As String
        Get
            BCOrderCode = strBCOrderCode
        End Get
        Set(ByVal Value As String)
            If strBCOrderCode <> Value Then
                strBCOrderCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BCOrderDate() As Date
        Get
            BCOrderDate = dtBCOrderDate
        End Get
        Set(ByVal Value As Date)
            If dtBCOrderDate <> Value Then
                dtBCOrderDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BCOrderObjectNo() As String
        Get
            BCOrderObjectNo = strBCOrderObjectNo
        End Get
        Set(ByVal Value As String)
            If strBCOrderObjectNo <> Value Then
                strBCOrderObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BCOrderCargoNo() As String
        Get
            BCOrderCargoNo = strBCOrderCargoNo
        End Get
        Set(ByVal Value As String)
            If strBCOrderCargoNo <> Value Then
                strBCOrderCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BCOrderNote() As String
        Get
            BCOrderNote = strBCOrderNote
        End Get
        Set(ByVal Value As String)
            If strBCOrderNote <> Value Then
                strBCOrderNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakeCount() As Integer
        Get
            MakeCount = lMakeCount
        End Get
        Set(ByVal Value As Integer)
            If lMakeCount <> Value Then
                lMakeCount = Value
                ChangeObjStatus()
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
                ChangeObjStatus()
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
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BCOrderOverFlag() As Integer
        Get
            BCOrderOverFlag = lBCOrderOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lBCOrderOverFlag <> Value Then
                lBCOrderOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BCOrderOverDate() As Date
        Get
            BCOrderOverDate = dtBCOrderOverDate
        End Get
        Set(ByVal Value As Date)
            If dtBCOrderOverDate <> Value Then
                dtBCOrderOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BCOrderOverPersonNo() As String
        Get
            BCOrderOverPersonNo = strBCOrderOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strBCOrderOverPersonNo <> Value Then
                strBCOrderOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default -1 means "reload the current ID"; if that is also negative the function exits
    ''' with its default False and no message, before any database access.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo testerror
        If lKey < 0 Then lKey = lBCOrderID
        If lKey < 0 Then
            Exit Function
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            ' On a missing row or a database error the handler clears every field, so a failed
            ' load leaves a fresh New object with ID -1 rather than half-loaded data.
            If LoadDataFromDB(lKey) = False Then
                GoTo testerror
            End If
            lBCOrderID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo testerror
        End If

        ' Status is set only after a successful read, so the setters used during loading are
        ' bypassed: LoadDataFromDB writes the fields directly and the object ends in Load, not
        ' Changed.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
        Exit Function
testerror:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Prepares the object to be saved as a duplicate row: after it returns True the ID is -1 and
    ''' the status is New, so SaveToDB will INSERT.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lBCOrderID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf (lKey = lBCOrderID) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad) Then
            lBCOrderID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            ' The flow number read from the source row is kept, and SaveToDB only generates one
            ' when it is empty, so the copy carries the source's flow number unless the caller
            ' clears it.
            lBCOrderID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo testerror
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                    ' A flow number is only generated for inserts and only when none is set;
                    ' updates never replace an existing one.
                    If strBCOrderFlowNo.Length = 0 Then  '没有流水号时先生成
                        strBCOrderFlowNo = G_objService.FL_GenerateFlowNo(510, "")
                    End If
                    strSQL = GetInsertSQL()
                    ' The new identity comes back from the insert call; a result of 0 or less is
                    ' treated as a failed insert, and the object stays New so a retry inserts
                    ' again.
                    lBCOrderID = G_objService.DB_GetInsertID(strSQL, False)
                    If (lBCOrderID > 0) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo testerror
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChanged
                    strSQL = GetUpdateSQL()
                    If (G_objService.DB_ExecUpdateSQL(strSQL, False) = True) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo testerror
                    End If
                ' A loaded object with no edits reports success without touching the database.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
                    SaveToDB = True
                ' Delete (or any other status) cannot be saved; the call fails with a state error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo testerror
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo testerror
        End If
        Exit Function
testerror:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes by the given key, or by the current ID when none is passed; on success the object is
    ''' cleared back to a New default, while on failure its fields are left as they were.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo testerror

        If lKey < 0 Then lKey = lBCOrderID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False

        If G_objService.DB_IsConnect = True Then
            strSQL = "Delete From BCOrder Where BCOrderID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo testerror
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo testerror
        End If

        ClearData()
        Exit Function
testerror:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function


    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo testerror
        Dim strSQL As String
        Dim rsData As Recordset

        ' The key is an Integer converted with CStr, so only a number can reach this WHERE clause.
        strSQL = "Select * From BCOrder Where BCOrderID = " & CStr(lKey)
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' No matching row is reported as False without setting a message, which LoadFromDB then
        ' turns into its failure path.
        If rsData.EOF = True Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Each column goes through the service's SB_MyVal, SB_MyTrim or DB_MyDate wrapper instead
        ' of being assigned raw, so database values are converted before they reach the typed
        ' fields.
        lBCOrderID = G_objService.SB_MyVal(rsData.Fields("BCOrderID").Value)
        strBCOrderFlowNo = G_objService.SB_MyTrim(rsData.Fields("BCOrderFlowNo").Value)
        strBCOrderCode = G_objService.SB_MyTrim(rsData.Fields("BCOrderCode").Value)
        dtBCOrderDate = G_objService.DB_MyDate(rsData.Fields("BCOrderDate").Value)
        strBCOrderObjectNo = G_objService.SB_MyTrim(rsData.Fields("BCOrderObjectNo").Value)
        strBCOrderCargoNo = G_objService.SB_MyTrim(rsData.Fields("BCOrderCargoNo").Value)
        strBCOrderNote = G_objService.SB_MyTrim(rsData.Fields("BCOrderNote").Value)
        lMakeCount = G_objService.SB_MyVal(rsData.Fields("MakeCount").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        lBCOrderOverFlag = G_objService.SB_MyVal(rsData.Fields("BCOrderOverFlag").Value)
        dtBCOrderOverDate = G_objService.DB_MyDate(rsData.Fields("BCOrderOverDate").Value)
        strBCOrderOverPersonNo = G_objService.SB_MyTrim(rsData.Fields("BCOrderOverPersonNo").Value)
        rsData.Close()
        Exit Function
testerror:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was created and is still open, so an error raised
        ' before the select returns does not cause a second error here.
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
        LoadDataFromDB = False
    End Function
    '生成存盘的SQL语句
    Private Function GetUpdateSQL() As String
        Dim tmpSQL As String
        ' String fields pass through SB_FormatSQLString, dates are written as 'yyyy-MM-dd
        ' HH:mm:ss' literals and integers as bare numbers; the same conventions are used in
        ' GetInsertSQL, so both statements store identical formats.
        tmpSQL = "Update BCOrder Set "
        tmpSQL = tmpSQL & "BCOrderFlowNo='" & G_objService.SB_FormatSQLString(strBCOrderFlowNo) & "',"
        tmpSQL = tmpSQL & "BCOrderCode='" & G_objService.SB_FormatSQLString(strBCOrderCode) & "',"
        tmpSQL = tmpSQL & "BCOrderDate='" & VB.Format(dtBCOrderDate, "yyyy-MM-dd HH:mm:ss") & "',"
        tmpSQL = tmpSQL & "BCOrderObjectNo='" & G_objService.SB_FormatSQLString(strBCOrderObjectNo) & "',"
        tmpSQL = tmpSQL & "BCOrderCargoNo='" & G_objService.SB_FormatSQLString(strBCOrderCargoNo) & "',"
        tmpSQL = tmpSQL & "BCOrderNote='" & G_objService.SB_FormatSQLString(strBCOrderNote) & "',"
        tmpSQL = tmpSQL & "MakeCount=" & CStr(lMakeCount) & ","
        tmpSQL = tmpSQL & "MakingDate='" & VB.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        tmpSQL = tmpSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        tmpSQL = tmpSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        tmpSQL = tmpSQL & "BCOrderOverFlag=" & CStr(lBCOrderOverFlag) & ","
        tmpSQL = tmpSQL & "BCOrderOverDate='" & VB.Format(dtBCOrderOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        tmpSQL = tmpSQL & "BCOrderOverPersonNo='" & G_objService.SB_FormatSQLString(strBCOrderOverPersonNo) & "'"
        ' Targets the row by the current ID; if the object was never saved (ID -1) the UPDATE
        ' matches no row.
        tmpSQL = tmpSQL & " Where BCOrderID=" & CStr(lBCOrderID)
        GetUpdateSQL = tmpSQL
    End Function
    Private Function GetInsertSQL() As String
        Dim tmpSQL As String
        ' BCOrderID is not listed because the database assigns it and DB_GetInsertID returns it;
        ' the column list and the Values list below must stay in the same order.
        tmpSQL = "Insert Into BCOrder ("
        tmpSQL = tmpSQL & "BCOrderFlowNo,"
        tmpSQL = tmpSQL & "BCOrderCode,"
        tmpSQL = tmpSQL & "BCOrderDate,"
        tmpSQL = tmpSQL & "BCOrderObjectNo,"
        tmpSQL = tmpSQL & "BCOrderCargoNo,"
        tmpSQL = tmpSQL & "BCOrderNote,"
        tmpSQL = tmpSQL & "MakeCount,"
        tmpSQL = tmpSQL & "MakingDate,"
        tmpSQL = tmpSQL & "MakingPersonNo,"
        tmpSQL = tmpSQL & "DepartmentNo,"
        tmpSQL = tmpSQL & "BCOrderOverFlag,"
        tmpSQL = tmpSQL & "BCOrderOverDate,"
        tmpSQL = tmpSQL & "BCOrderOverPersonNo"

        tmpSQL = tmpSQL & ") Values("
        tmpSQL = tmpSQL & "'" & G_objService.SB_FormatSQLString(strBCOrderFlowNo) & "',"
        tmpSQL = tmpSQL & "'" & G_objService.SB_FormatSQLString(strBCOrderCode) & "',"
        tmpSQL = tmpSQL & "'" & VB.Format(dtBCOrderDate, "yyyy-MM-dd HH:mm:ss") & "',"
        tmpSQL = tmpSQL & "'" & G_objService.SB_FormatSQLString(strBCOrderObjectNo) & "',"
        tmpSQL = tmpSQL & "'" & G_objService.SB_FormatSQLString(strBCOrderCargoNo) & "',"
        tmpSQL = tmpSQL & "'" & G_objService.SB_FormatSQLString(strBCOrderNote) & "',"
        tmpSQL = tmpSQL & CStr(lMakeCount) & ","
        tmpSQL = tmpSQL & "'" & VB.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        tmpSQL = tmpSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        tmpSQL = tmpSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        tmpSQL = tmpSQL & CStr(lBCOrderOverFlag) & ","
        tmpSQL = tmpSQL & "'" & VB.Format(dtBCOrderOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        tmpSQL = tmpSQL & "'" & G_objService.SB_FormatSQLString(strBCOrderOverPersonNo) & "'"
        tmpSQL = tmpSQL & ")"
        GetInsertSQL = tmpSQL
    End Function
    '清除对象全部数据，回到初始状态
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' ID -1 is the marker the load, copy and delete methods check for "no record"; the order
        ' date defaults to the current time, while the other two dates use 1900-01-01 as their
        ' empty value.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        lBCOrderID = -1
        strBCOrderFlowNo = ""
        strBCOrderCode = ""
        dtBCOrderDate = VB.Now
        strBCOrderObjectNo = ""
        strBCOrderCargoNo = ""
        strBCOrderNote = ""
        lMakeCount = 0
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strDepartmentNo = ""
        lBCOrderOverFlag = 0
        dtBCOrderOverDate = CDate("1900-01-01")
        strBCOrderOverPersonNo = ""
    End Sub
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Only Load moves to Changed; New stays New so edits to an unsaved object still produce an
    ''' INSERT, and Changed and Delete are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDelete
        End Select
    End Sub

    ''' <summary>
    ''' Works on a fresh instance loaded from the given ID, not on Me, so this object's own fields
    ''' and status are untouched; only strErrorMsg is written here.
    ''' </summary>
    Public Function MakeBarCode(ByVal lMyBCOrderID As Integer) As Boolean
        Dim rsTemp As Recordset
        Dim strSQL As String
        Dim lBCMakeRuleID As Integer
        Dim objBCOrder As BCOrder
        Dim strMainBarCode As String
        Dim typeOut As BCMTCodeType
        Dim lMyNo As Integer
        Dim I As Integer
        Dim strDtlBarCode As String
        Dim wmsDtl As WMSInItemDtl
        Dim objBCRule As BCMakeRule

        objBCOrder = New BCOrder
        objBCOrder.SetService(G_objService)
        If objBCOrder.LoadFromDB(lMyBCOrderID) = False Then
            strErrorMsg = "装载数据错误!"
            MakeBarCode = False
            Exit Function
        End If
        ' An order whose finish flag is already set has produced its barcodes, so it is refused
        ' before any rule lookup or write.
        If (objBCOrder.BCOrderOverFlag > 0) Then
            strErrorMsg = "已完成，不可重复操作!"
            MakeBarCode = False
            Exit Function
        End If
        If (objBCOrder.BCOrderOverFlag > 0) Then
            strErrorMsg = "已完成，不可重复操作!"
            MakeBarCode = False
            Exit Function
        End If
        ' The order must ask for at least one code, have an order date from 1910-01-01 onward
        ' (rejecting the 1900-01-01 empty date), and name both a business unit and a cargo number.
        If (objBCOrder.MakeCount < 1) Or (objBCOrder.BCOrderDate < CDate("1910-01-01")) Or (objBCOrder.BCOrderObjectNo.Length = 0) Or (objBCOrder.BCOrderCargoNo.Length = 0) Then
            strErrorMsg = "请检查订单数据的有效性!"
            MakeBarCode = False
            Exit Function
        End If

        lBCMakeRuleID = -1
        ' The rule is chosen by matching cargo number; only the first returned row is read, and a
        ' missing row leaves the ID at -1 so the check below fails.
        strSQL = "Select BCMakeRuleID From BCMakeRule"
        strSQL = strSQL & " Where BCMakeRule.MakeCargoNo='" & G_objService.SB_FormatSQLString(objBCOrder.BCOrderCargoNo) & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsTemp.EOF = False Then
            lBCMakeRuleID = G_objService.SB_MyVal(rsTemp.Fields("BCMakeRuleID").Value)
        End If
        If lBCMakeRuleID < 1 Then
            strErrorMsg = "未找到此商品的条码规则!"
            MakeBarCode = False
            Exit Function
        End If

        strMainBarCode = ""
        '读取基本码规则
        objBCRule = New BCMakeRule
        objBCRule.SetService(G_objService)
        Call objBCRule.LoadFromDB(lBCMakeRuleID)
        typeOut = New BCMTCodeType
        typeOut.SetService(G_objService)
        ' Up to nine segment types are read in fixed order; each segment that loads contributes
        ' its CodeValue and each that does not is skipped, so the result is whatever segments
        ' exist, joined.
        If typeOut.LoadFromDB(G_objService.SB_MyVal(objBCRule.MakeType1No)) = True Then
            strMainBarCode = strMainBarCode & typeOut.CodeValue
        End If
        If typeOut.LoadFromDB(G_objService.SB_MyVal(objBCRule.MakeType2No)) = True Then
            strMainBarCode = strMainBarCode & typeOut.CodeValue
        End If
        If typeOut.LoadFromDB(G_objService.SB_MyVal(objBCRule.MakeType3No)) = True Then
            strMainBarCode = strMainBarCode & typeOut.CodeValue
        End If
        If typeOut.LoadFromDB(G_objService.SB_MyVal(objBCRule.MakeType4No)) = True Then
            strMainBarCode = strMainBarCode & typeOut.CodeValue
        End If
        If typeOut.LoadFromDB(G_objService.SB_MyVal(objBCRule.MakeType5No)) = True Then
            strMainBarCode = strMainBarCode & typeOut.CodeValue
        End If
        If typeOut.LoadFromDB(G_objService.SB_MyVal(objBCRule.MakeType6No)) = True Then
            strMainBarCode = strMainBarCode & typeOut.CodeValue
        End If
        If typeOut.LoadFromDB(G_objService.SB_MyVal(objBCRule.MakeType7No)) = True Then
            strMainBarCode = strMainBarCode & typeOut.CodeValue
        End If
        If typeOut.LoadFromDB(G_objService.SB_MyVal(objBCRule.MakeType8No)) = True Then
            strMainBarCode = strMainBarCode & typeOut.CodeValue
        End If
        If typeOut.LoadFromDB(G_objService.SB_MyVal(objBCRule.MakeType9No)) = True Then
            strMainBarCode = strMainBarCode & typeOut.CodeValue
        End If

        ' The joined segments must come to exactly 13 characters, for example nine segments of
        ' varying widths totalling 13; any other total stops the process before the order is
        ' changed.
        If strMainBarCode.Length <> 13 Then
            strErrorMsg = "条码格式错误!"
            MakeBarCode = False
            Exit Function
        End If
        ' Three single characters encode the date: year minus 2010, month and day. For 2014-12-25
        ' that gives "4", "C" and "R", so the code grows from 13 to 16 characters.
        strMainBarCode = strMainBarCode & SubCvtValue(objBCOrder.BCOrderDate.Year - 2010)
        strMainBarCode = strMainBarCode & SubCvtValue(objBCOrder.BCOrderDate.Month)
        strMainBarCode = strMainBarCode & SubCvtValue(objBCOrder.BCOrderDate.Day)
        ' The length check catches dates that do not encode as one character each; a year before
        ' 2010 gives "-1" (two characters, total 17), and a value above 33 maps to no character
        ' and leaves the code short.
        If strMainBarCode.Length <> 16 Then
            strErrorMsg = "日期格式错误!"
            MakeBarCode = False
            Exit Function
        End If
        ' The order is marked finished and saved before any detail row is written, so if the save
        ' fails nothing is generated, and a second run is refused by the finish-flag check.
        objBCOrder.BCOrderOverFlag = 1
        objBCOrder.BCOrderOverDate = Now()
        objBCOrder.BCOrderOverPersonNo = G_objService.LG_GetParaStr(101)
        If objBCOrder.SaveToDB() = False Then
            strErrorMsg = objBCOrder.ErrorMessage
            MakeBarCode = False
            Exit Function
        End If

        lMyNo = 0
        ' Finds the highest detail code already issued for orders with the same business unit and
        ' cargo number on the same calendar day (from midnight up to, but not including, the next
        ' midnight), so numbering continues rather than restarting.
        strSQL = "Select MAX(DtlBarCode) AS MyDtlBarCode From WMSInItemDtl,BCOrder Where WMSInItemDtl.ConBillID=BCOrder.BCOrderID"
        strSQL = strSQL & " And BCOrder.BCOrderObjectNo='" & G_objService.SB_FormatSQLString(objBCOrder.BCOrderObjectNo) & "'"
        strSQL = strSQL & " And BCOrder.BCOrderCargoNo='" & G_objService.SB_FormatSQLString(objBCOrder.BCOrderCargoNo) & "'"
        strSQL = strSQL & " And (BCOrder.BCOrderDate>='" & VB.Format(objBCOrder.BCOrderDate, "yyyy-MM-dd") & "' And BCOrder.BCOrderDate<'" & VB.Format(objBCOrder.BCOrderDate.Date.AddDays(1), "yyyy-MM-dd") & "')"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsTemp.EOF = False Then
            strDtlBarCode = G_objService.SB_MyTrim(rsTemp.Fields("MyDtlBarCode").Value)
            If strDtlBarCode.Length > 0 Then
                ' The last four characters of that code are the running number; for example a
                ' highest code ending in "0012" gives 12, and no earlier code leaves it at 0.
                lMyNo = G_objService.SB_MyVal(VB.Right(strDtlBarCode, 4))
            End If
        End If
        wmsDtl = New WMSInItemDtl
        wmsDtl.SetService(G_objService)
        Call wmsDtl.LoadFromDB(lBCMakeRuleID)
        ' Each iteration resets the detail object and links it to the order's ID; with a running
        ' number of 12 and MakeCount 3 the codes end in 0013, 0014 and 0015, giving 20 characters
        ' in all. The result of each detail save is not checked.
        For I = 1 To objBCOrder.MakeCount Step 1
            wmsDtl.ClearData(False)
            wmsDtl.ConBillID = objBCOrder.BCOrderID
            wmsDtl.MakingDate = Now
            wmsDtl.DtlBarCode = strMainBarCode & VB.Format(lMyNo + I, "0000")
            wmsDtl.SaveToDB()
        Next I
        MakeBarCode = True
    End Function
    Private Function SubCvtValue(ByVal lValue As Integer) As String
        ' Negative inputs also take this branch and come back as a two-character string such as
        ' "-1", which MakeBarCode's 16-character check then rejects.
        If lValue < 10 Then
            SubCvtValue = CStr(lValue)
            Exit Function
        End If
        Select Case lValue
            Case 10
                SubCvtValue = "A"
            Case 11
                SubCvtValue = "B"
            Case 12
                SubCvtValue = "C"
            Case 13
                SubCvtValue = "D"
            Case 14
                SubCvtValue = "E"
            Case 15
                SubCvtValue = "F"
            Case 16
                SubCvtValue = "G"
            Case 17
                SubCvtValue = "H"
            Case 18
                SubCvtValue = "J"
            Case 19
                SubCvtValue = "K"
            Case 20
                SubCvtValue = "L"
            Case 21
                SubCvtValue = "M"
            Case 22
                SubCvtValue = "N"
            Case 23
                SubCvtValue = "P"
            Case 24
                SubCvtValue = "Q"
            Case 25
                SubCvtValue = "R"
            Case 26
                SubCvtValue = "S"
            Case 27
                SubCvtValue = "T"
            Case 28
                SubCvtValue = "U"
            Case 29
                SubCvtValue = "V"
            Case 30
                SubCvtValue = "W"
            Case 31
                SubCvtValue = "X"
            Case 32
                SubCvtValue = "Y"
            Case 33
                SubCvtValue = "Z"
            ' Values above 33 match no case and the function returns no character.
            Case Else
        End Select
    End Function
End Class
