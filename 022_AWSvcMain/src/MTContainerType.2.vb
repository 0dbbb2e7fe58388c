' Keeps one row of the MTContainerType table in private fields and reads, inserts, updates and
' deletes that row through the G_objService server object. SetService must first store a connected
' server, since every database method reads G_objService. LoadFromDB fills the fields through
' LoadDataFromDB and marks the object Loaded. Property setters move a Loaded object to Dirty
' through ChangeObjStatus. SaveToDB then picks the insert or update SQL by that status, and Delete
' removes a row by key and clears the fields. Failures come back as False, with the text in
' ErrorMessage.
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class MTContainerType
    Inherits SysBaseCargo

  ' 对象状态
    Dim lObjStatus As SysObjStatusConstants
  ' 操作错误信息 
    Dim strErrorMsg As String

  ' 数据库字段的本地对象
    Dim strContainerTypeNo As String
    Dim strContainerTypeNameC As String
    Dim strStandarCode As String
    Dim cEqualToCount As Decimal
    ''' <summary>
    ''' ClearData sets this to 1, not 0, so a freshly built or cleared object is inserted with
    ''' ValidFlag 1 unless a caller changes it.
    ''' </summary>
    Dim lValidFlag As Integer
    Dim strRemberCode As String
    Dim strContainerTypeNameE As String
    Dim lDeleteFlag As Integer
    Dim strNote As String
    Dim lSubLevel As Integer
    Dim strFatherNo As String
    Dim cConWeight As Decimal
    Dim cConCapacity As Decimal
    Dim cConMaxWT As Decimal
    Dim lUnitType As Integer
    Dim strClassNo As String
    Dim cConLength As Decimal
    Dim cConWidth As Decimal
    Dim cConHeight As Decimal
    Dim lConInnerType As Integer
    Dim cOuterWid As Decimal
    Dim cOuterHei As Decimal
    Dim cOuterLen As Decimal
  
    ''' <summary>
    ''' SetDefaultNew only calls ClearData, so a new object starts in status New with empty strings,
    ''' zero numbers and ValidFlag 1.
    ''' </summary>
    Public Sub New()
        ' 设置成缺省的新建状态
        SetDefaultNew()
    End Sub
    
    ' 设置数据库联结对象		Done
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' The server is stored only when it reports a live connection. With no connection the call
        ' returns False and keeps whatever server was stored before.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigns the status directly, without ChangeObjStatus. A caller can therefore force a
            ' state, for example Dirty, so that the next SaveToDB issues an update.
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

    Public Property ContainerTypeNo() As String
        Get
            ContainerTypeNo = strContainerTypeNo
        End Get
        Set(ByVal Value As String)
            ' Unlike the other setters, this one never calls ChangeObjStatus. Changing only the
            ' key leaves a Loaded object Loaded, so SaveToDB writes nothing. On a Dirty object the
            ' update's Where clause then targets the new key.
            strContainerTypeNo = Value
        End Set
    End Property

    Public Property ContainerTypeNameC() As String
        Get
            ContainerTypeNameC = strContainerTypeNameC
        End Get
        Set(ByVal Value As String)
            ' Each setter follows this pattern: it compares first and reports a change only when
            ' the value really differs. Assigning the same value again keeps a Loaded object
            ' Loaded, so SaveToDB skips the write.
            If strContainerTypeNameC <> Value Then
                strContainerTypeNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EqualToCount() As Decimal
        Get
            EqualToCount = cEqualToCount
        End Get
        Set(ByVal Value As Decimal)
            If cEqualToCount <> Value Then
                cEqualToCount = Value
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

    Public Property ContainerTypeNameE() As String
        Get
            ContainerTypeNameE = strContainerTypeNameE
        End Get
        Set(ByVal Value As String)
            If strContainerTypeNameE <> Value Then
                strContainerTypeNameE = Value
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

    Public Property ConWeight() As Decimal
        Get
            ConWeight = cConWeight
        End Get
        Set(ByVal Value As Decimal)
            If cConWeight <> Value Then
                cConWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConCapacity() As Decimal
        Get
            ConCapacity = cConCapacity
        End Get
        Set(ByVal Value As Decimal)
            If cConCapacity <> Value Then
                cConCapacity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConMaxWT() As Decimal
        Get
            ConMaxWT = cConMaxWT
        End Get
        Set(ByVal Value As Decimal)
            If cConMaxWT <> Value Then
                cConMaxWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitType() As Integer
        Get
            UnitType = lUnitType
        End Get
        Set(ByVal Value As Integer)
            If lUnitType <> Value Then
                lUnitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConLength() As Decimal
        Get
            ConLength = cConLength
        End Get
        Set(ByVal Value As Decimal)
            If cConLength <> Value Then
                cConLength = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConWidth() As Decimal
        Get
            ConWidth = cConWidth
        End Get
        Set(ByVal Value As Decimal)
            If cConWidth <> Value Then
                cConWidth = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConHeight() As Decimal
        Get
            ConHeight = cConHeight
        End Get
        Set(ByVal Value As Decimal)
            If cConHeight <> Value Then
                cConHeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConInnerType() As Integer
        Get
            ConInnerType = lConInnerType
        End Get
        Set(ByVal Value As Integer)
            If lConInnerType <> Value Then
                lConInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OuterWid() As Decimal
        Get
            OuterWid = cOuterWid
        End Get
        Set(ByVal Value As Decimal)
            If cOuterWid <> Value Then
                cOuterWid = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OuterHei() As Decimal
        Get
            OuterHei = cOuterHei
        End Get
        Set(ByVal Value As Decimal)
            If cOuterHei <> Value Then
                cOuterHei = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OuterLen() As Decimal
        Get
            OuterLen = cOuterLen
        End Get
        Set(ByVal Value As Decimal)
            If cOuterLen <> Value Then
                cOuterLen = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 前提装载本地数据
    ' 返回		True if success; otherwise false
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean

        On Error GoTo ErrorHandle

        ' With no argument the current key is reloaded. If both the argument and the field are
        ' empty, the call returns False at once, before the error handler, so the fields and the
        ' message stay as they were.
        If strKey = "" Then
            strKey = strContainerTypeNo
        End If
        If strKey = "" Then
            Return False
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            ' A missing row makes LoadDataFromDB return False, and this jumps to the handler. That
            ' clears every field, including the key, so after a failed load the object is an empty
            ' New object.
            If LoadDataFromDB(strKey) = True Then
                ' LoadDataFromDB copies every column except the key, so the key is set here and
                ' only once the row has been found.
                strContainerTypeNo = strKey
                LoadFromDB = True
            Else
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        ' Reached only on the success path. Each failure branch jumps past this to ErrorHandle.
        lObjStatus = SysObjStatusConstants.SysStatusLoaded
        Exit Function
