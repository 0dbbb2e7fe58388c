'*******************************************************************************
'模块名: AWSvcMain.OAMessage
'
'说明: 存储模块每个对象信息的类
'*******************************************************************************
Option Strict Off
Option Explicit On

Imports CalvoBex

''' <summary>
''' Holds one row of the MsgMessage table in memory and moves it to and from the database through
''' the service object in G_objService, which SetService must install before any database call.
''' LoadFromDB reads a row by key through LoadDataFromDB and marks the object Clean. Property
''' setters turn Clean into Dirty through ChangeObjStatus, and SaveToDB then inserts for Empty,
''' updates for Dirty and does nothing for Clean. CopyFromDB loads a row but resets the key and the
''' state, so the next save inserts a new row. ClearData restores the defaults and the Empty state,
''' and every failure returns False with its text added to strErrorMsg.
''' </summary>
Public Class OAMessage
      Inherits CalvoBex.SysBaseCargo
    
    ' include the database operation for MsgMessage
    '=============================================================

    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    '当前对象的状态

    Private strErrorMsg As String
    '错误信息
    '=============================================================
    Private lMessageID As Integer
    ''' <summary>
    ''' The fields from here to lOut5ID match MsgMessage columns one to one, and LoadDataFromDB,
    ''' GetUpdateSQL, GetInsertSQL and ClearData all handle them in this same order, so a new column
    ''' must be added in all four places.
    ''' </summary>
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private strLatestPersonNo As String
    Private dtLatestDate As Date
    Private strSubstract As String
    Private strContent As String
    Private lLevelCount As Integer
    Private lMessageType As Integer
    Private dtValidFromDate As Date
    Private dtValidToDate As Date
    Private strMsgNote As String
    Private strHTMLLink As String
    Private strRegistName As String
    Private lValidFlag As Integer
    Private lAutoDelFlag As Integer
    Private lMSGStatus As Integer
    Private strDepartmentNo As String
    Private lMainID As Integer
    Private lSubID As Integer
    Private lOut1ID As Integer
    Private lOut2ID As Integer
    Private lOut3ID As Integer
    Private lOut4ID As Integer
    Private lOut5ID As Integer

    '=============================================================

    Public Sub New()
        '对象的初始化工作
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when it reports a live connection. On False, whatever
    ''' G_objService held before stays in place, and the later database methods go on using it.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = False Then
            Return False
        Else
            G_objService = objSvc
            Return True
        End If
    End Function

    ''' <summary>
    ''' The setter writes the state directly and does not go through ChangeObjStatus, so a caller
    ''' can force a state. For example, setting Dirty on a loaded object makes SaveToDB issue an
    ''' update even though no field changed.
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
    ''' No method shown here clears strErrorMsg; each failure appends to it. After two failed saves,
    ''' this property returns both messages joined together.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '=============================================================
    Public Property MessageID() As Integer
        Get
            MessageID = lMessageID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one never calls ChangeObjStatus. A new key on a Clean
            ' object therefore leaves it Clean, and SaveToDB writes nothing; on a Dirty object,
            ' the next update targets the new key.
            lMessageID = Value
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            ' Every setter from here down compares against the stored value first. Assigning the
            ' same value leaves a Clean object Clean; only a real change reaches ChangeObjStatus.
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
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

    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Substract() As String
        Get
            Substract = strSubstract
        End Get
        Set(ByVal Value As String)
            If strSubstract <> Value Then
                strSubstract = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Content() As String
        Get
            Content = strContent
        End Get
        Set(ByVal Value As String)
            If strContent <> Value Then
                strContent = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LevelCount() As Integer
        Get
            LevelCount = lLevelCount
        End Get
        Set(ByVal Value As Integer)
            If lLevelCount <> Value Then
                lLevelCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MessageType() As Integer
        Get
            MessageType = lMessageType
        End Get
        Set(ByVal Value As Integer)
            If lMessageType <> Value Then
                lMessageType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFromDate() As Date
        Get
            ValidFromDate = dtValidFromDate
        End Get
        Set(ByVal Value As Date)
            If dtValidFromDate <> Value Then
                dtValidFromDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidToDate() As Date
        Get
            ValidToDate = dtValidToDate
        End Get
        Set(ByVal Value As Date)
            If dtValidToDate <> Value Then
                dtValidToDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MsgNote() As String
        Get
            MsgNote = strMsgNote
        End Get
        Set(ByVal Value As String)
            If strMsgNote <> Value Then
                strMsgNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HTMLLink() As String
        Get
            HTMLLink = strHTMLLink
        End Get
        Set(ByVal Value As String)
            If strHTMLLink <> Value Then
                strHTMLLink = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RegistName() As String
        Get
            RegistName = strRegistName
        End Get
        Set(ByVal Value As String)
            If strRegistName <> Value Then
                strRegistName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData sets this flag to 1, while AutoDelFlag and MSGStatus start at 0.
    ''' </summary>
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

    Public Property AutoDelFlag() As Integer
        Get
            AutoDelFlag = lAutoDelFlag
        End Get
        Set(ByVal Value As Integer)
            If lAutoDelFlag <> Value Then
                lAutoDelFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MSGStatus() As Integer
        Get
            MSGStatus = lMSGStatus
        End Get
        Set(ByVal Value As Integer)
            If lMSGStatus <> Value Then
                lMSGStatus = Value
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

    ''' <summary>
    ''' MainID, SubID and the Out IDs all start at -1 after ClearData, and GetInsertSQL and
    ''' GetUpdateSQL write that -1 to the row unchanged.
    ''' </summary>
    Public Property MainID() As Integer
        Get
            MainID = lMainID
        End Get
        Set(ByVal Value As Integer)
            If lMainID <> Value Then
                lMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubID() As Integer
        Get
            SubID = lSubID
        End Get
        Set(ByVal Value As Integer)
            If lSubID <> Value Then
                lSubID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out1ID() As Integer
        Get
            Out1ID = lOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lOut1ID <> Value Then
                lOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out2ID() As Integer
        Get
            Out2ID = lOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lOut2ID <> Value Then
                lOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out3ID() As Integer
        Get
            Out3ID = lOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lOut3ID <> Value Then
                lOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out4ID() As Integer
        Get
            Out4ID = lOut4ID
        End Get
        Set(ByVal Value As Integer)
            If lOut4ID <> Value Then
                lOut4ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out5ID() As Integer
        Get
            Out5ID = lOut5ID
        End Get
        Set(ByVal Value As Integer)
            If lOut5ID <> Value Then
                lOut5ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' With no argument, the key already held is used. If that is -1, as after ClearData, the
    ''' function returns False without setting a message and without touching the object.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim bAns As Boolean

        If lKey < 0 Then
            lKey = lMessageID
        End If
        If lKey < 0 Then
            Exit Function
        End If

        '设定初值 : 无错误
        '=============================================================
        bAns = False
        '=============================================================

        If G_objService.DB_IsConnect = True Then
            '重新从库里读取数据
            '=====================================================
            If LoadDataFromDB(lKey) = True Then
                ' LoadDataFromDB does not read MessageID from the row, so the key is taken from
                ' the value that found it.
                lMessageID = lKey

                bAns = True
            Else
                GoTo L1
            End If
        Else
            ' The missing connection case takes the same path as a failed read, so the object is
            ' cleared too.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '=============================================================
        'SysObjStatusClean => 创建、读取、复制后，状态就变成干净
        lObjStatus = SysConst.SysObjStatusConstants.SysObjClean
        '=============================================================

        LoadFromDB = bAns
        Exit Function

' Any failure lands here: no connection, no matching row, or a runtime error. The object is reset
' to Empty defaults with key -1, so a failed reload also discards unsaved edits.
L1:
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Example: an object holding row 7 calls CopyFromDB(9). Row 9 is read through LoadFromDB, then
    ''' the key becomes -1 and the state Empty. SaveToDB then inserts a new row, and row 9 stays as
    ''' it was.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lMessageID
        End If
        ' When no key is given and none is held, the function returns False without a message.
        If lKey < 0 Then
            Exit Function
        End If

        ' When the wanted key is the row already held and unchanged, nothing is read. The object
        ' is marked Empty so the next SaveToDB inserts a copy, and lMessageID becomes -1 as after a
        ' reload, until that insert sets it.
        If lKey = lMessageID And lObjStatus = SysConst.SysObjStatusConstants.SysObjClean Then
            lMessageID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjEmpty
            CopyFromDB = True
            Exit Function
        End If


        ' On failure, LoadFromDB has already cleared the object, so the caller is left with empty
        ' defaults rather than the previous data.
        If LoadFromDB(lKey) = True Then
            '=============================================================
            lMessageID = -1
            '=============================================================
            lObjStatus = SysConst.SysObjStatusConstants.SysObjEmpty
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Which statement runs depends only on lObjStatus. Update does not check the key; GetUpdateSQL
    ''' simply targets whatever lMessageID holds.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim bAns As Boolean
        Dim strSQL As String

        If G_objService.DB_IsConnect = True Then

            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjEmpty
                    ' CheckRegistName runs before the SQL is built, so a looked-up name is part of
                    ' the statement. It changes the field without marking Dirty, which has no
                    ' effect here because a successful save sets Clean anyway.
                    CheckRegistName()
                    strSQL = GetInsertSQL()
                    ' The new key comes from DB_GetInsertID, and only a positive value counts as
                    ' success. Otherwise lMessageID keeps the returned value and the state stays
                    ' Empty, so a retry inserts again.
                    lMessageID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMessageID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjClean
                        bAns = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' Every column is written, not only the changed ones. See GetUpdateSQL.
                Case SysConst.SysObjStatusConstants.SysObjDirty
                    CheckRegistName()
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjClean
                        bAns = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.SysObjClean
                    bAns = True
                ' This branch covers SysObjKeyWaiting and any other state value, which are
                ' reported as an error rather than saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        SaveToDB = bAns
        Exit Function

