Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' 供应商信息
''' </summary>
Public Class TsMatCustomer
    Inherits SysBaseCargo
    ''' <summary>
    ''' The constructor leaves the object as an unsaved new record with ClearData's defaults: ID -1,
    ''' empty text, zero limits, ValidFlag 1 and both dates at 1900-01-01.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is kept only if it reports a live connection. Otherwise False is returned and
    ''' whatever service G_objService already held stays in place. LoadFromDB, SaveToDB, Delete and
    ''' the SQL builders all call through G_objService.
    ''' </summary>
    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' This status decides what SaveToDB does. NEW_UNSAVED inserts, CHANGED_UNSAVED updates,
    ''' JUSTLOADED does nothing, and any other value is an error.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' 对象状态
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Setting the status here does not go through ChangeObjStatus, so a caller can force
            ' any state. For example, setting JUSTLOADED makes the next SaveToDB skip writing.
            If Not lObjStatus = Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Failing methods append to this text rather than replace it, and ClearData does not reset it.
    ''' It can therefore still hold messages from earlier calls.
    ''' </summary>
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' A value of -1 means the object is not tied to a stored row. The setter does not change
    ''' ObjStatus, so assigning a key alone never triggers an update.
    ''' </summary>
    Private lTsMatCustomerID As Int32
    Property TsMatCustomerID() As Int32
        Get
            Return lTsMatCustomerID
        End Get
        Set(ByVal Value As Int32)
            lTsMatCustomerID = Value
        End Set
    End Property

    Private strMaterialNo As String
    ''' <summary>
    ''' 物料编号
    ''' </summary>
    Property MaterialNo() As String
        Get
            MaterialNo = strMaterialNo
        End Get
        Set(ByVal Value As String)
            ' The value is stored and ChangeObjStatus is called only when it differs from the
            ' current one. Re-assigning an equal value keeps a JUSTLOADED object from being marked
            ' changed. Every data property below follows the same pattern.
            If Not strMaterialNo = Value Then
                strMaterialNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strCargoStyleNo As String
    ''' <summary>
    ''' 货品型号
    ''' </summary>
    Property CargoStyleNo() As String
        Get
            CargoStyleNo = strCargoStyleNo
        End Get
        Set(ByVal Value As String)
            If Not strCargoStyleNo = Value Then
                strCargoStyleNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strCargoCodeNo As String
    ''' <summary>
    ''' 货品编号
    ''' </summary>
    Property CargoCodeNo() As String
        Get
            CargoCodeNo = strCargoCodeNo
        End Get
        Set(ByVal Value As String)
            If Not strCargoCodeNo = Value Then
                strCargoCodeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private strCustomerNo As String
    ''' <summary>
    ''' 供应商编号
    ''' </summary>
    Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Value As String)
            If Not strCustomerNo = Value Then
                strCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strBarCode As String
    ''' <summary>
    ''' 条形码
    ''' </summary>
    Property BarCode() As String
        Get
            BarCode = strBarCode
        End Get
        Set(ByVal Value As String)
            If Not strBarCode = Value Then
                strBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' This field holds the stock upper limit, and AlertMin holds the lower. Nothing here checks
    ''' that the lower limit stays at or below the upper one.
    ''' </summary>
    Private cAlterMax As Decimal
    ''' <summary>
    ''' 库存上限
    ''' </summary>
    Property AlterMax() As Decimal
        Get
            AlterMax = cAlterMax
        End Get
        Set(ByVal Value As Decimal)
            If Not cAlterMax = Value Then
                cAlterMax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private cAlertMin As Decimal
    ''' <summary>
    ''' 库存下限
    ''' </summary>
    Property AlertMin() As Decimal
        Get
            AlertMin = cAlertMin
        End Get
        Set(ByVal Value As Decimal)
            If Not cAlertMin = Value Then
                cAlertMin = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private strNote As String
    ''' <summary>
    ''' 备注
    ''' </summary>
    Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If Not strNote = Value Then
                strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData sets this to 1. The value is saved as a plain number, with no range check.
    ''' </summary>
    Private lValidFlag As Int32
    ''' <summary>
    ''' 禁用标志
    ''' </summary>
    Property ValidFlag() As Int32
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Int32)
            If Not lValidFlag = Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData sets this to 1900-01-01. The insert and update statements write it back unchanged
    ''' in yyyy-MM-dd HH:mm:ss form.
    ''' </summary>
    Private dtMakingDate As DateTime
    ''' <summary>
    ''' 建档日期
    ''' </summary>
    Property MakingDate() As DateTime
        Get
            Return dtMakingDate
        End Get
        Set(value As DateTime)
            If Not dtMakingDate = value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strMakingPersonNo As String
    ''' <summary>
    ''' 建档员工编号
    ''' </summary>
    Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If Not strMakingPersonNo = Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' This field is filled by a load, but the insert and update statements write the current time
    ''' (Now) in its column instead. After a save, this property keeps its old value until the
    ''' record is loaded again.
    ''' </summary>
    Private dtLatestDate As DateTime
    ''' <summary>
    ''' 最后更新日期
    ''' </summary>
    Property LatestDate() As DateTime
        Get
            Return dtLatestDate
        End Get
        Set(value As DateTime)

            If Not dtLatestDate = value Then
                dtLatestDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private strLatestPersonNo As String
    ''' <summary>
    ''' 最后更新员工编号
    ''' </summary>
    Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If Not strLatestPersonNo = Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 从数据库读取数据
    ''' </summary>
    ''' <param name="lKey">主键</param>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

        ' Any runtime error from here on jumps to L1, which also wipes the object's data.
        On Error GoTo L1
        ' With no key given, the current ID is used. If that is also -1, the call fails at once
        ' without touching data or the error text.
        If lKey < 0 Then lKey = lTsMatCustomerID
        If lKey < 0 Then Return False

        Dim bResult As Boolean = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB writes the fields directly. A missing row or a read error goes to L1,
            ' so a failed load leaves the object cleared rather than holding its earlier values.
            If LoadDataFromDB(lKey) Then
                lTsMatCustomerID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The status is set only after a successful read, because LoadDataFromDB bypasses the
        ' property setters and never marks the object changed.
        lObjStatus = SysObjStatusConstants.JUSTLOADED
        LoadFromDB = bResult
        Exit Function
' On failure the object is reset to a new, empty record, and the current runtime error's text is
' appended to any message already set above.
L1:
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' 复制对象
    ''' </summary>
    ''' <param name="lKey">主键</param>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        ' The object becomes an unsaved copy of a stored record, so that the next SaveToDB inserts
        ' a new row. For example, CopyFromDB(12) loads row 12, sets the ID to -1 and marks it
        ' NEW_UNSAVED.
        If lKey < 0 Then lKey = lTsMatCustomerID
        If lKey < 0 Then
            Return False
        Else
            ' If the object already holds this freshly loaded record, no read is needed and only
            ' the ID and status change. The ID is set to -1 here, and SaveToDB's insert branch
            ' replaces it with the new key.
            If lKey = lTsMatCustomerID And lObjStatus = SysObjStatusConstants.JUSTLOADED Then
                lTsMatCustomerID = -1
                lObjStatus = SysObjStatusConstants.NEW_UNSAVED
                Return True
            Else
                ' If the load fails, LoadFromDB has already cleared the object and set the error
                ' text.
                If LoadFromDB(lKey) Then
                    lTsMatCustomerID = -1
                    lObjStatus = SysObjStatusConstants.NEW_UNSAVED
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' 保存数据到数据库
    ''' </summary>
    Public Function SaveToDB() As Boolean
