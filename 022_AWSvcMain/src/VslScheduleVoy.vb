' Maps one row of the VslScheduleVoy table onto this object, which it loads by ScheduleVoyID,
' tracks for changes and writes back with a built INSERT or UPDATE. A status field drives the
' flow: ClearData sets NEW, LoadFromDB sets FROMDB, a property setter that really changes a value
' moves FROMDB to UPDATE through ChangeObjStatus, and SaveToDB chooses insert or update from that
' status and then returns it to FROMDB. Every database call goes through the shared G_objService,
' so SetService must have stored a connected server before any load, save or delete. Failure paths
' append text to strErrorMsg, which callers read through ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex

Public Class VslScheduleVoy
    Inherits SysBaseCargo
    ''' <summary>
    ''' Decides what SaveToDB does. This class itself only ever sets NEW, UPDATE or FROMDB. DELETE
    ''' or any other value arrives only through the ObjStatus setter, and SaveToDB then fails.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text and do not replace it. Nothing in this class resets it,
    ''' and ClearData leaves it untouched.
    ''' </summary>
    Private strErrorMsg As String

    '主对象
    Private lScheduleVoyID As Integer
    Private lScheduleIndex As Integer
    Private strVoyageCode As String
    Private strVoyDays As String
    Private strShippingTime As String
    Private strDischargeNote As String
    Private strVoyNote As String
    Private strLdPortNo As String
    Private strDisPortNo As String
    Private strDelPortNo As String
    Private lPlaneType As Integer
    '飞机类型
    '0-整机
    '1-部分
    Private strPlaneModeName As String
    '机型名称
    Private strSubVoyageCode As String
    Private strSubCarrierNo As String
    Private strShippingHour As String
    Private lPlaneModeType As Integer
    '航线类型
    '0-单股
    '1-共股
    Private lVilidFlag As Integer
    '共股航线有效性
    '0-无效
    '1-有效
    Private lVoyDaysIdx As Integer
    '储存船期周期信息的位
    Private strDeliveryNo As String

    ''' <summary>
    ''' Starts every instance through ClearData, so a fresh object has key -1 and status NEW, and a
    ''' SaveToDB call on it would insert a row.
    ''' </summary>
    Sub New()
        '初始化
        SetDefaultNew()
    End Sub


    ''' <summary>
    ''' Stores the server only when it reports a live connection. On False the earlier G_objService
    ''' value is kept, so later calls keep using whatever server was set before.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' The setter assigns the status directly, without ChangeObjStatus. Setting UPDATE forces an
    ''' UPDATE on the next SaveToDB even if no field changed, and setting NEW forces an insert.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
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

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus. Assigning a key alone
    ''' leaves the status as it was, and it only redirects the WHERE clause of a later UPDATE or
    ''' Delete.
    ''' </summary>
    Public Property ScheduleVoyID() As Integer
        Get
            ScheduleVoyID = lScheduleVoyID
        End Get
        Set(ByVal Value As Integer)
            lScheduleVoyID = Value
        End Set
    End Property
    ''' <summary>
    ''' This and every setter below first compare the old and new value and call ChangeObjStatus
    ''' only on a real change. Assigning the same value to a loaded object therefore leaves it
    ''' FROMDB, and SaveToDB then writes nothing.
    ''' </summary>
    Public Property ScheduleIndex() As Integer
        Get
            ScheduleIndex = lScheduleIndex
        End Get
        Set(ByVal Value As Integer)
            If lScheduleIndex <> Value Then
                lScheduleIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The VB string comparison treats Nothing and "" as equal. Assigning Nothing to an empty field
    ''' is therefore not a change and does not mark the object for update.
    ''' </summary>
    Public Property VoyageCode() As String
        Get
            VoyageCode = strVoyageCode
        End Get
        Set(ByVal Value As String)
            If strVoyageCode <> Value Then
                strVoyageCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VoyDays() As String
        Get
            VoyDays = strVoyDays
        End Get
        Set(ByVal Value As String)
            If strVoyDays <> Value Then
                strVoyDays = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ShippingTime() As String
        Get
            ShippingTime = strShippingTime
        End Get
        Set(ByVal Value As String)
            If strShippingTime <> Value Then
                strShippingTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DischargeNote() As String
        Get
            DischargeNote = strDischargeNote
        End Get
        Set(ByVal Value As String)
            If strDischargeNote <> Value Then
                strDischargeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VoyNote() As String
        Get
            VoyNote = strVoyNote
        End Get
        Set(ByVal Value As String)
            If strVoyNote <> Value Then
                strVoyNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LdPortNo() As String
        Get
            LdPortNo = strLdPortNo
        End Get
        Set(ByVal Value As String)
            If strLdPortNo <> Value Then
                strLdPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DisPortNo() As String
        Get
            DisPortNo = strDisPortNo
        End Get
        Set(ByVal Value As String)
            If strDisPortNo <> Value Then
                strDisPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DelPortNo() As String
        Get
            DelPortNo = strDelPortNo
        End Get
        Set(ByVal Value As String)
            If strDelPortNo <> Value Then
                strDelPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PlaneType() As Integer
        Get
            PlaneType = lPlaneType
        End Get
        Set(ByVal Value As Integer)
            If lPlaneType <> Value Then
                lPlaneType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PlaneModeName() As String
        Get
            PlaneModeName = strPlaneModeName
        End Get
        Set(ByVal Value As String)
            If strPlaneModeName <> Value Then
                strPlaneModeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SubVoyageCode() As String
        Get
            SubVoyageCode = strSubVoyageCode
        End Get
        Set(ByVal Value As String)
            If strSubVoyageCode <> Value Then
                strSubVoyageCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SubCarrierNo() As String
        Get
            SubCarrierNo = strSubCarrierNo
        End Get
        Set(ByVal Value As String)
            If strSubCarrierNo <> Value Then
                strSubCarrierNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ShippingHour() As String
        Get
            ShippingHour = strShippingHour
        End Get
        Set(ByVal Value As String)
            If strShippingHour <> Value Then
                strShippingHour = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PlaneModeType() As Integer
        Get
            PlaneModeType = lPlaneModeType
        End Get
        Set(ByVal Value As Integer)
            If lPlaneModeType <> Value Then
                lPlaneModeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VilidFlag() As Integer
        Get
            VilidFlag = lVilidFlag
        End Get
        Set(ByVal Value As Integer)
            If lVilidFlag <> Value Then
                lVilidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VoyDaysIdx() As Integer
        Get
            VoyDaysIdx = lVoyDaysIdx
        End Get
        Set(ByVal Value As Integer)
            If lVoyDaysIdx <> Value Then
                lVoyDaysIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DeliveryNo() As String
        Get
            DeliveryNo = strDeliveryNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryNo <> Value Then
                strDeliveryNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property




    ''' <summary>
    ''' A key of -1 means "reload the current key". If the current key is also -1, as on a fresh
    ''' object, the function returns False without touching any field or strErrorMsg.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '==========================================
        'Ver 1.0 Check Ok
        '从数据库装载一个读取对象数据Key
        '==========================================
        On Error GoTo l1
        Dim bReturn As Boolean = False

        ' Only negatives are rejected, so a key of 0 goes on to the SELECT.
        If lKey < 0 Then lKey = lScheduleVoyID
        If lKey < 0 Then
            'Error Massage
            Return False
        End If

        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB returns False both when no row matches and when reading fails. In
            ' both cases control drops to l1, which clears the object.
            If LoadDataFromDB(lKey) = True Then
                lScheduleVoyID = lKey
                bReturn = True
            Else
                '加载数据失败,或没有数据
                GoTo l1
            End If
        Else
            '没有数据库联结!
            strErrorMsg = "没有数据库联结!"
            GoTo l1
        End If

        ' The fields were filled directly, not through the setters, so the status is still what it
        ' was before. It is set here only once the load has fully succeeded.
        lObjStatus = SysConst.SysObjStatusConstants.DB_VALUE_FROMDB
        Return bReturn
