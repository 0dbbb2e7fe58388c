' Keeps one row of the ConMInOut table in memory as private fields and moves it to and from the
' database through the connection held in G_objService. LoadFromDB and CopyFromDB fill the fields
' from a row found by ConMInOutID, the data property setters flag edits, and SaveToDB turns the
' in-memory state into an INSERT or UPDATE built as literal SQL text, while Delete removes a row
' by ID. A status field ties these together: a load sets sosLoad, a real change through a data
' setter turns sosLoad into sosUpdate, a copy becomes sosNew, and SaveToDB picks its statement
' from that status. A connected service must be handed in through SetService before the database
' methods are used, and failures come back as a False return plus text in ErrorMessage.
Imports ADODB

''' <summary>
''' Row object for ConMInOut; the column list, the read order in LoadDataFromDB and the write order
''' in GetInsertSQL and GetUpdateSQL must be kept in step whenever a column is added or renamed.
''' </summary>
Public Class ConMInOut
    Inherits CalvoBex.SysBaseCargo

#Region "属性值声明"
    ''' <summary>
    ''' Drives SaveToDB: sosNew inserts, sosUpdate updates, sosLoad writes nothing, and any other
    ''' value fails; ClearData sets it to the raw value 0.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' ClearData leaves this untouched, and failure paths either overwrite it with a fixed message
    ''' and then append ErrorToString() or only append, so on the row-not-found path older text can
    ''' stay in front of the new.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Primary key of the row, -1 meaning no row yet; set by a successful LoadFromDB or insert,
    ''' reset to -1 by CopyFromDB and ClearData, and used as the default key for load and delete and
    ''' as the WHERE key of the UPDATE.
    ''' </summary>
    Private lConMInOutID As Integer
    Private lOrderBillID As Integer
    Private strConDRCode As String
    Private strConOrderBillCode As String
    Private strContainerTypeNo As String
    Private strVessleName As String
    Private strVoyage As String
    Private strCustomerNo As String 'C客户编号
    Private strInOwnerName As String
    Private lInFullEmptyFlag As Integer
    Private strInTruckName As String '入车名称
    Private strInTruckCode As String '入车编号
    Private strSealCode As String '封装编号
    Private strDischargePortName As String '卸货港口
    Private lMaxWeight As Integer
    Private lConWeight As Integer
    Private lConTotalWeight As Integer
    Private strDepartmentNo As String 'C部门ID
    ''' <summary>
    ''' Like the other two dates, written to SQL as text in yyyy-MM-dd HH:mm:ss form, so only whole
    ''' seconds reach the database.
    ''' </summary>
    Private dtIntDate As Date
    Private strInOpNo As String
    Private strOutTruckName As String '出车名称
    Private strOutTruckCode As String '出车编号
    Private lOutFullEmptyFlag As Integer
    Private dtOutDate As Date
    Private strOutDirection As String
    Private strOutOpNo As String
    Private strInNote As String
    Private strOutNote As String
    Private strMakingPersonNo As String 'M制单人ID
    Private dtMakingDate As Date
    Private strContainerCode As String