'提交数据到数据库
        On Error GoTo L1

        ' The stored status selects between insert and update. After either succeeds, the object
        ' is JUSTLOADED again, so repeated saves do nothing until a property changes.
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.NEW_UNSAVED
                    strSQL = GetInsertSQL()
                    G_objService.Sys_WriteDebug("strSQL", strSQL)
                    ' The key returned for the new row becomes the object's ID. A result of 0 or
                    ' less is treated as a failed insert.
                    lTsMatCustomerID = G_objService.DB_GetInsertID(strSQL, False)
                    G_objService.Sys_WriteDebug("lTsMatCustomerID", CStr(lTsMatCustomerID))
                    If lTsMatCustomerID > 0 Then
                        lObjStatus = SysObjStatusConstants.JUSTLOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                    ' This exit skips the shared exit below, since the result is already set.
                    Exit Function
                Case SysObjStatusConstants.CHANGED_UNSAVED
                    ' The update statement targets the row whose key is in lTsMatCustomerID and
                    ' rewrites every column, not just the changed ones.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.JUSTLOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the load or last save, so this counts as success
                ' without touching the database.
                Case SysObjStatusConstants.JUSTLOADED
                    SaveToDB = True
                    Exit Function
                ' Any status other than the three handled above, such as DELETED, fails with an
                ' error message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
