''' <summary>
''' Holds one row of the ConMInOut table in memory and moves it to and from the database through
''' G_objService. Each field property writes a private backing field and, only on a real change,
''' calls ChangeObjStatus, which moves a Read object to Update. SaveToDB then reads lObjStatus to
''' decide whether to send an INSERT (New), an UPDATE (Update) or nothing (Read). LoadFromDB fills
''' the fields through LoadDataFromDB and marks the object Read. CopyFromDB does the same but drops
''' the key and marks it New, so the next save inserts a duplicate row. Delete removes the row and
''' resets the object through ClearData, and every database method returns False and appends text to
''' ErrorMessage on failure.
''' </summary>
Public Class ConMInOut
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Persistence state that SaveToDB switches on. ClearData sets it to New, a successful load or
    ''' save sets it to Read, and ChangeObjStatus moves Read to Update.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Every failing path appends to this text, and no shown code resets it, so it can still hold
    ''' messages from earlier failures in front of the latest one.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. A value of -1 means no row yet (set by ClearData and CopyFromDB),
    ''' and the lKey &lt; 0 checks treat it as "no key". It is the WHERE key for both update and
    ''' delete.
    ''' </summary>
    Private lConMInOutID As Integer
    Private lOrderBillID As Integer
    Private strConDRCode As String
    Private strConOrderBillCode As String
    Private strContainerTypeNo As String
    Private strVessleName As String
    Private strVoyage As String
    Private strCustomerNo As String
    Private strInOwnerName As String
    Private lInFullEmptyFlag As Integer
    Private strInTruckName As String
    Private strInTruckCode As String
    Private strSealCode As String
    Private strDischargePortName As String
    Private lMaxWeight As Integer
    Private lConWeight As Integer
    Private lConTotalWeight As Integer
    Private strDepartmentNo As String
    Private dtIntDate As Date
    Private strInOpNo As String
    Private strOutTruckName As String
    Private strOutTruckCode As String
    Private lOutFullEmptyFlag As Integer
    Private dtOutDate As Date
    Private strOutDirection As String
    Private strOutOpNo As String
    Private strInNote As String
    Private strOutNote As String
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private strContainerCode As String

    ''' <summary>
    ''' Starts from the ClearData defaults: status New, both IDs -1, numbers 0, strings empty and
    ''' dates 1900-01-01.
    ''' </summary>
    Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the service only when DB_IsConnect is True. A disconnected service leaves
    ''' G_objService unchanged and returns False. LoadFromDB, SaveToDB and Delete all dereference
    ''' G_objService, so it must already hold a service before they are called.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The setter assigns directly and skips ChangeObjStatus, so a caller can force a state. For
    ''' example, setting Update makes the next SaveToDB send an UPDATE even if no field changed.
    ''' </summary>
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
    ''' <summary>
    ''' Returns the accumulated text from strErrorMsg, including any runtime error description
    ''' appended by the handlers.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' Unlike the field properties below, setting the key neither compares nor changes the status.
    ''' On a Read object, assigning a new ID and saving sends nothing. On an Update object, it
    ''' changes which row the UPDATE's WHERE clause targets.
    ''' </summary>
    Public Property ConMInOutID() As Integer
        'Id
        Get
            ConMInOutID = lConMInOutID
        End Get
        Set(ByVal Value As Integer)
            lConMInOutID = Value
        End Set
    End Property
    Public Property OrderBillID() As Integer
        'OrderBillID
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' A value is stored and ChangeObjStatus is called only when it actually differs. For
            ' example, on a Read object with OrderBillID 5, setting 5 keeps it Read, while setting
            ' 6 moves it to Update. Every following field property uses the same pattern.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConDRCode() As String
        'ConDRCode
        Get
            ConDRCode = strConDRCode
        End Get
        Set(ByVal Value As String)
            ' The VB string <> operator treats Nothing and "" as equal, so replacing an empty
            ' string with Nothing does not count as a change.
            If strConDRCode <> Value Then
                strConDRCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConOrderBillCode() As String
        'ConOrderBillCode
        Get
            ConOrderBillCode = strConOrderBillCode
        End Get
        Set(ByVal Value As String)
            If strConOrderBillCode <> Value Then
                strConOrderBillCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ContainerTypeNo() As String
        'ContainerTypeNo
        Get
            ContainerTypeNo = strContainerTypeNo
        End Get
        Set(ByVal Value As String)
            If strContainerTypeNo <> Value Then
                strContainerTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VessleName() As String
        'VessleName
        Get
            VessleName = strVessleName
        End Get
        Set(ByVal Value As String)
            If strVessleName <> Value Then
                strVessleName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Voyage() As String
        'Voyage
        Get
            Voyage = strVoyage
        End Get
        Set(ByVal Value As String)
            If strVoyage <> Value Then
                strVoyage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerNo() As String
        'CustomerNo
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InOwnerName() As String
        'InOwnerName
        Get
            InOwnerName = strInOwnerName
        End Get
        Set(ByVal Value As String)
            If strInOwnerName <> Value Then
                strInOwnerName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InFullEmptyFlag() As Integer
        'InFullEmptyFlag
        Get
            InFullEmptyFlag = lInFullEmptyFlag
        End Get
        Set(ByVal Value As Integer)
            If lInFullEmptyFlag <> Value Then
                lInFullEmptyFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InTruckName() As String
        'InTruckName
        Get
            InTruckName = strInTruckName
        End Get
        Set(ByVal Value As String)
            If strInTruckName <> Value Then
                strInTruckName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InTruckCode() As String
        'InTruckCode
        Get
            InTruckCode = strInTruckCode
        End Get
        Set(ByVal Value As String)
            If strInTruckCode <> Value Then
                strInTruckCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SealCode() As String
        'SealCode
        Get
            SealCode = strSealCode
        End Get
        Set(ByVal Value As String)
            If strSealCode <> Value Then
                strSealCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DischargePortName() As String
        'DischargePortName
        Get
            DischargePortName = strDischargePortName
        End Get
        Set(ByVal Value As String)
            If strDischargePortName <> Value Then
                strDischargePortName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MaxWeight() As Integer
        'MaxWeight
        Get
            MaxWeight = lMaxWeight
        End Get
        Set(ByVal Value As Integer)
            If lMaxWeight <> Value Then
                lMaxWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConWeight() As Integer
        'ConWeight
        Get
            ConWeight = lConWeight
        End Get
        Set(ByVal Value As Integer)
            If lConWeight <> Value Then
                lConWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConTotalWeight() As Integer
        'ConTotalWeight
        Get
            ConTotalWeight = lConTotalWeight
        End Get
        Set(ByVal Value As Integer)
            If lConTotalWeight <> Value Then
                lConTotalWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        'DepartmentNo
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
    Public Property IntDate() As Date
        'IntDate
        Get
            IntDate = dtIntDate
        End Get
        Set(ByVal Value As Date)
            ' The comparison uses the full Date value, but the SQL builders format dates to whole
            ' seconds. A change of only a fraction of a second still marks the object Update, yet
            ' the same text is written.
            If dtIntDate <> Value Then
                dtIntDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InOpNo() As String
        'InOpNo
        Get
            InOpNo = strInOpNo
        End Get
        Set(ByVal Value As String)
            If strInOpNo <> Value Then
                strInOpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutTruckName() As String
        'OutTruckName
        Get
            OutTruckName = strOutTruckName
        End Get
        Set(ByVal Value As String)
            If strOutTruckName <> Value Then
                strOutTruckName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutTruckCode() As String
        'OutTruckCode
        Get
            OutTruckCode = strOutTruckCode
        End Get
        Set(ByVal Value As String)
            If strOutTruckCode <> Value Then
                strOutTruckCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutFullEmptyFlag() As Integer
        'OutFullEmptyFlag
        Get
            OutFullEmptyFlag = lOutFullEmptyFlag
        End Get
        Set(ByVal Value As Integer)
            If lOutFullEmptyFlag <> Value Then
                lOutFullEmptyFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutDate() As Date
        'OutDate
        Get
            OutDate = dtOutDate
        End Get
        Set(ByVal Value As Date)
            If dtOutDate <> Value Then
                dtOutDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutDirection() As String
        'OutDirection
        Get
            OutDirection = strOutDirection
        End Get
        Set(ByVal Value As String)
            If strOutDirection <> Value Then
                strOutDirection = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutOpNo() As String
        'OutOpNo
        Get
            OutOpNo = strOutOpNo
        End Get
        Set(ByVal Value As String)
            If strOutOpNo <> Value Then
                strOutOpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InNote() As String
        'InNote
        Get
            InNote = strInNote
        End Get
        Set(ByVal Value As String)
            If strInNote <> Value Then
                strInNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutNote() As String
        'OutNote
        Get
            OutNote = strOutNote
        End Get
        Set(ByVal Value As String)
            If strOutNote <> Value Then
                strOutNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        'MakingPersonNo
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
    Public Property MakingDate() As Date
        'MakingDate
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
    Public Property ContainerCode() As String
        'ContainerCode
        Get
            ContainerCode = strContainerCode
        End Get
        Set(ByVal Value As String)
            If strContainerCode <> Value Then
                strContainerCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Loads the row for lKey, or for the current ID when lKey is omitted. On success it stores the
    ''' key and marks the object Read. On any later failure ClearData wipes the object back to a
    ''' blank New state, so the previous data is not kept.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        'ObjStatus必须是新建状态
        On Error GoTo L1
        ' The default of -1 means "use the key already held".
        If lKey < 0 Then
            lKey = lConMInOutID
        End If
        ' A new object with ID -1 and no argument leaves here. LoadFromDB has not been assigned
        ' yet, so the result is the default False, and neither the fields nor the message change.
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False
        ' Without a connection the Chinese message reports a missing database connection, and
        ' control goes to the clearing handler.
        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB returns False both when no row matches and when a read fails, and
            ' both cases take the clearing path.
            If LoadDataFromDB(lKey) = False Then
                GoTo L1
            End If
            ' The key is stored only here, after the read succeeds, because LoadDataFromDB fills
            ' every field except the key.
            lConMInOutID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' LoadDataFromDB writes the backing fields directly and bypasses the setters, so the
        ' object still carries its old status until this line marks it Read. Later property
        ' changes then move it to Update.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusRead
        Exit Function
L1:
        ClearData()
        ' ErrorToString() adds the current runtime error text after any message set above.
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function
    ''' <summary>
    ''' Returns the object with a row's values but with ID -1 and status New. The next SaveToDB
    ''' therefore inserts a new row holding the same data instead of updating the source row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        'CopyFromDB函数是把数据读入对象中，并且把对象状态并为复制状态
        '这种状态一样也可以保存数据库。通常用于数新建数据对象
        'ObjStatus必须是新建状态
        If lKey < 0 Then
            ' Uses the same key defaulting as LoadFromDB.
            lKey = lConMInOutID
        End If
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        ElseIf lKey = lConMInOutID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusRead Then
            ' Shortcut with no database read. Suppose the object was loaded as ID 42 and is still
            ' Read. CopyFromDB() or CopyFromDB(42) sets the ID to -1 and the status to New, and
            ' SaveToDB then inserts and takes the new ID from DB_GetInsertID. If the object is in
            ' Update state with the same key, this branch is skipped and the row is reloaded, so
            ' unsaved edits are discarded.
            lConMInOutID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
            Exit Function
        ElseIf LoadFromDB(lKey) = True Then
            ' Overrides the Read status and the real key that LoadFromDB just set.
            lConMInOutID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            ' In this case LoadFromDB has already cleared the object and appended its error text.
            CopyFromDB = False
        End If
        Exit Function
    End Function

    ''' <summary>
    ''' Chooses the action from lObjStatus. A successful insert or update leaves the object Read.
    ''' Any failure returns False with appended text and keeps the fields and status as they were,
    ''' so the caller can retry the save.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        'Desc:保存数据
        '当对象状态是SysObjStatusNew时，为插入数据，
        '当对象状态是SysObjStatusUpdate时，为更新数据，
        '当对象状态是SysObjStatusRead时，不做任何操作，其它情况会复报错
        On Error GoTo L2
        '已经连接
        If G_objService.DB_IsConnect = True Then
            Dim strUpdateSQL As String
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                    ' The INSERT omits ConMInOutID, so the key comes from the value DB_GetInsertID
                    ' returns.
                    strUpdateSQL = GetInsertSQL()
                    ' The returned value is stored before it is checked, so after a failed insert
                    ' lConMInOutID holds that non-positive value instead of -1.
                    lConMInOutID = G_objService.DB_GetInsertID(strUpdateSQL, False)
                    ' Only a positive returned ID counts as success.
                    If lConMInOutID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusRead
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusUpdate
                    ' Every column is rewritten, whichever properties changed, for the row whose
                    ' ID is in lConMInOutID.
                    strUpdateSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strUpdateSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusRead
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' Read means nothing has changed since the last load or save, so no statement is
                ' sent and the result is still True.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusRead
                    SaveToDB = True
                    Exit Function
                ' Any other status, such as NoData set through the ObjStatus property, is refused
                ' with a state error message. ChangeObjStatus never moves an object out of NoData.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        Exit Function