l1:
        ' The object is wiped on any failure: unsaved edits are lost, the key becomes -1 and the
        ' status becomes NEW, so a following SaveToDB would insert an empty row.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved copy. Example: on an object holding row 7, CopyFromDB(12)
    ''' loads row 12's fields, sets the key to -1 and the status to NEW, and the next SaveToDB
    ''' inserts them as a new row with its own key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '==========================================
        'Ver 1.0 Check Ok
        '从数据库装载一个写入的对象数据
        '作用是拷贝一个对象的数据到另一个对象中
        '==========================================
        If lKey < 0 Then lKey = lScheduleVoyID

        If lKey < 0 Then
            'Error Massage
            Return False
        End If

        ' If this key is already loaded and unchanged, the fields are not read again. Only the
        ' status flips to NEW, so the next SaveToDB inserts a second row with the same data.
        ' lScheduleVoyID becomes -1 as below until that insert sets the new one.
        If lKey = lScheduleVoyID And lObjStatus = SysConst.SysObjStatusConstants.DB_VALUE_FROMDB Then
            lScheduleVoyID = -1
            lObjStatus = SysConst.SysObjStatusConstants.DB_VALUE_NEW
            Return True
        End If

        '加载数据
        If LoadFromDB(lKey) = True Then
            '装载主档主建
            lScheduleVoyID = -1 '数据来自于读取的记录,所以为一个新的记录
            lObjStatus = SysConst.SysObjStatusConstants.DB_VALUE_NEW

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The connection check comes before the status switch, so even an unchanged FROMDB object
    ''' returns False when the server is disconnected.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        '==========================================
        'Ver 1.0 Check Ok
        '当对象发生改变时,存储设置内容到数据库
        '==========================================
        On Error GoTo l1
        Dim bReturn As Boolean
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.DB_VALUE_NEW '新增对象
                    Dim strSQL As String
                    strSQL = GetInsertSQL()
                    ' The returned value is written to the key before it is checked. On failure
                    ' the key holds that value, zero or negative, rather than -1.
                    lScheduleVoyID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only a positive value counts as a new key. Zero or a negative value leaves
                    ' the status NEW, so the same insert is attempted again on the next save.
                    If lScheduleVoyID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.DB_VALUE_FROMDB
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo l1
                    End If

                ' The UPDATE is aimed at the current lScheduleVoyID. If that key was changed
                ' through ScheduleVoyID, a different row is overwritten.
                Case SysConst.SysObjStatusConstants.DB_VALUE_UPDATE '对象被装载后发生改变
                    Dim strSQL As String
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysConst.SysObjStatusConstants.DB_VALUE_FROMDB
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo l1
                    End If
                ' Nothing changed since the load or the last save, so no SQL is sent.
                Case SysConst.SysObjStatusConstants.DB_VALUE_FROMDB '从数据库装入没有发生改变
                    Return True
                ' DELETE or any unexpected status ends here as a failure.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo l1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo l1
        End If
l1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes by the given key or, when none is given, by the current one. Whatever key was
    ''' deleted, this object is then cleared. Example: on an object holding row 7, Delete(12)
    ''' removes row 12 and still resets this object to key -1.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '==========================================
        '删除一个数据库的数据
        '==========================================
        On Error GoTo l1

        If lKey < 0 Then lKey = lScheduleVoyID

        ' Before the rest of the code runs, a key of -1 with no loaded row stops here with a
        ' prompt text in strErrorMsg.
        If lKey < 0 Then
            Dim bReturn As Boolean = False
            strErrorMsg = "请输入编号!"
            'Error Massage
            Return (bReturn)
        End If

        Dim bReturn2 As Boolean = False
        If G_objService.DB_IsConnect = True Then
            Dim strSQL As String = "Delete From VslScheduleVoy Where ScheduleVoyID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' ClearData below sets NEW again and also resets the key, so the object cannot
                ' update the deleted row afterwards.
                lObjStatus = SysConst.SysObjStatusConstants.DB_VALUE_NEW
                bReturn2 = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo l1
            End If
            bReturn2 = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo l1
        End If

        ClearData()
        Return bReturn2

l1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads one row by key into the fields, bypassing the setters so the status is not touched;
    ''' the caller sets it. Integer columns pass through SB_MyVal and text columns through SB_MyTrim
    ''' before assignment.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        '==========================================
        'Ver 1.0 Cheke Ok
        '将数据从数据库读入该对象中
        '==========================================
        On Error GoTo l0
        Dim bReturn As Boolean

        Dim rsTmp As ADODB.Recordset
        '打开一个RecordSet
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From VslScheduleVoy Where ScheduleVoyID = " & lKey, False)

        ' No matching row is reported as False with no text added to strErrorMsg. LoadFromDB then
        ' clears the object.
        If rsTmp.EOF() = True Then
            bReturn = False
            rsTmp.Close()
            Return bReturn
        End If

        ' If a field read below fails partway, the fields already assigned keep the new row's
        ' values until LoadFromDB clears the object.
        bReturn = True
        '主档设置
        lScheduleIndex = G_objService.SB_MyVal(rsTmp.Fields("ScheduleIndex").Value)
        strVoyageCode = G_objService.SB_MyTrim(rsTmp.Fields("VoyageCode").Value)
        strVoyDays = G_objService.SB_MyTrim(rsTmp.Fields("VoyDays").Value)
        strShippingTime = G_objService.SB_MyTrim(rsTmp.Fields("ShippingTime").Value)
        strDischargeNote = G_objService.SB_MyTrim(rsTmp.Fields("DischargeNote").Value)
        strVoyNote = G_objService.SB_MyTrim(rsTmp.Fields("VoyNote").Value)
        strLdPortNo = G_objService.SB_MyTrim(rsTmp.Fields("LdPortNo").Value)
        strDisPortNo = G_objService.SB_MyTrim(rsTmp.Fields("DisPortNo").Value)
        strDelPortNo = G_objService.SB_MyTrim(rsTmp.Fields("DelPortNo").Value)
        lPlaneType = G_objService.SB_MyVal(rsTmp.Fields("PlaneType").Value)
        strPlaneModeName = G_objService.SB_MyTrim(rsTmp.Fields("PlaneModeName").Value)
        strSubVoyageCode = G_objService.SB_MyTrim(rsTmp.Fields("SubVoyageCode").Value)
        strSubCarrierNo = G_objService.SB_MyTrim(rsTmp.Fields("SubCarrierNo").Value)
        strShippingHour = G_objService.SB_MyTrim(rsTmp.Fields("ShippingHour").Value)
        lPlaneModeType = G_objService.SB_MyVal(rsTmp.Fields("PlaneModeType").Value)
        lVilidFlag = G_objService.SB_MyVal(rsTmp.Fields("VilidFlag").Value)
        lVoyDaysIdx = G_objService.SB_MyVal(rsTmp.Fields("VoyDaysIdx").Value)
        strDeliveryNo = G_objService.SB_MyTrim(rsTmp.Fields("DeliveryNo").Value)
        rsTmp.Close()

        Return bReturn
l0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset may be Nothing if the SELECT itself failed, or may already be closed. It
        ' is closed only when it exists and is still open.
        If Not rsTmp Is Nothing AndAlso rsTmp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTmp.Close()
        Return False
    End Function

    ''' <summary>
    ''' Writes every column back. Text values go through SB_FormatSQLString inside single quotes,
    ''' and integers go unquoted. Example: ScheduleIndex 3 becomes ScheduleIndex=3, and PlaneType 1
    ''' becomes PlaneType=1.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        '==========================================
        ' 获得VslScheduleVoy的Update SQL
        '==========================================
        Dim strUpdateSQL As String
        strUpdateSQL = "Update VslScheduleVoy Set "
        strUpdateSQL = strUpdateSQL & "ScheduleIndex=" & lScheduleIndex & ","
        strUpdateSQL = strUpdateSQL & "VoyageCode='" & G_objService.SB_FormatSQLString(strVoyageCode) & "',"
        strUpdateSQL = strUpdateSQL & "VoyDays='" & G_objService.SB_FormatSQLString(strVoyDays) & "',"
        strUpdateSQL = strUpdateSQL & "ShippingTime='" & G_objService.SB_FormatSQLString(strShippingTime) & "',"
        strUpdateSQL = strUpdateSQL & "DischargeNote='" & G_objService.SB_FormatSQLString(strDischargeNote) & "',"
        strUpdateSQL = strUpdateSQL & "VoyNote='" & G_objService.SB_FormatSQLString(strVoyNote) & "',"
        strUpdateSQL = strUpdateSQL & "LdPortNo='" & G_objService.SB_FormatSQLString(strLdPortNo) & "',"
        strUpdateSQL = strUpdateSQL & "DisPortNo='" & G_objService.SB_FormatSQLString(strDisPortNo) & "',"
        strUpdateSQL = strUpdateSQL & "DelPortNo='" & G_objService.SB_FormatSQLString(strDelPortNo) & "',"
        strUpdateSQL = strUpdateSQL & "PlaneType=" & lPlaneType & ","
        strUpdateSQL = strUpdateSQL & "PlaneModeName='" & G_objService.SB_FormatSQLString(strPlaneModeName) & "',"
        strUpdateSQL = strUpdateSQL & "SubVoyageCode='" & G_objService.SB_FormatSQLString(strSubVoyageCode) & "',"
        strUpdateSQL = strUpdateSQL & "SubCarrierNo='" & G_objService.SB_FormatSQLString(strSubCarrierNo) & "',"
        strUpdateSQL = strUpdateSQL & "ShippingHour='" & G_objService.SB_FormatSQLString(strShippingHour) & "',"
        strUpdateSQL = strUpdateSQL & "PlaneModeType=" & lPlaneModeType & ","
        strUpdateSQL = strUpdateSQL & "VilidFlag=" & lVilidFlag & ","
        strUpdateSQL = strUpdateSQL & "VoyDaysIdx=" & lVoyDaysIdx & ","
        strUpdateSQL = strUpdateSQL & "DeliveryNo='" & G_objService.SB_FormatSQLString(strDeliveryNo) & "'"
        ' SaveToDB builds this statement only for UPDATE status, which is reached from a loaded
        ' row, so the key here normally belongs to an existing row.
        strUpdateSQL = strUpdateSQL & " Where ScheduleVoyID=" & lScheduleVoyID
        GetUpdateSQL = strUpdateSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order, one value for each column. A
    ''' new field must be added to both lists, and also to GetUpdateSQL, LoadDataFromDB and
    ''' ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        '==========================================
        ' 获得VslScheduleVoy的Insert SQL
        '==========================================

        Dim strInsertSQL As String
        ' ScheduleVoyID is not in the column list. SaveToDB takes the new key from the value
        ' DB_GetInsertID returns.
        strInsertSQL = "Insert Into VslScheduleVoy ("
        strInsertSQL = strInsertSQL & "ScheduleIndex,"
        strInsertSQL = strInsertSQL & "VoyageCode,"
        strInsertSQL = strInsertSQL & "VoyDays,"
        strInsertSQL = strInsertSQL & "ShippingTime,"
        strInsertSQL = strInsertSQL & "DischargeNote,"
        strInsertSQL = strInsertSQL & "VoyNote,"
        strInsertSQL = strInsertSQL & "LdPortNo,"
        strInsertSQL = strInsertSQL & "DisPortNo,"
        strInsertSQL = strInsertSQL & "DelPortNo,"
        strInsertSQL = strInsertSQL & "PlaneType,"
        strInsertSQL = strInsertSQL & "PlaneModeName,"
        strInsertSQL = strInsertSQL & "SubVoyageCode,"
        strInsertSQL = strInsertSQL & "SubCarrierNo,"
        strInsertSQL = strInsertSQL & "ShippingHour,"
        strInsertSQL = strInsertSQL & "PlaneModeType,"
        strInsertSQL = strInsertSQL & "VilidFlag,"
        strInsertSQL = strInsertSQL & "VoyDaysIdx,"
        strInsertSQL = strInsertSQL & "DeliveryNo"
        strInsertSQL = strInsertSQL & ") Values("
        ' Integer values are added without quotes, and each string value sits between the quote
        ' pairs around SB_FormatSQLString.
        strInsertSQL = strInsertSQL & lScheduleIndex & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strVoyageCode) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strVoyDays) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strShippingTime) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strDischargeNote) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strVoyNote) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strLdPortNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strDisPortNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strDelPortNo) & "',"
        strInsertSQL = strInsertSQL & lPlaneType & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strPlaneModeName) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strSubVoyageCode) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strSubCarrierNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strShippingHour) & "',"
        strInsertSQL = strInsertSQL & lPlaneModeType & ","
        strInsertSQL = strInsertSQL & lVilidFlag & ","
        strInsertSQL = strInsertSQL & lVoyDaysIdx & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryNo) & "'"
        strInsertSQL = strInsertSQL & ")"
        GetInsertSQL = strInsertSQL
    End Function

    ''' <summary>
    ''' Resets the object to a blank new record: status NEW, key -1, integer fields 0 and text
    ''' fields "". It is public so a caller can reuse one instance for another record, and
    ''' LoadFromDB, Delete and the constructor all rely on it.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '==========================================
        ' 清除VslScheduleVoy的数据
        '==========================================
        lObjStatus = SysConst.SysObjStatusConstants.DB_VALUE_NEW
        lScheduleVoyID = -1
        lScheduleIndex = 0
        strVoyageCode = ""
        strVoyDays = ""
        strShippingTime = ""
        strDischargeNote = ""
        strVoyNote = ""
        strLdPortNo = ""
        strDisPortNo = ""
        strDelPortNo = ""
        lPlaneType = 0
        strPlaneModeName = ""
        strSubVoyageCode = ""
        strSubCarrierNo = ""
        strShippingHour = ""
        lPlaneModeType = 0
        lVilidFlag = 0
        lVoyDaysIdx = 0
        strDeliveryNo = ""
    End Sub

    ''' <summary>
    ''' Holds the defaults for a new object, which here are exactly the ClearData values.
    ''' </summary>
    Private Sub SetDefaultNew()
        '==========================================
        ' 设置缺省值
        '==========================================
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only a loaded, unchanged object (FROMDB) becomes UPDATE. NEW stays NEW, so editing an
    ''' unsaved object still ends in an insert. UPDATE and DELETE also stay as they are. Example:
    ''' after LoadFromDB(7), setting VoyNote to a new text moves FROMDB to UPDATE, and a second edit
    ''' leaves it UPDATE.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '==========================================
        ' 对象未装载,改变对象
        '==========================================
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.DB_VALUE_NEW
                '保持
            Case SysConst.SysObjStatusConstants.DB_VALUE_UPDATE
                '保持
            Case SysConst.SysObjStatusConstants.DB_VALUE_FROMDB
                lObjStatus = SysConst.SysObjStatusConstants.DB_VALUE_UPDATE
            Case SysConst.SysObjStatusConstants.DB_VALUE_DELETE
                '保持
        End Select
    End Sub
End Class