L1:
        ' The runtime error text is appended after whichever message the failing branch set.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '**************************************************************************
    '删除数据
    '**************************************************************************
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1

        ' With no key given, the object's own ID is used. When that is -1 as well, only a message
        ' is set, and the object's data stays as it was.
        If lKey < 0 Then lKey = lTsMatCustomerID

        If lKey < 0 Then
            Dim bResult As Boolean = False
            strErrorMsg = "请输入编号!"
            Delete = bResult
            Exit Function
        End If

        Dim bResult2 As Boolean = False
        If G_objService.DB_IsConnect Then
            ' Both deletes go in one batch separated by line breaks. The supplier row goes first,
            ' then every TsMatPrice row that points to the same TsMatCustomerID, so no price rows
            ' are left for a removed link.
            Dim strSQL As String = "Delete From TsMatCustomer Where " & _
                "TsMatCustomerID= " & lKey & vbCrLf

            strSQL = strSQL & _
                "Delete From TsMatPrice Where " & _
                "TsMatCustomerID= " & lKey & vbCrLf

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After a successful delete the object is cleared even if lKey named a different
                ' row. For example, an object holding ID 7 is emptied by Delete(9).
                lObjStatus = SysObjStatusConstants.NEW_UNSAVED
                bResult2 = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bResult2 = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ClearData()
        Delete = bResult2
        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function

    '**************************************************************************
    '加载数据
    '**************************************************************************
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        Dim bResult As Boolean
        On Error GoTo L0

        Dim adoRs As ADODB.Recordset = Nothing
        ' The key is joined into the query as an integer, and at most one row is expected for it.
        adoRs = G_objService.DB_ExecSelectSQL("Select * From TsMatCustomer Where TsMatCustomerID = " & lKey, False)

        With adoRs
            ' With no matching row, the method returns False and all fields keep their earlier
            ' values. The caller, LoadFromDB, then clears them.
            If .EOF Then
                LoadDataFromDB = False
                .Close()
                Exit Function
            End If

            bResult = True

            ' Each column is read through a service helper straight into its backing field, so no
            ' property setter runs and the status stays unchanged. LoadFromDB sets it afterwards.
            lTsMatCustomerID = G_objService.SB_MyVal(!TsMatCustomerID)
            strMaterialNo = G_objService.SB_MyTrim(!MaterialNo)
            strCargoStyleNo = G_objService.SB_MyTrim(!CargoStyleNo)
            strCargoCodeNo = G_objService.SB_MyTrim(!CargoCodeNo)
            strCustomerNo = G_objService.SB_MyTrim(!CustomerNo)
            strBarCode = G_objService.SB_MyTrim(!BarCode)
            cAlterMax = G_objService.SB_MyVal(!AlterMax)
            cAlertMin = G_objService.SB_MyVal(!AlertMin)
            strNote = G_objService.SB_MyTrim(!Note)
            lValidFlag = G_objService.SB_MyVal(!ValidFlag)

            dtMakingDate = G_objService.DB_MyDate(!MakingDate)
            strMakingPersonNo = G_objService.SB_MyTrim(!MakingPersonNo)
            dtLatestDate = G_objService.DB_MyDate(!LatestDate)
            strLatestPersonNo = G_objService.SB_MyTrim(!LatestPersonNo)

        End With
        adoRs.Close()
        LoadDataFromDB = bResult
        Exit Function
