' Holds one storage-location record from the MTLocation table in memory and keeps a status (empty,
' used, modified, loading) that decides what SaveToDB writes. LoadFromDB fills the fields through
' LoadDataFromDB and marks the object used. The property setters move a used object to modified
' through ChangeObjStatus. SaveToDB then inserts an empty object or updates a modified one, and
' marks it used again. Every database call goes through the shared G_objService, so SetService
' must succeed before any load, save or delete. Failures add text to ErrorMessage instead of
' raising.
Imports CalvoBex
Public Class MTLocation

    '保留变量
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants ' 0:空；1：已有数据；2：已修改数据
    ''' <summary>
    ''' Error handlers append to this text, but a few failure paths assign a fresh message, which
    ''' drops any earlier text.
    ''' </summary>
    Private strErrorMsg As String

    '控件变量定义
    Private strLocationNo As String ' varchar 22 库位号
    Private strLocationNameC As String ' varchar 22 库位名称
    Private strLocationNameE As String ' varchar 22 库位英文名称
    Private strRemberCode As String ' varchar 22 助记符
    Private lValidFlag As Integer ' int 4 有效标志
    Private lDeleteFlag As Integer ' int 4 删除标志
    Private strNote As String ' varchar 22 备注
    Private lSubLevel As Integer ' int 4 分层标志
    Private strFatherNo As String ' varchar 22 父库位号
    Private lLocationType As Integer ' int 4 库位类型
    Private strWareHouseNo As String ' varchar 22 仓库号

    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection, so a disconnected service never
    ''' replaces the one already in use.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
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

    ''' <summary>
    ''' Unlike the other setters, this one leaves the status alone. On a loaded record it changes
    ''' which row the next update targets, because GetUpdateSQL puts this value in its Where clause.
    ''' </summary>
    Public Property LocationNo() As String
        Get
            LocationNo = strLocationNo
        End Get
        Set(ByVal Value As String)
            strLocationNo = Value
        End Set
    End Property

    ''' <summary>
    ''' Each setter below works the same way: a real change calls ChangeObjStatus, and assigning the
    ''' same value does nothing.
    ''' </summary>
    Public Property LocationNameC() As String
        Get
            LocationNameC = strLocationNameC
        End Get
        Set(ByVal Value As String)
            If strLocationNameC <> Value Then
                strLocationNameC = Value

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocationNameE() As String
        Get
            LocationNameE = strLocationNameE
        End Get
        Set(ByVal Value As String)
            If strLocationNameE <> Value Then
                strLocationNameE = Value

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocationType() As Integer
        Get
            LocationType = lLocationType
        End Get
        Set(ByVal Value As Integer)
            If lLocationType <> Value Then
                lLocationType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WareHouseNo() As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no argument, the current LocationNo is the key. A blank key returns False without
    ''' setting a message. Any failure clears every field, including the key, and resets the status
    ''' to empty.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        Dim bRtn As Boolean

        On Error GoTo L1

        If strKey = "" Then strKey = strLocationNo
        If strKey = "" Then Return False

        bRtn = False
        If G_objService.DB_IsConnect = True Then
            ' A missing row also lands at L1 with no message of its own. ErrorToString then adds
            ' only whatever the current runtime error reports.
            If LoadDataFromDB(strKey) = True Then
                strLocationNo = strKey
                bRtn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The status is set here rather than in LoadDataFromDB because that function only fills
        ' fields.
        lObjStatus = SysConst.SysObjStatusConstants.cvSysObjStatusIsUsed
        Return bRtn
L1:
        ClearData()

        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Loads a record but leaves the status empty, so the next SaveToDB inserts a new row. For
    ''' example, after loading "A01", call CopyFromDB(), then set LocationNo to "". SaveToDB then
    ''' generates a new number and inserts a row with A01's other values. If the key is left as
    ''' "A01", the insert fails because the key already exists.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean

        If strKey = "" Then strKey = strLocationNo

        If strKey = "" Then Return False

        ' The record is already in memory, so only the status is reset and no query is run.
        If strKey = strLocationNo And lObjStatus = SysConst.SysObjStatusConstants.cvSysObjStatusIsUsed Then
            lObjStatus = SysConst.SysObjStatusConstants.cvSysObjStatusIsEmpty
            Return True
        End If

        If LoadFromDB(strKey) = True Then
            lObjStatus = SysConst.SysObjStatusConstants.cvSysObjStatusIsEmpty
            Return True
        Else
            Return False
        End If

    End Function

    Public Function SaveToDB() As Boolean
        Dim bRtn As Boolean, strSQL As String

        On Error GoTo L1

        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.cvSysObjStatusIsEmpty
                    ' The key is generated only when none was set. An explicit LocationNo is used
                    ' exactly as given.
                    If strLocationNo.Length = 0 Then strLocationNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.rgLocation, 0), G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.rgLocation, 1), "", "001")

                    ' An existing key stops the insert. The message here replaces the accumulated
                    ' error text instead of appending to it.
                    If CheckKeyExist(strLocationNo) Then
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Return False
                    Else
                        strSQL = GetInsertSQL()
                        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                            lObjStatus = SysConst.SysObjStatusConstants.cvSysObjStatusIsUsed
                            bRtn = True
                        Else
                            strErrorMsg = "新增数据错误!"
                            GoTo L1
                        End If
                    End If
                Case SysConst.SysObjStatusConstants.cvSysObjStatusIsModified

                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.cvSysObjStatusIsUsed
                        bRtn = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing has changed since the last load or save, so no SQL is run and the call
                ' still reports success.
                Case SysConst.SysObjStatusConstants.cvSysObjStatusIsUsed
                    bRtn = True

                ' Reached for the loading status, which SaveToDB refuses to write.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bRtn
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes by the given key or, when none is given, by the current LocationNo. On success this
    ''' object's fields are cleared even if the key named a different row.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim bRtn As Boolean, strSQL As String

        On Error GoTo L1

        If strKey = "" Then
            strKey = strLocationNo
        End If

        If strKey = "" Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        bRtn = False
        If G_objService.DB_IsConnect = True Then
            strSQL = strSQL & "Delete MTLocation Where LocationNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.cvSysObjStatusIsEmpty
                bRtn = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bRtn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ClearData()
        Return bRtn
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Fills the fields from the matching row without touching the status. The callers decide which
    ''' status to set. Text columns pass through SB_MyTrim, and numeric columns pass through
    ''' SB_MyVal and then CInt.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        Dim objRec As ADODB.Recordset, strSQL As String

        On Error GoTo L0

        strSQL = "Select * From MTLocation Where LocationNo = '" & G_objService.SB_FormatSQLString(strKey) & "'"
        objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' No row means False with no message. The recordset is closed before leaving.
        If objRec.EOF Then
            LoadDataFromDB = False
            objRec.Close()
            Exit Function
        End If

        ' The result is set to True before the fields are read. An error while reading any field
        ' still jumps to L0, which returns False.
        LoadDataFromDB = True

        strLocationNo = strKey ' varchar 22 库位号
        strLocationNameC = G_objService.SB_MyTrim(objRec.Fields("LocationNameC").Value) ' varchar 22 库位名称
        strLocationNameE = G_objService.SB_MyTrim(objRec.Fields("LocationNameE").Value) ' varchar 22 库位英文名称
        strRemberCode = G_objService.SB_MyTrim(objRec.Fields("RemberCode").Value) ' varchar 22 助记符
        lValidFlag = CInt(G_objService.SB_MyVal(objRec.Fields("ValidFlag").Value)) ' int 4 有效标志
        lDeleteFlag = CInt(G_objService.SB_MyVal(objRec.Fields("DeleteFlag").Value)) ' int 4 删除标志
        strNote = G_objService.SB_MyTrim(objRec.Fields("Note").Value) ' varchar 22 备注
        lSubLevel = CInt(G_objService.SB_MyVal(objRec.Fields("SubLevel").Value)) ' int 4 分层标志
        strFatherNo = G_objService.SB_MyTrim(objRec.Fields("FatherNo").Value) ' varchar 22 父库位号
        lLocationType = CInt(G_objService.SB_MyVal(objRec.Fields("LocationType").Value)) ' int 4 库位类型
        strWareHouseNo = G_objService.SB_MyTrim(objRec.Fields("WareHouseNo").Value) ' varchar 22 仓库号
        objRec.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if the query returned one and it is still open.
        If Not objRec Is Nothing AndAlso objRec.State <> ADODB.ObjectStateEnum.adStateClosed Then objRec.Close()
        Return False
    End Function

    ''' <summary>
    ''' Writes every column except the key, which appears only in the Where clause. String values go
    ''' through SB_FormatSQLString inside quotes, and integers are appended bare. For example,
    ''' LocationNameC "A", ValidFlag 1 and key "L01" give "Update MTLocation Set
    ''' LocationNameC='A',…,ValidFlag=1,… Where LocationNo='L01'".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update MTLocation Set "

        strSQL = strSQL & "LocationNameC='" & G_objService.SB_FormatSQLString(strLocationNameC) & "',"
        strSQL = strSQL & "LocationNameE='" & G_objService.SB_FormatSQLString(strLocationNameE) & "',"
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "LocationType=" & lLocationType & ","
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"

        strSQL = strSQL & " Where LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "'"

        Return strSQL

    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. Adding a field means adding
    ''' it to both lists at the same position.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MTLocation ("
        strSQL = strSQL & "LocationNo,"
        strSQL = strSQL & "LocationNameC,"
        strSQL = strSQL & "LocationNameE,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "LocationType,"
        strSQL = strSQL & "WareHouseNo"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNameE) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "" & lValidFlag & ","
        strSQL = strSQL & "" & lDeleteFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "" & lSubLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "" & lLocationType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"

        strSQL = strSQL & ")"

        Return strSQL

    End Function

    ''' <summary>
    ''' Public so callers can reset the object. Afterwards the status is empty, so the next SaveToDB
    ''' inserts.
    ''' </summary>
    Public Sub ClearData()
        lObjStatus = SysConst.SysObjStatusConstants.cvSysObjStatusIsEmpty
        strLocationNo = "" ' varchar 22 库位号
        strLocationNameC = "" ' varchar 22 库位名称
        strLocationNameE = "" ' varchar 22 库位英文名称
        strRemberCode = "" ' varchar 22 助记符
        lValidFlag = 0 ' int 4 有效标志
        lDeleteFlag = 0 ' int 4 删除标志
        strNote = "" ' varchar 22 备注
        lSubLevel = 0 ' int 4 分层标志
        strFatherNo = "" ' varchar 22 父库位号
        lLocationType = 0 ' int 4 库位类型
        strWareHouseNo = "" ' varchar 22 仓库号
    End Sub

    Private Sub SetDefaultNew()
        ClearData()

    End Sub

    ''' <summary>
    ''' Only a used object becomes modified. Edits to an empty object keep it empty, so SaveToDB
    ''' still inserts it. Edits during loading or after an earlier change leave the status as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.cvSysObjStatusIsEmpty
            Case SysConst.SysObjStatusConstants.cvSysObjStatusIsLoading
            Case SysConst.SysObjStatusConstants.cvSysObjStatusIsModified
            Case SysConst.SysObjStatusConstants.cvSysObjStatusIsUsed
                lObjStatus = SysConst.SysObjStatusConstants.cvSysObjStatusIsModified
        End Select
    End Sub

    ''' <summary>
    ''' There is no handler here, so a query error reaches the active handler in SaveToDB.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim objRec As ADODB.Recordset

        objRec = G_objService.DB_ExecSelectSQL("Select LocationNo From MTLocation Where LocationNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        If objRec.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
    End Function

End Class