ErrorHandle:
        ' 清除数据
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ' 前提装载本地数据
    ' 返回		True if success; otherwise false
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean

        ' Turns a stored record into a template for a new one. For example, after
        ' LoadFromDB("A1"), calling CopyFromDB() and then setting ContainerTypeNo to "A2" makes
        ' SaveToDB insert a copy under A2. Keeping the key A1 makes SaveToDB fail with the
        ' existing-record message.
        If strKey = "" Then
            strKey = strContainerTypeNo
        End If
        If strKey = "" Then
            Return False
        End If

        ' When the requested key is already loaded, no database read is done. Only the status
        ' flips to New, so any unsaved field values stay in the copy.
        If strKey = strContainerTypeNo And lObjStatus = SysObjStatusConstants.SysStatusLoaded Then
            lObjStatus = SysObjStatusConstants.SysStatusNew
            Return True
        Else
            ' Any other key is read from the table first. A failed read leaves the object cleared
            ' by LoadFromDB and returns False.
            If LoadFromDB(strKey) = True Then
                lObjStatus = SysObjStatusConstants.SysStatusNew
                Return True
            Else
                Return False
            End If
        End If

    End Function

    ' 根据不同的状态返回相应的SQL语句，并返回操作是否成功
    ' 返回		True if success; otherwise false
    Public Function SaveToDB() As Boolean

        On Error GoTo ErrorHandle

        If G_objService.DB_IsConnect = True Then
            ' Picks the action from the status. New inserts and Dirty updates. Loaded has nothing
            ' to write and returns True. Any other status, such as Deleted, is reported as a state
            ' error.
            Select Case lObjStatus
                Case SysObjStatusConstants.SysStatusNew
                    ' An insert needs a key. An empty key returns False here without going through
                    ' the error handler.
                    If strContainerTypeNo.Length = 0 Then
                        strErrorMsg = "编号不能为空!!"
                        Return False
                    End If
                    ' The key is set to upper case before the check, as GetInsertSQL writes it.
                    strContainerTypeNo = UCase(strContainerTypeNo)
                    ' The duplicate check runs on the key after it has been put in upper case.
                    ' CheckKeyExist has no handler of its own, so a query error there lands in
                    ' this method's ErrorHandle.
                    If CheckKeyExist(strContainerTypeNo) = True Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If
                    ' An empty ClassNo is filled from the server's string parameter 106 before the
                    ' insert SQL is built. The field keeps that value afterwards.
                    If strClassNo.Length = 0 Then
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If
                    Dim sSQL As String = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(sSQL, False) = True Then
                        ' After a successful insert the object counts as Loaded. A second SaveToDB
                        ' with no changes in between therefore does nothing, and a setter change
                        ' makes it an update.
                        lObjStatus = SysObjStatusConstants.SysStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If
                Case SysObjStatusConstants.SysStatusDirty
                    ' Writes every non-key column back to the row chosen by the current key,
                    ' whether or not that column changed.
                    Dim sSQL As String = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(sSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.SysStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                Case SysObjStatusConstants.SysStatusLoaded
                    ' Nothing changed since the last load or save, so the call succeeds without
                    ' touching the database.
                    SaveToDB = True
                    Exit Function
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ' 删除
    ' 返回		True if success; otherwise false

    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim sSQL As String
        sSQL = ""
        On Error GoTo ErrorHandle
        ' With no argument the current key is deleted. A key given here may differ from the loaded
        ' one, yet ClearData further down still clears this object either way.
        If strKey.Length = 0 Then
            strKey = strContainerTypeNo
        End If
        If strKey.Length = 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' The key is passed through SB_FormatSQLString before it is placed inside the quoted
            ' literal, as in the other SQL builders.
            sSQL = sSQL & "Delete MTContainerType Where ContainerTypeNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(sSQL, False) = True Then
                ' On success the object drops back to New, and ClearData then also empties every
                ' field and the key.
                lObjStatus = SysObjStatusConstants.SysStatusNew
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
        ' 清除数据
        ClearData()
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function


    ' Load data
    ' Return	True if success; otherwise false

    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean

        On Error GoTo ErrorHandle

        ' Starts as Nothing so that the error handler can tell whether a recordset was ever opened
        ' before it tries to close it.
        Dim rsTemp As ADODB.Recordset = Nothing
        Dim sSQL As String
        sSQL = "Select * From MTContainerType Where ContainerTypeNo = '" & G_objService.SB_FormatSQLString(strKey) & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(sSQL, False)

        ' No row matches the key. The recordset is closed and False is returned, and no field is
        ' changed.
        If rsTemp.EOF Then
            rsTemp.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        ' The result is set to True before the columns are copied. If copying a column throws, the
        ' handler still returns False, but columns copied before the error keep their new values.
        LoadDataFromDB = True

        ' Text columns go through SB_MyTrim and numeric columns through SB_MyVal before they are
        ' stored. Integer fields such as ValidFlag receive SB_MyVal's result by implicit
        ' conversion.
        strContainerTypeNameC = G_objService.SB_MyTrim(rsTemp.Fields("ContainerTypeNameC").Value)
        strStandarCode = G_objService.SB_MyTrim(rsTemp.Fields("StandarCode").Value)
        cEqualToCount = G_objService.SB_MyVal(rsTemp.Fields("EqualToCount").Value)
        lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
        strRemberCode = G_objService.SB_MyTrim(rsTemp.Fields("RemberCode").Value)
        strContainerTypeNameE = G_objService.SB_MyTrim(rsTemp.Fields("ContainerTypeNameE").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsTemp.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(rsTemp.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(rsTemp.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rsTemp.Fields("FatherNo").Value)
        cConWeight = G_objService.SB_MyVal(rsTemp.Fields("ConWeight").Value)
        cConCapacity = G_objService.SB_MyVal(rsTemp.Fields("ConCapacity").Value)
        cConMaxWT = G_objService.SB_MyVal(rsTemp.Fields("ConMaxWT").Value)
        lUnitType = G_objService.SB_MyVal(rsTemp.Fields("UnitType").Value)
        strClassNo = G_objService.SB_MyTrim(rsTemp.Fields("ClassNo").Value)
        cConLength = G_objService.SB_MyVal(rsTemp.Fields("ConLength").Value)
        cConWidth = G_objService.SB_MyVal(rsTemp.Fields("ConWidth").Value)
        cConHeight = G_objService.SB_MyVal(rsTemp.Fields("ConHeight").Value)
        lConInnerType = G_objService.SB_MyVal(rsTemp.Fields("ConInnerType").Value)
        cOuterWid = G_objService.SB_MyVal(rsTemp.Fields("OuterWid").Value)
        cOuterHei = G_objService.SB_MyVal(rsTemp.Fields("OuterHei").Value)
        cOuterLen = G_objService.SB_MyVal(rsTemp.Fields("OuterLen").Value)
        rsTemp.Close()

        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        Return False

    End Function

    ' 获取更新SQL语句
    ' 返回 更新的SQL语句

    Private Function GetUpdateSQL() As String
        Dim sSQL As String
        ' Text values are quoted and passed through SB_FormatSQLString. Numbers are joined
        ' unquoted by their string conversion, so a ConWeight of 2.5 gives "ConWeight=2.5,".
        sSQL = "Update MTContainerType Set "

        sSQL = sSQL & "ContainerTypeNameC='" & G_objService.SB_FormatSQLString(strContainerTypeNameC) & "',"

        sSQL = sSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"

        sSQL = sSQL & "EqualToCount=" & cEqualToCount & ","

        sSQL = sSQL & "ValidFlag=" & lValidFlag & ","

        sSQL = sSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"

        sSQL = sSQL & "ContainerTypeNameE='" & G_objService.SB_FormatSQLString(strContainerTypeNameE) & "',"

        sSQL = sSQL & "DeleteFlag=" & lDeleteFlag & ","

        sSQL = sSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"

        sSQL = sSQL & "SubLevel=" & lSubLevel & ","

        sSQL = sSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"

        sSQL = sSQL & "ConWeight=" & cConWeight & ","

        sSQL = sSQL & "ConCapacity=" & cConCapacity & ","

        sSQL = sSQL & "ConMaxWT=" & cConMaxWT & ","

        sSQL = sSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"

        sSQL = sSQL & "UnitType=" & lUnitType & ","

        sSQL = sSQL & "ConLength=" & cConLength & ","

        sSQL = sSQL & "ConWidth=" & cConWidth & ","

        sSQL = sSQL & "ConHeight=" & cConHeight & ","

        sSQL = sSQL & "ConInnerType=" & lConInnerType & ","

        sSQL = sSQL & "OuterWid=" & cOuterWid & ","

        sSQL = sSQL & "OuterHei=" & cOuterHei & ","

        ' The last column has no trailing comma. A new column added after it must also add the
        ' comma here.
        sSQL = sSQL & "OuterLen=" & cOuterLen & ""


        ' The key is only in the Where clause and never in the Set list, so an update cannot
        ' rename a row. It only rewrites the row whose key matches strContainerTypeNo.
        sSQL = sSQL & " Where ContainerTypeNo='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "'"
        Return sSQL
    End Function

    ' 获取插入SQL语句
    ' 返回		插入的SQL语句

    Private Function GetInsertSQL() As String
        Dim sSQL As String
        ' The column list and the Values list below must stay in the same order. Both hold 23
        ' entries, from ContainerTypeNo to OuterLen, and a column added to one list needs the
        ' matching value at the same position in the other.
        sSQL = "Insert Into MTContainerType ("

        sSQL = sSQL & "ContainerTypeNo,"

        sSQL = sSQL & "ContainerTypeNameC,"

        sSQL = sSQL & "StandarCode,"

        sSQL = sSQL & "EqualToCount,"

        sSQL = sSQL & "ValidFlag,"

        sSQL = sSQL & "RemberCode,"

        sSQL = sSQL & "ContainerTypeNameE,"

        sSQL = sSQL & "DeleteFlag,"

        sSQL = sSQL & "Note,"

        sSQL = sSQL & "SubLevel,"

        sSQL = sSQL & "FatherNo,"

        sSQL = sSQL & "ConWeight,"

        sSQL = sSQL & "ConCapacity,"

        sSQL = sSQL & "ConMaxWT,"

        sSQL = sSQL & "ClassNo,"

        sSQL = sSQL & "UnitType,"

        sSQL = sSQL & "ConLength,"

        sSQL = sSQL & "ConWidth,"

        sSQL = sSQL & "ConHeight,"

        sSQL = sSQL & "ConInnerType,"

        sSQL = sSQL & "OuterWid,"

        sSQL = sSQL & "OuterHei,"
        sSQL = sSQL & "OuterLen"

        ' The column list ends here, and the values start in the same order as the columns above.
        sSQL = sSQL & ") Values("

        ' The key is stored in upper case, so "ab12" is saved as "AB12". SaveToDB has already
        ' set strContainerTypeNo to upper case as well.
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(UCase(strContainerTypeNo)) & "',"

        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNameC) & "',"

        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"

        sSQL = sSQL & cEqualToCount & ","

        sSQL = sSQL & lValidFlag & ","

        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"

        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNameE) & "',"

        sSQL = sSQL & lDeleteFlag & ","

        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"

        sSQL = sSQL & lSubLevel & ","

        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"

        sSQL = sSQL & cConWeight & ","

        sSQL = sSQL & cConCapacity & ","

        sSQL = sSQL & cConMaxWT & ","

        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"

        sSQL = sSQL & lUnitType & ","

        sSQL = sSQL & cConLength & ","

        sSQL = sSQL & cConWidth & ","

        sSQL = sSQL & cConHeight & ","

        sSQL = sSQL & lConInnerType & ","

        sSQL = sSQL & cOuterWid & ","

        sSQL = sSQL & cOuterHei & ","
        sSQL = sSQL & cOuterLen & ""

        sSQL = sSQL & ")"
        Return sSQL
    End Function

    ' 清除数据		

    Public Sub ClearData()

        ' Public, and also run by LoadFromDB after a failure and by Delete after success. It
        ' resets the status to New as well as the data, so the next SaveToDB takes the insert
        ' path.
        lObjStatus = SysObjStatusConstants.SysStatusNew
        strContainerTypeNo = ""
        strContainerTypeNameC = ""
        strStandarCode = ""
        cEqualToCount = 0
        ' ValidFlag is the only field that defaults to a non-zero value.
        lValidFlag = 1
        strRemberCode = ""
        strContainerTypeNameE = ""
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        cConWeight = 0
        cConCapacity = 0
        cConMaxWT = 0
        lUnitType = 0
        strClassNo = ""
        cConLength = 0
        cConWidth = 0
        cConHeight = 0
        lConInnerType = 0
        cOuterWid = 0
        cOuterHei = 0
        cOuterLen = 0

    End Sub

    ' Set default values
    Private Sub SetDefaultNew()

        ' Construction and ClearData give the same defaults, because this does nothing besides
        ' calling ClearData.
        ClearData()

    End Sub

    Private Sub ChangeObjStatus()
        ' Only Loaded becomes Dirty. A New object stays New because the insert will carry the
        ' change anyway. Dirty is already marked, and Deleted is left as is, so SaveToDB still
        ' reports a state error for it.
        Select Case lObjStatus
            Case SysObjStatusConstants.SysStatusNew
            Case SysObjStatusConstants.SysStatusDirty
            Case SysObjStatusConstants.SysStatusLoaded
                lObjStatus = SysObjStatusConstants.SysStatusDirty
            Case SysObjStatusConstants.SysStatusDeleted
        End Select
    End Sub

    ' 判断指定的记录是否存在
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean

        Dim rsTemp As ADODB.Recordset
        Dim sSQL As String
        ' Selects only the key column, because the only question is whether any row matches. EOF
        ' on the result means the key is not in the table.
        sSQL = "Select ContainerTypeNo From MTContainerType Where ContainerTypeNo='" & G_objService.SB_FormatSQLString(strNo) & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(sSQL, False)

        If rsTemp.EOF Then
            rsTemp.Close()
            Return False
        Else
            rsTemp.Close()
            Return True
        End If

    End Function

End Class