#End Region

    ''' <summary>
    ''' Stores the service only when its connection is already open, so a False return leaves
    ''' whatever G_objService held before; the load, save and delete paths all read G_objService.
    ''' </summary>
    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return (True)
        Else
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' The setter assigns any status without checks and without ChangeObjStatus, so a caller can
    ''' force the next SaveToDB to insert (sosNew) or update (sosUpdate).
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value

            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the data properties, setting the ID does not call ChangeObjStatus; it only changes
    ''' which row LoadFromDB(), Delete() and the UPDATE address, and a sosLoad object stays sosLoad.
    ''' </summary>
    Public Property ConMInOutID() As Integer
        Get
            ConMInOutID = lConMInOutID
        End Get
        Set(value As Integer)
            lConMInOutID = value
        End Set
    End Property


    ''' <summary>
    ''' Every data setter follows this pattern: compare, store only on a real change, then
    ''' ChangeObjStatus, so assigning the value already held keeps a freshly loaded object in
    ''' sosLoad and SaveToDB then writes nothing.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(value As Integer)
            If lOrderBillID <> value Then
                lOrderBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConDRCode() As String
        Get
            ConDRCode = strConDRCode
        End Get
        Set(value As String)
            ' VB's String <> treats Nothing and an empty string as equal, so setting "" on a field
            ' holding Nothing does not count as a change.
            If strConDRCode <> value Then
                strConDRCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConOrderBillCode() As String
        Get
            ConOrderBillCode = strConOrderBillCode
        End Get
        Set(value As String)
            If strConOrderBillCode <> value Then
                strConOrderBillCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContainerTypeNo() As String
        Get
            ContainerTypeNo = strContainerTypeNo
        End Get
        Set(value As String)
            If strContainerTypeNo <> value Then
                strContainerTypeNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleName() As String
        Get
            VessleName = strVessleName
        End Get
        Set(value As String)
            If strVessleName <> value Then
                strVessleName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Voyage() As String
        Get
            Voyage = strVoyage
        End Get
        Set(value As String)
            If strVoyage <> value Then
                strVoyage = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(value As String)
            If strCustomerNo <> value Then
                strCustomerNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InOwnerName() As String
        Get
            InOwnerName = strInOwnerName
        End Get
        Set(value As String)
            If strInOwnerName <> value Then
                strInOwnerName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InFullEmptyFlag() As Integer
        Get
            InFullEmptyFlag = lInFullEmptyFlag
        End Get
        Set(value As Integer)
            If lInFullEmptyFlag <> value Then
                lInFullEmptyFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InTruckName() As String
        Get
            InTruckName = strInTruckName
        End Get
        Set(value As String)
            If strInTruckName <> value Then
                strInTruckName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InTruckCode() As String
        Get
            InTruckCode = strInTruckCode
        End Get
        Set(value As String)
            If strInTruckCode <> value Then
                strInTruckCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SealCode() As String
        Get
            SealCode = strSealCode
        End Get
        Set(value As String)
            If strSealCode <> value Then
                strSealCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DischargePortName() As String
        Get
            DischargePortName = strDischargePortName
        End Get
        Set(value As String)
            If strDischargePortName <> value Then
                strDischargePortName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MaxWeight() As Integer
        Get
            MaxWeight = lMaxWeight
        End Get
        Set(value As Integer)
            If lMaxWeight <> value Then
                lMaxWeight = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConWeight() As Integer
        Get
            ConWeight = lConWeight
        End Get
        Set(value As Integer)
            If lConWeight <> value Then
                lConWeight = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConTotalWeight() As Integer
        Get
            ConTotalWeight = lConTotalWeight
        End Get
        Set(value As Integer)
            If lConTotalWeight <> value Then
                lConTotalWeight = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(value As String)
            If strDepartmentNo <> value Then
                strDepartmentNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IntDate() As Date
        Get
            IntDate = dtIntDate
        End Get
        Set(value As Date)
            ' Dates compare by exact value, so a value differing only in milliseconds still marks
            ' the object changed although the SQL text drops them.
            If dtIntDate <> value Then
                dtIntDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InOpNo() As String
        Get
            InOpNo = strInOpNo
        End Get
        Set(value As String)
            If strInOpNo <> value Then
                strInOpNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutTruckName() As String
        Get
            OutTruckName = strOutTruckName
        End Get
        Set(value As String)
            If strOutTruckName <> value Then
                strOutTruckName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutTruckCode() As String
        Get
            OutTruckCode = strOutTruckCode
        End Get
        Set(value As String)
            If strOutTruckCode <> value Then
                strOutTruckCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutFullEmptyFlag() As Integer
        Get
            OutFullEmptyFlag = lOutFullEmptyFlag
        End Get
        Set(value As Integer)
            If lOutFullEmptyFlag <> value Then
                lOutFullEmptyFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutDate() As Date
        Get
            OutDate = dtOutDate
        End Get
        Set(value As Date)
            If dtOutDate <> value Then
                dtOutDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutDirection() As String
        Get
            OutDirection = strOutDirection
        End Get
        Set(value As String)
            If strOutDirection <> value Then
                strOutDirection = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutOpNo() As String
        Get
            OutOpNo = strOutOpNo
        End Get
        Set(value As String)
            If strOutOpNo <> value Then
                strOutOpNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InNote() As String
        Get
            InNote = strInNote
        End Get
        Set(value As String)
            If strInNote <> value Then
                strInNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutNote() As String
        Get
            OutNote = strOutNote
        End Get
        Set(value As String)
            If strOutNote <> value Then
                strOutNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContainerCode() As String
        Get
            ContainerCode = strContainerCode
        End Get
        Set(value As String)
            If strContainerCode <> value Then
                strContainerCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property


#Region "系统函数"
    ''' <summary>
    ''' Example: LoadFromDB() on an object whose ID is 25 reads row 25, while LoadFromDB(7) reads
    ''' row 7 and then sets the ID to 7; a key of 0 passes the check and is queried like any other.
    ''' On a missing row, missing connection or runtime error the handler clears every field and the
    ''' status, so the object never keeps a mix of old and new values.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lConMInOutID
        ' Returns False without touching ErrorMessage when neither the argument nor the stored ID
        ' is a usable key, as on a fresh object with ID -1.
        If lKey < 0 Then LoadFromDB = False : Exit Function
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lConMInOutID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!" : GoTo L1
        End If
        ' Set only here after a full read; LoadDataFromDB assigns the private fields directly and
        ' never calls the setters, so loading itself does not produce sosUpdate.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosLoad
        Exit Function