' Unlike LoadFromDB, this path leaves the fields and the state as they were, so the caller can
' correct them and save again.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by the given key or else by the held key. After success, ClearData resets this
    ''' object even when lKey named a different row: an object holding 7 that calls Delete(9)
    ''' removes row 9 and ends with key -1.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim bAns As Boolean
        Dim strSQL As String

        If lKey < 0 Then
            lKey = lMessageID
        End If
        ' A negative key after the fallback means nothing to delete; this is the only method here
        ' that reports that case with a message.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bAns = False
        If G_objService.DB_IsConnect = True Then
            strSQL = "Delete From MsgMessage Where MessageID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysConst.SysObjStatusConstants.SysObjEmpty
                bAns = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bAns = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' ClearData sets the state back to Empty and the key to -1, so the object can be filled
        ' and saved again as a new row.
        ClearData(False)

        Delete = bAns
        Exit Function

' A failed delete keeps the object's data and state, because ClearData runs only on the success
' path.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Returns True only when the query yields a row, which bEOF records. With no row, it exits
    ''' returning False and leaves every field unchanged. Fields are assigned directly, bypassing
    ''' the setters, so the state is untouched here; LoadFromDB sets Clean afterwards. Only the
    ''' first row is read.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim bEOF As Boolean
        Dim rsData As ADODB.Recordset


        rsData = G_objService.DB_ExecSelectSQL("Select * From MsgMessage Where MessageID = " & lKey, False)

        If rsData.EOF = True Then
            bEOF = False
            rsData.Close()
            Exit Function
        End If
        bEOF = True
        '=============================================================
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsData.Fields("LatestPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsData.Fields("LatestDate").Value)
        strSubstract = G_objService.SB_MyTrim(rsData.Fields("Substract").Value)
        strContent = G_objService.SB_MyTrim(rsData.Fields("Content").Value)
        lLevelCount = G_objService.SB_MyVal(rsData.Fields("LevelCount").Value)
        lMessageType = G_objService.SB_MyVal(rsData.Fields("MessageType").Value)
        dtValidFromDate = G_objService.DB_MyDate(rsData.Fields("ValidFromDate").Value)
        dtValidToDate = G_objService.DB_MyDate(rsData.Fields("ValidToDate").Value)
        strMsgNote = G_objService.SB_MyTrim(rsData.Fields("MsgNote").Value)
        strHTMLLink = G_objService.SB_MyTrim(rsData.Fields("HTMLLink").Value)
        strRegistName = G_objService.SB_MyTrim(rsData.Fields("RegistName").Value)
        lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)
        lAutoDelFlag = G_objService.SB_MyVal(rsData.Fields("AutoDelFlag").Value)
        lMSGStatus = G_objService.SB_MyVal(rsData.Fields("MSGStatus").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        lMainID = G_objService.SB_MyVal(rsData.Fields("MainID").Value)
        lSubID = G_objService.SB_MyVal(rsData.Fields("SubID").Value)
        lOut1ID = G_objService.SB_MyVal(rsData.Fields("Out1ID").Value)
        lOut2ID = G_objService.SB_MyVal(rsData.Fields("Out2ID").Value)
        lOut3ID = G_objService.SB_MyVal(rsData.Fields("Out3ID").Value)
        lOut4ID = G_objService.SB_MyVal(rsData.Fields("Out4ID").Value)
        lOut5ID = G_objService.SB_MyVal(rsData.Fields("Out5ID").Value)


        rsData.Close()
        LoadDataFromDB = bEOF
        Exit Function

' Closes the recordset if it is still open, so an error partway through the field reads does not
' leave it open. LoadFromDB then clears whatever fields were already filled.
L0:
        If Not rsData Is Nothing AndAlso rsData.State <> ADODB.ObjectStateEnum.adStateClosed Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function


    ''' <summary>
    ''' Text values pass through SB_FormatSQLString inside single quotes, dates are formatted as
    ''' yyyy-MM-dd HH:mm:ss, and numbers are appended bare. For example, LevelCount 3 and a default
    ''' MakingDate give "LevelCount=3," and "MakingDate='1900-01-01 00:00:00',".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update MsgMessage Set "
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "Substract='" & G_objService.SB_FormatSQLString(strSubstract) & "',"
        strSQL = strSQL & "Content='" & G_objService.SB_FormatSQLString(strContent) & "',"
        strSQL = strSQL & "LevelCount=" & lLevelCount & ","
        strSQL = strSQL & "MessageType=" & lMessageType & ","
        strSQL = strSQL & "ValidFromDate='" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ValidToDate='" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MsgNote='" & G_objService.SB_FormatSQLString(strMsgNote) & "',"
        strSQL = strSQL & "HTMLLink='" & G_objService.SB_FormatSQLString(strHTMLLink) & "',"
        strSQL = strSQL & "RegistName='" & G_objService.SB_FormatSQLString(strRegistName) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "AutoDelFlag=" & lAutoDelFlag & ","
        strSQL = strSQL & "MSGStatus=" & lMSGStatus & ","
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "MainID=" & lMainID & ","
        strSQL = strSQL & "SubID=" & lSubID & ","
        strSQL = strSQL & "Out1ID=" & lOut1ID & ","
        strSQL = strSQL & "Out2ID=" & lOut2ID & ","
        strSQL = strSQL & "Out3ID=" & lOut3ID & ","
        strSQL = strSQL & "Out4ID=" & lOut4ID & ","
        ' The last column carries no trailing comma because the Where clause follows directly.
        strSQL = strSQL & "Out5ID=" & lOut5ID & ""
        strSQL = strSQL & " Where MessageID=" & lMessageID

        GetUpdateSQL = strSQL
    End Function


    ''' <summary>
    ''' Lists 24 columns, then their values in the same positions, and leaves out MessageID;
    ''' SaveToDB takes the new key from DB_GetInsertID. A column added here needs its name and value
    ''' at matching places in both lists.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MsgMessage ("
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "Substract,"
        strSQL = strSQL & "Content,"
        strSQL = strSQL & "LevelCount,"
        strSQL = strSQL & "MessageType,"
        strSQL = strSQL & "ValidFromDate,"
        strSQL = strSQL & "ValidToDate,"
        strSQL = strSQL & "MsgNote,"
        strSQL = strSQL & "HTMLLink,"
        strSQL = strSQL & "RegistName,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "AutoDelFlag,"
        strSQL = strSQL & "MSGStatus,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "MainID,"
        strSQL = strSQL & "SubID,"
        strSQL = strSQL & "Out1ID,"
        strSQL = strSQL & "Out2ID,"
        strSQL = strSQL & "Out3ID,"
        strSQL = strSQL & "Out4ID,"
        strSQL = strSQL & "Out5ID"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubstract) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContent) & "',"
        strSQL = strSQL & lLevelCount & ","
        strSQL = strSQL & lMessageType & ","
        strSQL = strSQL & "'" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMsgNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHTMLLink) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRegistName) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lAutoDelFlag & ","
        strSQL = strSQL & lMSGStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & lMainID & ","
        strSQL = strSQL & lSubID & ","
        strSQL = strSQL & lOut1ID & ","
        strSQL = strSQL & lOut2ID & ","
        strSQL = strSQL & lOut3ID & ","
        strSQL = strSQL & lOut4ID & ","
        ' As in GetUpdateSQL, the final value has no comma so that the closing parenthesis follows
        ' cleanly.
        strSQL = strSQL & lOut5ID & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    '=============================================================
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '清除数据 并且给定默认值
        lObjStatus = SysConst.SysObjStatusConstants.SysObjEmpty
        ' -1 marks that no row is held. LoadFromDB, CopyFromDB and Delete treat a negative key as
        ' none given and fall back to this value.
        lMessageID = -1
        strMakingPersonNo = ""
        ' Under Option Strict Off, the string converts to midnight on 1 January 1900, which the
        ' SQL builders write as '1900-01-01 00:00:00'.
        dtMakingDate = "1900-01-01"
        strLatestPersonNo = ""
        dtLatestDate = "1900-01-01"
        strSubstract = ""
        strContent = ""
        lLevelCount = 0
        lMessageType = 0
        dtValidFromDate = "1900-01-01"
        dtValidToDate = "1900-01-01"
        strMsgNote = ""
        strHTMLLink = ""
        strRegistName = ""
        ' Only this flag starts at 1, and the link IDs below start at -1. ClearData does not reset
        ' strErrorMsg, so earlier messages survive a clear.
        lValidFlag = 1
        lAutoDelFlag = 0
        lMSGStatus = 0
        strDepartmentNo = ""
        lMainID = -1
        lSubID = -1
        lOut1ID = -1
        lOut2ID = -1
        lOut3ID = -1
        lOut4ID = -1
        lOut5ID = -1

    End Sub

    ''' <summary>
    ''' The constructor comes through here, so a new object starts Empty with key -1, and its first
    ''' SaveToDB inserts.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Clean becomes Dirty. Empty stays Empty, so edits to a new or copied object still lead
    ''' to an insert. Dirty stays Dirty, and KeyWaiting is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjEmpty
                '=============================================================
            Case SysConst.SysObjStatusConstants.SysObjKeyWaiting
                '=============================================================
            Case SysConst.SysObjStatusConstants.SysObjClean
                lObjStatus = SysConst.SysObjStatusConstants.SysObjDirty
            Case SysConst.SysObjStatusConstants.SysObjDirty
        End Select
    End Sub


    ''' <summary>
    ''' Fills RegistName only when it is empty and a making person number is set. The name is looked
    ''' up through MT_GetFieldContent with the user-code type and that number, and a name set
    ''' explicitly is never replaced.
    ''' </summary>
    Private Sub CheckRegistName()
        If strRegistName = "" Then
            If strMakingPersonNo <> "" Then
                strRegistName = G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.SysUserCode, strMakingPersonNo)
            End If
        End If
    End Sub


    '=============================================================

End Class