L2:
        ' The L2 handler does not call ClearData, unlike the one in LoadFromDB.
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
        Exit Function
    End Function


    ''' <summary>
    ''' Deletes the row for lKey, or for the current ID when lKey is omitted. On success ClearData
    ''' resets this object, even when lKey named a different row from the one it holds.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        'Delete函数在删除数据库同时会初始化对象
        '所以在调用之后立即会处于无数据状态
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lConMInOutID
        End If
        ' When no usable key exists, the message asks the caller to supply an ID, and nothing is
        ' sent.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' The integer key is concatenated directly into the WHERE clause.
            Dim strDeleteSQL As String = "Delete From ConMInOut Where ConMInOutID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strDeleteSQL, False) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only after a successful delete. It leaves ID -1, status New and all default
        ' values, as the leading comment describes.
        ClearData()
        Exit Function
L1:
        ' On failure the fields are left intact, so the object still describes the row that was
        ' not deleted.
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
        Exit Function
    End Function

    ''' <summary>
    ''' Reads one row into the private fields only. It sets neither lConMInOutID nor lObjStatus,
    ''' because LoadFromDB sets both after a successful read.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        LoadDataFromDB = False
        Dim rsData As ADODB.Recordset = Nothing
        ' The SELECT returns every column of the row with the given integer key.
        rsData = G_objService.DB_ExecSelectSQL("Select * From ConMInOut Where ConMInOutID = " & lKey, False)

        ' EOF on a freshly opened recordset means no row has that key. The recordset is closed and
        ' False is returned without adding any message text.
        If rsData.EOF = True Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If

        ' The result is set to True before the fields are read. If any read raises an error, the
        ' L0 handler sets it back to False.
        LoadDataFromDB = True

        ' Integer columns pass through SB_MyVal and then CInt. A value outside the Integer range
        ' raises an overflow that L0 catches. The fields assigned up to that point stay in place
        ' until LoadFromDB calls ClearData.
        lOrderBillID = CInt(G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value))
        ' Text columns pass through SB_MyTrim before they are stored.
        strConDRCode = G_objService.SB_MyTrim(rsData.Fields("ConDRCode").Value)
        strConOrderBillCode = G_objService.SB_MyTrim(rsData.Fields("ConOrderBillCode").Value)
        strContainerTypeNo = G_objService.SB_MyTrim(rsData.Fields("ContainerTypeNo").Value)
        strVessleName = G_objService.SB_MyTrim(rsData.Fields("VessleName").Value)
        strVoyage = G_objService.SB_MyTrim(rsData.Fields("Voyage").Value)
        strCustomerNo = G_objService.SB_MyTrim(rsData.Fields("CustomerNo").Value)
        strInOwnerName = G_objService.SB_MyTrim(rsData.Fields("InOwnerName").Value)
        lInFullEmptyFlag = CInt(G_objService.SB_MyVal(rsData.Fields("InFullEmptyFlag").Value))
        strInTruckName = G_objService.SB_MyTrim(rsData.Fields("InTruckName").Value)
        strInTruckCode = G_objService.SB_MyTrim(rsData.Fields("InTruckCode").Value)
        strSealCode = G_objService.SB_MyTrim(rsData.Fields("SealCode").Value)
        strDischargePortName = G_objService.SB_MyTrim(rsData.Fields("DischargePortName").Value)
        lMaxWeight = CInt(G_objService.SB_MyVal(rsData.Fields("MaxWeight").Value))
        lConWeight = CInt(G_objService.SB_MyVal(rsData.Fields("ConWeight").Value))
        lConTotalWeight = CInt(G_objService.SB_MyVal(rsData.Fields("ConTotalWeight").Value))
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        ' Date columns pass through DB_MyDate before they are stored.
        dtIntDate = G_objService.DB_MyDate(rsData.Fields("IntDate").Value)
        strInOpNo = G_objService.SB_MyTrim(rsData.Fields("InOpNo").Value)
        strOutTruckName = G_objService.SB_MyTrim(rsData.Fields("OutTruckName").Value)
        strOutTruckCode = G_objService.SB_MyTrim(rsData.Fields("OutTruckCode").Value)
        lOutFullEmptyFlag = CInt(G_objService.SB_MyVal(rsData.Fields("OutFullEmptyFlag").Value))
        dtOutDate = G_objService.DB_MyDate(rsData.Fields("OutDate").Value)
        strOutDirection = G_objService.SB_MyTrim(rsData.Fields("OutDirection").Value)
        strOutOpNo = G_objService.SB_MyTrim(rsData.Fields("OutOpNo").Value)
        strInNote = G_objService.SB_MyTrim(rsData.Fields("InNote").Value)
        strOutNote = G_objService.SB_MyTrim(rsData.Fields("OutNote").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strContainerCode = G_objService.SB_MyTrim(rsData.Fields("ContainerCode").Value)
        ' On the success path the recordset is closed here.
        rsData.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' The recordset is closed only if it exists and is open. If DB_ExecSelectSQL itself
        ' failed, rsData is still Nothing, and the handler must not raise a second error.
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then
            rsData.Close()
        End If
        LoadDataFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Builds an UPDATE that writes every column from the current backing fields. GetInsertSQL must
    ''' format each column the same way.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update ConMInOut Set "
        ' Integer fields are written unquoted with CStr.
        strSQL = strSQL + "OrderBillID=" + CStr(lOrderBillID) + ","
        ' Text fields go through SB_FormatSQLString and are wrapped in single quotes.
        strSQL = strSQL + "ConDRCode='" + G_objService.SB_FormatSQLString(strConDRCode) + "',"
        strSQL = strSQL + "ConOrderBillCode='" + G_objService.SB_FormatSQLString(strConOrderBillCode) + "',"
        strSQL = strSQL + "ContainerTypeNo='" + G_objService.SB_FormatSQLString(strContainerTypeNo) + "',"
        strSQL = strSQL + "VessleName='" + G_objService.SB_FormatSQLString(strVessleName) + "',"
        strSQL = strSQL + "Voyage='" + G_objService.SB_FormatSQLString(strVoyage) + "',"
        strSQL = strSQL + "CustomerNo='" + G_objService.SB_FormatSQLString(strCustomerNo) + "',"
        strSQL = strSQL + "InOwnerName='" + G_objService.SB_FormatSQLString(strInOwnerName) + "',"
        strSQL = strSQL + "InFullEmptyFlag=" + CStr(lInFullEmptyFlag) + ","
        strSQL = strSQL + "InTruckName='" + G_objService.SB_FormatSQLString(strInTruckName) + "',"
        strSQL = strSQL + "InTruckCode='" + G_objService.SB_FormatSQLString(strInTruckCode) + "',"
        strSQL = strSQL + "SealCode='" + G_objService.SB_FormatSQLString(strSealCode) + "',"
        strSQL = strSQL + "DischargePortName='" + G_objService.SB_FormatSQLString(strDischargePortName) + "',"
        strSQL = strSQL + "MaxWeight=" + CStr(lMaxWeight) + ","
        strSQL = strSQL + "ConWeight=" + CStr(lConWeight) + ","
        strSQL = strSQL + "ConTotalWeight=" + CStr(lConTotalWeight) + ","
        strSQL = strSQL + "DepartmentNo='" + G_objService.SB_FormatSQLString(strDepartmentNo) + "',"
        ' Dates are written as quoted text in yyyy-MM-dd HH:mm:ss form. For example, the ClearData
        ' default becomes '1900-01-01 00:00:00'.
        strSQL = strSQL + "IntDate='" + Format(dtIntDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "InOpNo='" + G_objService.SB_FormatSQLString(strInOpNo) + "',"
        strSQL = strSQL + "OutTruckName='" + G_objService.SB_FormatSQLString(strOutTruckName) + "',"
        strSQL = strSQL + "OutTruckCode='" + G_objService.SB_FormatSQLString(strOutTruckCode) + "',"
        strSQL = strSQL + "OutFullEmptyFlag=" + CStr(lOutFullEmptyFlag) + ","
        strSQL = strSQL + "OutDate='" + Format(dtOutDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "OutDirection='" + G_objService.SB_FormatSQLString(strOutDirection) + "',"
        strSQL = strSQL + "OutOpNo='" + G_objService.SB_FormatSQLString(strOutOpNo) + "',"
        strSQL = strSQL + "InNote='" + G_objService.SB_FormatSQLString(strInNote) + "',"
        strSQL = strSQL + "OutNote='" + G_objService.SB_FormatSQLString(strOutNote) + "',"
        strSQL = strSQL + "MakingPersonNo='" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        strSQL = strSQL + "MakingDate='" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "',"
        ' The last column has no trailing comma, because the WHERE clause follows directly.
        strSQL = strSQL + "ContainerCode='" + G_objService.SB_FormatSQLString(strContainerCode) + "'"
        ' The UPDATE targets the ID held at save time, which may differ from the loaded row if the
        ' ConMInOutID property was changed.
        strSQL = strSQL + " Where ConMInOutID=" + CStr(lConMInOutID)
        GetUpdateSQL = strSQL
    End Function


    ''' <summary>
    ''' Builds the INSERT for SaveToDB's New case. The key column is left out.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the value list are positional. A new field must be added at the same
        ' position in both lists and in GetUpdateSQL, or values will land in the wrong columns.
        strSQL = "Insert Into ConMInOut ("
        strSQL = strSQL + "OrderBillID,"
        strSQL = strSQL + "ConDRCode,"
        strSQL = strSQL + "ConOrderBillCode,"
        strSQL = strSQL + "ContainerTypeNo,"
        strSQL = strSQL + "VessleName,"
        strSQL = strSQL + "Voyage,"
        strSQL = strSQL + "CustomerNo,"
        strSQL = strSQL + "InOwnerName,"
        strSQL = strSQL + "InFullEmptyFlag,"
        strSQL = strSQL + "InTruckName,"
        strSQL = strSQL + "InTruckCode,"
        strSQL = strSQL + "SealCode,"
        strSQL = strSQL + "DischargePortName,"
        strSQL = strSQL + "MaxWeight,"
        strSQL = strSQL + "ConWeight,"
        strSQL = strSQL + "ConTotalWeight,"
        strSQL = strSQL + "DepartmentNo,"
        strSQL = strSQL + "IntDate,"
        strSQL = strSQL + "InOpNo,"
        strSQL = strSQL + "OutTruckName,"
        strSQL = strSQL + "OutTruckCode,"
        strSQL = strSQL + "OutFullEmptyFlag,"
        strSQL = strSQL + "OutDate,"
        strSQL = strSQL + "OutDirection,"
        strSQL = strSQL + "OutOpNo,"
        strSQL = strSQL + "InNote,"
        strSQL = strSQL + "OutNote,"
        strSQL = strSQL + "MakingPersonNo,"
        strSQL = strSQL + "MakingDate,"
        strSQL = strSQL + "ContainerCode"
        strSQL = strSQL + ") Values("
        ' The values follow the column order above and use the same quoting and date format as
        ' GetUpdateSQL.
        strSQL = strSQL + CStr(lOrderBillID) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strConDRCode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strConOrderBillCode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strContainerTypeNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strVessleName) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strVoyage) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strCustomerNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strInOwnerName) + "',"
        strSQL = strSQL + CStr(lInFullEmptyFlag) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strInTruckName) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strInTruckCode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strSealCode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strDischargePortName) + "',"
        strSQL = strSQL + CStr(lMaxWeight) + ","
        strSQL = strSQL + CStr(lConWeight) + ","
        strSQL = strSQL + CStr(lConTotalWeight) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strDepartmentNo) + "',"
        strSQL = strSQL + "'" + Format(dtIntDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strInOpNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strOutTruckName) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strOutTruckCode) + "',"
        strSQL = strSQL + CStr(lOutFullEmptyFlag) + ","
        strSQL = strSQL + "'" + Format(dtOutDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strOutDirection) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strOutOpNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strInNote) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strOutNote) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        strSQL = strSQL + "'" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "',"
        ' The final value closes without a comma, just before the closing parenthesis.
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strContainerCode) + "'"
        strSQL = strSQL + ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its default and the status to New. LoadFromDB's failure path, Delete's
    ''' success path and the constructor all use it.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        ' Both IDs use -1, which the lKey < 0 checks treat as "no row".
        lConMInOutID = -1
        lOrderBillID = -1
        strConDRCode = ""
        strConOrderBillCode = ""
        strContainerTypeNo = ""
        strVessleName = ""
        strVoyage = ""
        strCustomerNo = ""
        strInOwnerName = ""
        lInFullEmptyFlag = 0
        strInTruckName = ""
        strInTruckCode = ""
        strSealCode = ""
        strDischargePortName = ""
        lMaxWeight = 0
        lConWeight = 0
        lConTotalWeight = 0
        strDepartmentNo = ""
        ' 1900-01-01 stands for an unset date. An unsaved object that never had its dates set
        ' inserts this value.
        dtIntDate = CDate("1900-01-01")
        strInOpNo = ""
        strOutTruckName = ""
        strOutTruckCode = ""
        lOutFullEmptyFlag = 0
        dtOutDate = CDate("1900-01-01")
        strOutDirection = ""
        strOutOpNo = ""
        strInNote = ""
        strOutNote = ""
        strMakingPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        strContainerCode = ""
    End Sub

    ''' <summary>
    ''' Called only from the constructor.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Read moves to Update. New stays New, so edits to an unsaved or copied object still lead
    ''' to an INSERT. Update stays Update.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusUpdate
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusRead
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusUpdate
            ' NoData is left unchanged, so SaveToDB keeps refusing such an object after property
            ' changes.
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNoData
        End Select
    End Sub

End Class