L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadDataFromDB = False
        If Not adoRs Is Nothing AndAlso adoRs.State = ADODB.ObjectStateEnum.adStateOpen Then adoRs.Close()
    End Function

    '**************************************************************************
    '取得更新SQL语句
    '**************************************************************************
    Friend Function GetUpdateSQL() As String
        ' Text values go through SB_FormatSQLString inside single quotes. The limits and ValidFlag
        ' are joined as plain numbers, and the statement is run by SaveToDB's update branch.
        GetUpdateSQL = "Update TsMatCustomer Set "

        GetUpdateSQL = GetUpdateSQL & "MaterialNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "CargoStyleNo='" & G_objService.SB_FormatSQLString(strCargoStyleNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "CargoCodeNo='" & G_objService.SB_FormatSQLString(strCargoCodeNo) & "',"

        GetUpdateSQL = GetUpdateSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "BarCode='" & G_objService.SB_FormatSQLString(strBarCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "AlterMax=" & cAlterMax & ","
        GetUpdateSQL = GetUpdateSQL & "AlertMin=" & cAlertMin & ","

        GetUpdateSQL = GetUpdateSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "ValidFlag=" & lValidFlag & ","

        ' MakingDate keeps its stored value, while LatestDate below is always stamped with the
        ' current time. A cleared record would write MakingDate as 1900-01-01 00:00:00.
        GetUpdateSQL = GetUpdateSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "LatestDate='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "' "

        ' The WHERE clause uses the in-memory ID. If that ID is -1, the statement matches no row.
        GetUpdateSQL = GetUpdateSQL & " Where TsMatCustomerID=" & lTsMatCustomerID

    End Function

    '**************************************************************************
    '取得新增SQL语句
    '**************************************************************************
    Friend Function GetInsertSQL() As String

        ' The key column is left out so the database assigns it, and SaveToDB reads it back
        ' through DB_GetInsertID. The column list and the values list must stay in the same order,
        ' since they are matched by position.
        GetInsertSQL = "Insert Into TsMatCustomer ("

        GetInsertSQL = GetInsertSQL & "MaterialNo,"
        GetInsertSQL = GetInsertSQL & "CargoStyleNo,"
        GetInsertSQL = GetInsertSQL & "CargoCodeNo,"

        GetInsertSQL = GetInsertSQL & "CustomerNo,"
        GetInsertSQL = GetInsertSQL & "BarCode,"
        GetInsertSQL = GetInsertSQL & "AlterMax,"
        GetInsertSQL = GetInsertSQL & "AlertMin,"

        GetInsertSQL = GetInsertSQL & "Note,"
        GetInsertSQL = GetInsertSQL & "ValidFlag,"

        GetInsertSQL = GetInsertSQL & "MakingDate,"
        GetInsertSQL = GetInsertSQL & "MakingPersonNo,"
        GetInsertSQL = GetInsertSQL & "LatestDate,"
        GetInsertSQL = GetInsertSQL & "LatestPersonNo"

        GetInsertSQL = GetInsertSQL & ") Values("

        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCargoStyleNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCargoCodeNo) & "',"

        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strBarCode) & "',"
        ' The two limits are written unquoted, like ValidFlag, in the same order as their columns
        ' above.
        GetInsertSQL = GetInsertSQL & cAlterMax & ","
        GetInsertSQL = GetInsertSQL & cAlertMin & ","

        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        GetInsertSQL = GetInsertSQL & lValidFlag & ","

        GetInsertSQL = GetInsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' This is the LatestDate column, filled with the current time rather than the property's
        ' value, just as in the update statement.
        GetInsertSQL = GetInsertSQL & "'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "'"


        GetInsertSQL = GetInsertSQL & ")"

    End Function

    ''' <summary>
    ''' All data fields are reset and the object is marked NEW_UNSAVED, so a later SaveToDB inserts
    ''' a new row. The error text is left as it was.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '****************************************************************************
        '初始化数据
        '****************************************************************************
        lObjStatus = SysObjStatusConstants.NEW_UNSAVED

        lTsMatCustomerID = -1
        strMaterialNo = ""
        strCargoStyleNo = ""
        strCargoCodeNo = ""

        strCustomerNo = ""
        strBarCode = ""
        cAlterMax = 0
        cAlertMin = 0

        strNote = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""

        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        ' A cleared record starts with ValidFlag 1, not 0.
        lValidFlag = 1
        dtMakingDate = CDate("1900-01-01")
    End Sub
    ''' <summary>
    ''' The constructor calls this so that a new object starts from the same state ClearData
    ''' produces.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub
    '**************************************************************************
    '改变状态
    '**************************************************************************
    Private Sub ChangeObjStatus()
        ' Only JUSTLOADED moves to CHANGED_UNSAVED. A new record stays NEW_UNSAVED so it is still
        ' inserted rather than updated, and the changed and DELETED states are left alone.
        Select Case lObjStatus
            Case SysObjStatusConstants.NEW_UNSAVED
            Case SysObjStatusConstants.CHANGED_UNSAVED
            Case SysObjStatusConstants.JUSTLOADED
                lObjStatus = SysObjStatusConstants.CHANGED_UNSAVED
            Case SysObjStatusConstants.DELETED
        End Select
    End Sub
End Class