L1:
        ClearData()
        ' Appends the text of the current runtime error, if any, after the fixed message set on
        ' the way here; ErrorToString() gives an empty string when no runtime error is pending.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Produces an unsaved duplicate: after success the fields hold the source row's values but the
    ''' ID is -1 and the status sosNew, so the next SaveToDB inserts a new row instead of touching
    ''' the source.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lConMInOutID
        ' Same negative-key rule as LoadFromDB, and likewise no message is set.
        If lKey < 0 Then CopyFromDB = False : Exit Function
        ' When the same row is already loaded and unchanged, it is not read again and only the
        ' state moves to sosNew. The ID is dropped to -1 here too, and the insert in SaveToDB
        ' sets the new row's ID.
        If lKey = lConMInOutID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosLoad Then
            lConMInOutID = -1
            CopyFromDB = True
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosNew
            Exit Function
        End If
        '先加载,再复位
        CopyFromDB = LoadFromDB(lKey)
        ' Any other case, including the same key with status sosUpdate, rereads the row, so
        ' unsaved edits are replaced by the stored values before the copy is made. When the load
        ' fails, LoadFromDB has already run ClearData, so a failed copy leaves an emptied object
        ' with status 0 rather than the data it held before.
        If CopyFromDB Then
            lConMInOutID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosNew
        End If
    End Function
    ''' <summary>
    ''' Example: after CopyFromDB the status is sosNew, so the INSERT runs and the ID returned by
    ''' DB_GetInsertID, say 42, becomes lConMInOutID with status sosLoad; a second call with no
    ''' edits then hits the sosLoad case and returns True without sending any SQL.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSql As String
        On Error GoTo L1
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.sosNew
                    strSql = GetInsertSQL()
                    lConMInOutID = G_objService.DB_GetInsertID(strSql)
                    ' A returned ID of 0 or less counts as failure; that value stays in
                    ' lConMInOutID and the status stays sosNew, so a retry attempts the insert
                    ' again.
                    If lConMInOutID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!" : GoTo L1
                    End If
                ' The UPDATE rewrites every column, not only the edited ones, keyed by
                ' lConMInOutID.
                Case CalvoBex.SysConst.SysObjStatusConstants.sosUpdate
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!" : GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so there is nothing to write.
                Case CalvoBex.SysConst.SysObjStatusConstants.sosLoad
                    SaveToDB = True
                ' Covers sosNoLoad and any other status value; a caller that wants a fresh object
                ' inserted sets ObjStatus to sosNew first.
                Case Else
                    strErrorMsg = "当前对象状态错误!" : GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!" : GoTo L1
        End If
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes by key with a plain DELETE; passing the key of a different row still clears this
    ''' object's fields afterwards, because ClearData runs on the success path whichever row was
    ''' removed.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSql As String

        On Error GoTo L1
        If lKey < 0 Then lKey = lConMInOutID
        ' Unlike LoadFromDB, this early exit replaces ErrorMessage with a fixed prompt instead of
        ' leaving it as it was.
        If lKey < 0 Then Delete = False : strErrorMsg = "请输入编号!" : Exit Function
        Delete = False
        If G_objService.DB_IsConnect Then
            strSql = "Delete From ConMInOut Where ConMInOutID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql) Then
                ' ClearData below resets the status to 0 and the ID to -1, so sosNoLoad is not the
                ' status a caller sees after a successful delete.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosNoLoad
                Delete = True
            Else
                strErrorMsg = "删除数据错误!" : GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!" : GoTo L1
        End If
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Reads the first row matching the key and copies each column into its field, numbers through
    ''' SB_MyVal, text through SB_MyTrim and dates through DB_MyDate, returning False when no row
    ''' matches. An error partway leaves earlier fields already overwritten, which LoadFromDB then
    ''' wipes with ClearData.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim ReturnData As ADODB.Recordset = Nothing

        On Error GoTo L0
        ' The Integer key is concatenated into the SQL, so key 7 gives the text Where ConMInOutID
        ' = 7.
        ReturnData = G_objService.DB_ExecSelectSQL("Select * From ConMInOut Where ConMInOutID = " & lKey)
        If ReturnData.EOF Then LoadDataFromDB = False : GoTo L2
        LoadDataFromDB = True
        lOrderBillID = G_objService.SB_MyVal(ReturnData.Fields("OrderBillID").Value)
        strConDRCode = G_objService.SB_MyTrim(ReturnData.Fields("ConDRCode").Value)
        strConOrderBillCode = G_objService.SB_MyTrim(ReturnData.Fields("ConOrderBillCode").Value)
        strContainerTypeNo = G_objService.SB_MyTrim(ReturnData.Fields("ContainerTypeNo").Value)
        strVessleName = G_objService.SB_MyTrim(ReturnData.Fields("VessleName").Value)
        strVoyage = G_objService.SB_MyTrim(ReturnData.Fields("Voyage").Value)
        strCustomerNo = G_objService.SB_MyTrim(ReturnData.Fields("CustomerNo").Value)
        strInOwnerName = G_objService.SB_MyTrim(ReturnData.Fields("InOwnerName").Value)
        lInFullEmptyFlag = G_objService.SB_MyVal(ReturnData.Fields("InFullEmptyFlag").Value)
        strInTruckName = G_objService.SB_MyTrim(ReturnData.Fields("InTruckName").Value)
        strInTruckCode = G_objService.SB_MyTrim(ReturnData.Fields("InTruckCode").Value)
        strSealCode = G_objService.SB_MyTrim(ReturnData.Fields("SealCode").Value)
        strDischargePortName = G_objService.SB_MyTrim(ReturnData.Fields("DischargePortName").Value)
        lMaxWeight = G_objService.SB_MyVal(ReturnData.Fields("MaxWeight").Value)
        lConWeight = G_objService.SB_MyVal(ReturnData.Fields("ConWeight").Value)
        lConTotalWeight = G_objService.SB_MyVal(ReturnData.Fields("ConTotalWeight").Value)
        strDepartmentNo = G_objService.SB_MyTrim(ReturnData.Fields("DepartmentNo").Value)
        dtIntDate = G_objService.DB_MyDate(ReturnData.Fields("IntDate").Value)
        strInOpNo = G_objService.SB_MyTrim(ReturnData.Fields("InOpNo").Value)
        strOutTruckName = G_objService.SB_MyTrim(ReturnData.Fields("OutTruckName").Value)
        strOutTruckCode = G_objService.SB_MyTrim(ReturnData.Fields("OutTruckCode").Value)
        lOutFullEmptyFlag = G_objService.SB_MyVal(ReturnData.Fields("OutFullEmptyFlag").Value)
        dtOutDate = G_objService.DB_MyDate(ReturnData.Fields("OutDate").Value)
        strOutDirection = G_objService.SB_MyTrim(ReturnData.Fields("OutDirection").Value)
        strOutOpNo = G_objService.SB_MyTrim(ReturnData.Fields("OutOpNo").Value)
        strInNote = G_objService.SB_MyTrim(ReturnData.Fields("InNote").Value)
        strOutNote = G_objService.SB_MyTrim(ReturnData.Fields("OutNote").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(ReturnData.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(ReturnData.Fields("MakingDate").Value)
        strContainerCode = G_objService.SB_MyTrim(ReturnData.Fields("ContainerCode").Value)
        GoTo L2
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
L2:
        ' Reached on success, no row and error alike, so the recordset is closed on every path;
        ' the Nothing check covers a failure before DB_ExecSelectSQL returned.
        If ReturnData IsNot Nothing AndAlso ReturnData.State <> ObjectStateEnum.adStateClosed Then ReturnData.Close()
    End Function
    ''' <summary>
    ''' Builds the whole UPDATE as one string: text fields pass through SB_FormatSQLString and are
    ''' wrapped in single quotes, integers are concatenated as they are, and dates are formatted as
    ''' yyyy-MM-dd HH:mm:ss inside quotes. Example: OrderBillID -1 and ConWeight 1200 give the
    ''' fragments OrderBillID=-1, and ConWeight=1200, in the SET list.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strTemp As String

        strTemp = "Update ConMInOut Set "
        strTemp = strTemp & "OrderBillID=" & lOrderBillID & ","
        strTemp = strTemp & "ConDRCode='" & G_objService.SB_FormatSQLString(strConDRCode) & "',"
        strTemp = strTemp & "ConOrderBillCode='" & G_objService.SB_FormatSQLString(strConOrderBillCode) & "',"
        strTemp = strTemp & "ContainerTypeNo='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strTemp = strTemp & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strTemp = strTemp & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strTemp = strTemp & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strTemp = strTemp & "InOwnerName='" & G_objService.SB_FormatSQLString(strInOwnerName) & "',"
        strTemp = strTemp & "InFullEmptyFlag=" & lInFullEmptyFlag & ","
        strTemp = strTemp & "InTruckName='" & G_objService.SB_FormatSQLString(strInTruckName) & "',"
        strTemp = strTemp & "InTruckCode='" & G_objService.SB_FormatSQLString(strInTruckCode) & "',"
        strTemp = strTemp & "SealCode='" & G_objService.SB_FormatSQLString(strSealCode) & "',"
        strTemp = strTemp & "DischargePortName='" & G_objService.SB_FormatSQLString(strDischargePortName) & "',"
        strTemp = strTemp & "MaxWeight=" & lMaxWeight & ","
        strTemp = strTemp & "ConWeight=" & lConWeight & ","
        strTemp = strTemp & "ConTotalWeight=" & lConTotalWeight & ","
        strTemp = strTemp & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strTemp = strTemp & "IntDate='" & Format(dtIntDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "InOpNo='" & G_objService.SB_FormatSQLString(strInOpNo) & "',"
        strTemp = strTemp & "OutTruckName='" & G_objService.SB_FormatSQLString(strOutTruckName) & "',"
        strTemp = strTemp & "OutTruckCode='" & G_objService.SB_FormatSQLString(strOutTruckCode) & "',"
        strTemp = strTemp & "OutFullEmptyFlag=" & lOutFullEmptyFlag & ","
        strTemp = strTemp & "OutDate='" & Format(dtOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "OutDirection='" & G_objService.SB_FormatSQLString(strOutDirection) & "',"
        strTemp = strTemp & "OutOpNo='" & G_objService.SB_FormatSQLString(strOutOpNo) & "',"
        strTemp = strTemp & "InNote='" & G_objService.SB_FormatSQLString(strInNote) & "',"
        strTemp = strTemp & "OutNote='" & G_objService.SB_FormatSQLString(strOutNote) & "',"
        strTemp = strTemp & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strTemp = strTemp & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Last column, so no trailing comma; the WHERE text adds its own leading space, and an
        ' object whose ID is still -1 targets ConMInOutID=-1.
        strTemp = strTemp & "ContainerCode='" & G_objService.SB_FormatSQLString(strContainerCode) & "'"
        strTemp = strTemp & " Where ConMInOutID=" & lConMInOutID
        GetUpdateSQL = strTemp
    End Function
    ''' <summary>
    ''' Lists 30 columns and then 30 values in the same order; ConMInOutID is left out, and SaveToDB
    ''' takes the new row's ID from DB_GetInsertID. A column added to one list must go at the same
    ''' position in the other.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strTemp As String

        strTemp = "Insert Into ConMInOut ("
        strTemp = strTemp & "OrderBillID,"
        strTemp = strTemp & "ConDRCode,"
        strTemp = strTemp & "ConOrderBillCode,"
        strTemp = strTemp & "ContainerTypeNo,"
        strTemp = strTemp & "VessleName,"
        strTemp = strTemp & "Voyage,"
        strTemp = strTemp & "CustomerNo,"
        strTemp = strTemp & "InOwnerName,"
        strTemp = strTemp & "InFullEmptyFlag,"
        strTemp = strTemp & "InTruckName,"
        strTemp = strTemp & "InTruckCode,"
        strTemp = strTemp & "SealCode,"
        strTemp = strTemp & "DischargePortName,"
        strTemp = strTemp & "MaxWeight,"
        strTemp = strTemp & "ConWeight,"
        strTemp = strTemp & "ConTotalWeight,"
        strTemp = strTemp & "DepartmentNo,"
        strTemp = strTemp & "IntDate,"
        strTemp = strTemp & "InOpNo,"
        strTemp = strTemp & "OutTruckName,"
        strTemp = strTemp & "OutTruckCode,"
        strTemp = strTemp & "OutFullEmptyFlag,"
        strTemp = strTemp & "OutDate,"
        strTemp = strTemp & "OutDirection,"
        strTemp = strTemp & "OutOpNo,"
        strTemp = strTemp & "InNote,"
        strTemp = strTemp & "OutNote,"
        strTemp = strTemp & "MakingPersonNo,"
        strTemp = strTemp & "MakingDate,"
        strTemp = strTemp & "ContainerCode"
        strTemp = strTemp & ") Values("
        ' Values follow the column list position by position, with the same quoting rules as
        ' GetUpdateSQL.
        strTemp = strTemp & lOrderBillID & ","
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strConDRCode) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strConOrderBillCode) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strInOwnerName) & "',"
        strTemp = strTemp & lInFullEmptyFlag & ","
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strInTruckName) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strInTruckCode) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strSealCode) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strDischargePortName) & "',"
        strTemp = strTemp & lMaxWeight & ","
        strTemp = strTemp & lConWeight & ","
        strTemp = strTemp & lConTotalWeight & ","
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strTemp = strTemp & "'" & Format(dtIntDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strInOpNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strOutTruckName) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strOutTruckCode) & "',"
        strTemp = strTemp & lOutFullEmptyFlag & ","
        strTemp = strTemp & "'" & Format(dtOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strOutDirection) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strOutOpNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strInNote) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strOutNote) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strTemp = strTemp & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strContainerCode) & "'"
        strTemp = strTemp & ")"
        GetInsertSQL = strTemp
    End Function
    ''' <summary>
    ''' Resets to the empty state used by the constructor, failed loads and successful deletes: ID
    ''' and OrderBillID -1, other numbers 0, strings empty, dates to one fixed default from CDate,
    ''' and the status to the raw value 0. ErrorMessage and G_objService are left as they are.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = 0
        lConMInOutID = -1
        ' OrderBillID also starts at -1, so an object inserted without setting it writes
        ' OrderBillID=-1.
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
    ''' A new object starts from exactly the state ClearData gives.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Only sosLoad moves, to sosUpdate; sosNew stays so edits before the first save go into the
    ''' INSERT, sosUpdate stays, sosNoLoad stays so SaveToDB still refuses it, and a status matching
    ''' no case is left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.sosNew

            Case CalvoBex.SysConst.SysObjStatusConstants.sosUpdate

            Case CalvoBex.SysConst.SysObjStatusConstants.sosLoad
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosUpdate
            Case CalvoBex.SysConst.SysObjStatusConstants.sosNoLoad

        End Select
    End Sub
#End Region


    ''' <summary>
    ''' A new object has ID -1 and status 0; SetService is still needed before LoadFromDB, SaveToDB
    ''' or Delete can reach the database.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub


End Class
