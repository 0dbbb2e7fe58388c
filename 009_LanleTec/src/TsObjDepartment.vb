''' <summary>
''' Maps one row of the TsObjDepartment table onto an object whose lObjStatus field works as a small
''' state machine with the states New, Modified and Persistent. A database service must be handed in
''' through SetService before any load, save or delete, because every query runs through
''' G_objService. The property setters move a Persistent object to Modified. SaveToDB then chooses
''' INSERT or UPDATE from that status, using the SQL built by GetInsertSQL or GetUpdateSQL.
''' LoadFromDB, CopyFromDB and Delete read the row through LoadDataFromDB, and ClearData returns the
''' object to an empty New state with key -1.
''' </summary>
Public Class TsObjDepartment
    Inherits CalvoBex.SysBaseCargo

    '定义对象内部变量
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    '定义错误信息
    Private strErrorMsg As String

    '定义表结构，及对象属性
    Private lObjDepartmentID As Integer
    Private strObjectNo As String
    Private strDepartmentNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strARU8Code As String
    Private strAPU8Code As String
    Private strRemberCode As String
    Private lValidFlag As Integer
    Private strT3InItiemCode As String
    Private strT3CostItemCode As String

    ''' <summary>
    ''' Starts as an empty New object with key -1, so a SaveToDB straight after construction issues
    ''' an INSERT.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()

    End Sub
    '取属性部分
    '设置外部数据库服务
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        ' The service is kept only when its connection is open. Otherwise G_objService is left as
        ' it was and False is returned.
        If objSvc.DB_IsConnect() Then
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
        Set(ByVal vNewValue As CalvoBex.SysConst.SysObjStatusConstants)

            ' Writing the status directly lets a caller force an INSERT or UPDATE on the next
            ' SaveToDB. No field values change.
            If lObjStatus = vNewValue Then Exit Property

            lObjStatus = vNewValue
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get

    End Property
    ''属性设置部分
    Public Property ObjDepartmentID() As Integer
        Get
            ObjDepartmentID = lObjDepartmentID
        End Get
        Set(ByVal vNewValue As Integer)
            ' Unlike the data setters, changing the key leaves the status alone. A key set here
            ' can therefore be used by LoadFromDB with no argument, and a Persistent object still
            ' saves nothing until a data field changes.
            lObjDepartmentID = vNewValue
        End Set
    End Property

    Public Property ObjectNo() As String
        Get
            ObjectNo = strObjectNo
        End Get
        Set(ByVal vNewValue As String)

            ' The equality check stops an unchanged value from turning a Persistent object into
            ' Modified, which would cause a needless UPDATE.
            If strObjectNo = vNewValue Then Exit Property

            strObjectNo = vNewValue
            ChangeObjStatus()
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal vNewValue As String)

            If strDepartmentNo = vNewValue Then Exit Property

            strDepartmentNo = vNewValue
            ChangeObjStatus()
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal vNewValue As Date)

            If dtMakingDate = vNewValue Then Exit Property

            dtMakingDate = vNewValue
            ChangeObjStatus()
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal vNewValue As String)

            If strMakingPersonNo = vNewValue Then Exit Property

            strMakingPersonNo = vNewValue
            ChangeObjStatus()
        End Set
    End Property
    Public Property ARU8Code() As String
        Get
            ARU8Code = strARU8Code
        End Get
        Set(ByVal vNewValue As String)

            If strARU8Code = vNewValue Then Exit Property

            strARU8Code = vNewValue
            ChangeObjStatus()
        End Set
    End Property
    Public Property APU8Code() As String
        Get
            APU8Code = strAPU8Code
        End Get
        Set(ByVal vNewValue As String)

            If strAPU8Code = vNewValue Then Exit Property

            strAPU8Code = vNewValue
            ChangeObjStatus()
        End Set
    End Property
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal vNewValue As String)

            If strRemberCode = vNewValue Then Exit Property

            strRemberCode = vNewValue
            ChangeObjStatus()
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal vNewValue As Integer)

            If lValidFlag = vNewValue Then Exit Property

            lValidFlag = vNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property T3InItiemCode() As String
        Get
            T3InItiemCode = strT3InItiemCode
        End Get
        Set(ByVal vNewValue As String)

            If strT3InItiemCode = vNewValue Then Exit Property

            strT3InItiemCode = vNewValue
            ChangeObjStatus()
        End Set
    End Property
    Public Property T3CostItemCode() As String
        Get
            T3CostItemCode = strT3CostItemCode
        End Get
        Set(ByVal vNewValue As String)

            If strT3CostItemCode = vNewValue Then Exit Property

            strT3CostItemCode = vNewValue
            ChangeObjStatus()
        End Set
    End Property
    '方法定义
    '按ObjDepartmentID中装入数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A negative or omitted key falls back to the current ObjDepartmentID. If that is negative
        ' too, for example -1 after ClearData, nothing is read and False is returned.
        If lKey < 0 Then lKey = lObjDepartmentID
        If lKey < 0 Then Return False

        If LoadDataFromDB(lKey) Then
            lObjDepartmentID = lKey
            ' Loading marks the object Persistent, so a SaveToDB right after loading issues no
            ' UPDATE unless a field has changed.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusPersistent
            Return True
        Else
            ' A read can throw after only some fields are filled. Clearing here resets every
            ' field, the key to -1 and the status to New, so the key the object held before is
            ' lost as well.
            ClearData(False)
            Return False
        End If
    End Function

    '按ObjDepartmentID中装入数据，转为新模式
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Reads a row and then turns the object into a New one with key -1, so the next SaveToDB
        ' inserts the same data as a new row.
        If lKey < 0 Then lKey = lObjDepartmentID
        If lKey < 0 Then Return False

        ' This shortcut only fires after a successful save or load with no later edits, since
        ' SaveToDB and LoadFromDB are the only places shown that set Persistent. An edited object
        ' is Modified and is read again from the database.
        If (lKey = lObjDepartmentID) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusPersistent) Then
            lObjDepartmentID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        End If

        ' LoadFromDB has already cleared the fields if it fails, so a failed copy leaves an empty
        ' New object.
        If LoadFromDB(lKey) Then
            lObjDepartmentID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        End If

        Return False
    End Function

    '根据当前对象状态，存储数据
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        Try
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    ' The returned value becomes the stored key whatever it is. A value of 0 or
                    ' less counts as failure, and the status stays New.
                    lObjDepartmentID = G_objService.DB_GetInsertID(strSQL, False)
                    If lObjDepartmentID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusPersistent
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModified
                    strSQL = GetUpdateSQL()
                    ' The UPDATE is keyed by the current lObjDepartmentID, so a Modified object
                    ' must carry the key of an existing row.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusPersistent
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                ' Nothing has changed since the last load or save, so no SQL is sent.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusPersistent
                    Return True
                ' An Unknown status ends up here, because ChangeObjStatus never moves it to
                ' another state.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            ' An exception leaves both the status and the key unchanged, so the same SaveToDB can
            ' be tried again.
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    '删除当前数据库中的数据
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty
        ' The key falls back to ObjDepartmentID in the same way as in LoadFromDB.
        If lKey < 0 Then lKey = lObjDepartmentID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        ' The row is read first, so a key with no row fails before any DELETE is sent. If this
        ' read fails, the fields may already have been overwritten while the key and status keep
        ' their old values.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' The key and status follow the loaded row, so the fields always belong to the key held.
        lObjDepartmentID = lKey
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusPersistent
        strSQL = "Delete From TsObjDepartment" & " Where ObjDepartmentID= " & lKey
        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After a successful delete the object is emptied and New, so saving it again
                ' would insert a blank record.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                ClearData(False)
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If

        Catch ex As Exception
            ' If the DELETE throws, the object still holds the loaded row as Persistent.
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    '从数据库中装载数据
    '装入当前指令数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rs As DataTable
        Try
            ' Only the first returned row is used. The key and status are not set here, so each
            ' caller assigns them after a successful read.
            rs = G_objService.DB_ExecSelectSQLTable("Select * From TsObjDepartment Where ObjDepartmentID= " & lKey, False)
            If rs Is Nothing Then Return False
            If rs.Rows.Count = 0 Then Return False
            ' Fields are written directly rather than through the properties, so loading never
            ' calls ChangeObjStatus.
            strObjectNo = G_objService.SB_MyTrim(rs.Rows(0)("ObjectNo"))
            strDepartmentNo = G_objService.SB_MyTrim(rs.Rows(0)("DepartmentNo"))
            dtMakingDate = G_objService.DB_MyDate(rs.Rows(0)("MakingDate"))
            strMakingPersonNo = G_objService.SB_MyTrim(rs.Rows(0)("MakingPersonNo"))
            strARU8Code = G_objService.SB_MyTrim(rs.Rows(0)("ARU8Code"))
            strAPU8Code = G_objService.SB_MyTrim(rs.Rows(0)("APU8Code"))
            strRemberCode = G_objService.SB_MyTrim(rs.Rows(0)("RemberCode"))
            lValidFlag = CInt(G_objService.SB_MyVal(rs.Rows(0)("ValidFlag")))
            strT3InItiemCode = G_objService.SB_MyTrim(rs.Rows(0)("T3InItiemCode"))
            strT3CostItemCode = G_objService.SB_MyTrim(rs.Rows(0)("T3CostItemCode"))
            Return True
        Catch ex As Exception
            ' Read errors go to the debug log and not to strErrorMsg, so ErrorMessage does not
            ' report them.
            G_objService.Sys_WriteDebug("TsObjDepartment.LoadDataFromDB", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' All ten data columns are written every time, whichever ones changed. Strings pass through
    ''' SB_FormatSQLString inside single quotes, the date is sent as yyyy-MM-dd HH:mm:ss text and
    ''' ValidFlag as a bare number. For key 7 the statement ends in " Where ObjDepartmentID =7".
    ''' </summary>
    Public Function GetUpdateSQL() As String
        GetUpdateSQL = "Update TsObjDepartment Set "
        GetUpdateSQL = GetUpdateSQL & "ObjectNo" & " ='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "DepartmentNo" & " ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "MakingDate" & " ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "MakingPersonNo" & " ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "ARU8Code" & " ='" & G_objService.SB_FormatSQLString(strARU8Code) & "',"
        GetUpdateSQL = GetUpdateSQL & "APU8Code" & " ='" & G_objService.SB_FormatSQLString(strAPU8Code) & "',"
        GetUpdateSQL = GetUpdateSQL & "RemberCode" & " ='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "ValidFlag" & " =" & lValidFlag & ","
        GetUpdateSQL = GetUpdateSQL & "T3InItiemCode" & " ='" & G_objService.SB_FormatSQLString(strT3InItiemCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "T3CostItemCode" & " ='" & G_objService.SB_FormatSQLString(strT3CostItemCode) & "'"
        GetUpdateSQL = GetUpdateSQL & " Where ObjDepartmentID" & " =" & lObjDepartmentID
    End Function

    ''' <summary>
    ''' The column list and the values list must stay in the same order. ObjDepartmentID is not in
    ''' the column list, and SaveToDB takes the new key from DB_GetInsertID instead.
    ''' </summary>
    Public Function GetInsertSQL() As String
        GetInsertSQL = "Insert Into TsObjDepartment ("
        GetInsertSQL = GetInsertSQL & "ObjectNo" & ","
        GetInsertSQL = GetInsertSQL & "DepartmentNo" & ","
        GetInsertSQL = GetInsertSQL & "MakingDate" & ","
        GetInsertSQL = GetInsertSQL & "MakingPersonNo" & ","
        GetInsertSQL = GetInsertSQL & "ARU8Code" & ","
        GetInsertSQL = GetInsertSQL & "APU8Code" & ","
        GetInsertSQL = GetInsertSQL & "RemberCode" & ","
        GetInsertSQL = GetInsertSQL & "ValidFlag" & ","
        GetInsertSQL = GetInsertSQL & "T3InItiemCode" & ","
        GetInsertSQL = GetInsertSQL & "T3CostItemCode"
        GetInsertSQL = GetInsertSQL & ") Values("
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strARU8Code) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strAPU8Code) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        GetInsertSQL = GetInsertSQL & lValidFlag & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strT3InItiemCode) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strT3CostItemCode) & "'"
        GetInsertSQL = GetInsertSQL & ")"
    End Function

    ''' <summary>
    ''' Resets every field to an empty value, the key to -1 and the status to New. The date becomes
    ''' 1900-01-01 rather than the default value of Date.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        lObjDepartmentID = -1
        strObjectNo = ""
        strDepartmentNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strARU8Code = ""
        strAPU8Code = ""
        strRemberCode = ""
        lValidFlag = 0
        strT3InItiemCode = ""
        strT3CostItemCode = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub

    ''' <summary>
    ''' Only Persistent moves, to Modified. New stays New, so an edited object that was never saved
    ''' still inserts. Unknown also stays as it is, and SaveToDB then rejects it.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModified
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusPersistent
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModified
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusUnknown
        End Select

    End Sub

End Class
