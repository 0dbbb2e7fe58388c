' Holds one row of the MsgMessage table in memory and moves it to and from the database through
' the shared service object G_objService, which SetService installs only when it reports a
' connection. Each public setter that changes a value calls ChangeObjStatus, so the object status
' tracks whether the row is New, Unchanged or Changed. LoadFromDB and CopyFromDB fill the fields
' through LoadDataFromDB, and SaveToDB picks an INSERT or UPDATE from that status, built by
' GetInsertSQL or GetUpdateSQL. Delete removes a row by key. Database failures return False and
' leave their text in ErrorMessage rather than raising.
Option Strict Off
Option Explicit On

Public Class MsgMessage
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Edit state that decides what SaveToDB does; ClearData sets it to New, and a successful load
    ''' or save sets it to Unchanged.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Last error text; failures either replace it or append to it, and ClearData does not reset
    ''' it, so it can still carry text from earlier calls.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key; -1 means no row yet, which the key-taking methods treat as having no key because
    ''' they test for values below zero.
    ''' </summary>
    Private lMessageID As Integer
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private strLatestPersonNo As String
    Private dtLatestDate As Date
    Private strSubstract As String
    Private strContent As String
    Private lLevelCount As Integer
    Private lMessageType As Integer
    Private lMsgStatus As Integer
    Private lMsgInOutType As Integer
    Private strRegistName As String
    Private strWXTemplet As String
    Private lMsgSendType As Integer
    Private lMsgCount As Integer
    Private strMsgNote As String
    Private strHTMLLink As String
    Private strDepartmentNo As String
    Private lMainID As Integer
    Private lSubID As Integer
    Private lOut1ID As Integer
    Private lOut2ID As Integer
    Private lOut3ID As Integer
    Private lOut4ID As Integer
    Private lOut5ID As Integer
    Private lValidFlag As Integer

    ''' <summary>
    ''' Every instance starts in the cleared New state with MessageID -1.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores objSvc as the shared service only when it reports an open connection; otherwise it
    ''' returns False and leaves G_objService as it was.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' Writes go around ChangeObjStatus, so a caller can force any status, including one that
    ''' SaveToDB rejects.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lValue As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> lValue Then
                lObjStatus = lValue
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters, this one never calls ChangeObjStatus, so changing the key alone
    ''' does not mark the row for update; a later update goes to whatever key is set here.
    ''' </summary>
    Public Property MessageID() As Integer
        Get
            MessageID = lMessageID
        End Get
        Set(ByVal lValue As Integer)
            lMessageID = lValue
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal strValue As String)
            ' Setters follow one pattern: only a differing value is stored and passed to
            ' ChangeObjStatus, so assigning the current value leaves an Unchanged object
            ' Unchanged.
            If strMakingPersonNo <> strValue Then
                strMakingPersonNo = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal lValue As Date)
            If dtMakingDate <> lValue Then
                dtMakingDate = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal strValue As String)
            If strLatestPersonNo <> strValue Then
                strLatestPersonNo = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal lValue As Date)
            If dtLatestDate <> lValue Then
                dtLatestDate = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Substract() As String
        Get
            Substract = strSubstract
        End Get
        Set(ByVal strValue As String)
            If strSubstract <> strValue Then
                strSubstract = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Content() As String
        Get
            Content = strContent
        End Get
        Set(ByVal strValue As String)
            If strContent <> strValue Then
                strContent = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LevelCount() As Integer
        Get
            LevelCount = lLevelCount
        End Get
        Set(ByVal lValue As Integer)
            If lLevelCount <> lValue Then
                lLevelCount = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MessageType() As Integer
        Get
            MessageType = lMessageType
        End Get
        Set(ByVal lValue As Integer)
            If lMessageType <> lValue Then
                lMessageType = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MsgStatus() As Integer
        Get
            MsgStatus = lMsgStatus
        End Get
        Set(ByVal lValue As Integer)
            If lMsgStatus <> lValue Then
                lMsgStatus = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MsgInOutType() As Integer
        Get
            MsgInOutType = lMsgInOutType
        End Get
        Set(ByVal lValue As Integer)
            If lMsgInOutType <> lValue Then
                lMsgInOutType = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RegistName() As String
        Get
            RegistName = strRegistName
        End Get
        Set(ByVal strValue As String)
            If strRegistName <> strValue Then
                strRegistName = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WXTemplet() As String
        Get
            WXTemplet = strWXTemplet
        End Get
        Set(ByVal strValue As String)
            If strWXTemplet <> strValue Then
                strWXTemplet = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MsgSendType() As Integer
        Get
            MsgSendType = lMsgSendType
        End Get
        Set(ByVal lValue As Integer)
            If lMsgSendType <> lValue Then
                lMsgSendType = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MsgCount() As Integer
        Get
            MsgCount = lMsgCount
        End Get
        Set(ByVal lValue As Integer)
            If lMsgCount <> lValue Then
                lMsgCount = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MsgNote() As String
        Get
            MsgNote = strMsgNote
        End Get
        Set(ByVal strValue As String)
            If strMsgNote <> strValue Then
                strMsgNote = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HTMLLink() As String
        Get
            HTMLLink = strHTMLLink
        End Get
        Set(ByVal strValue As String)
            If strHTMLLink <> strValue Then
                strHTMLLink = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal strValue As String)
            If strDepartmentNo <> strValue Then
                strDepartmentNo = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MainID() As Integer
        Get
            MainID = lMainID
        End Get
        Set(ByVal lValue As Integer)
            If lMainID <> lValue Then
                lMainID = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SubID() As Integer
        Get
            SubID = lSubID
        End Get
        Set(ByVal lValue As Integer)
            If lSubID <> lValue Then
                lSubID = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Out1ID() As Integer
        Get
            Out1ID = lOut1ID
        End Get
        Set(ByVal lValue As Integer)
            If lOut1ID <> lValue Then
                lOut1ID = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Out2ID() As Integer
        Get
            Out2ID = lOut2ID
        End Get
        Set(ByVal lValue As Integer)
            If lOut2ID <> lValue Then
                lOut2ID = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Out3ID() As Integer
        Get
            Out3ID = lOut3ID
        End Get
        Set(ByVal lValue As Integer)
            If lOut3ID <> lValue Then
                lOut3ID = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Out4ID() As Integer
        Get
            Out4ID = lOut4ID
        End Get
        Set(ByVal lValue As Integer)
            If lOut4ID <> lValue Then
                lOut4ID = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Out5ID() As Integer
        Get
            Out5ID = lOut5ID
        End Get
        Set(ByVal lValue As Integer)
            If lOut5ID <> lValue Then
                lOut5ID = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal lValue As Integer)
            If lValidFlag <> lValue Then
                lValidFlag = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the row for lKey, or for the current MessageID when lKey is omitted or negative. If
    ''' MessageID is also negative, it returns False before any query, without clearing data or
    ''' setting a message. For example, after row 7 is loaded, LoadFromDB() reloads row 7.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo errHandle

        If lKey < 0 Then
            lKey = lMessageID
            If lKey < 0 Then
                LoadFromDB = False
                Exit Function
            End If
        End If

        ' Any failure past this point, including a key with no row or no connection, jumps to
        ' errHandle, which wipes the object back to New.
        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) = False Then
                GoTo errHandle
            End If
            ' Keeps the requested key, even though LoadDataFromDB has already read the key from
            ' the row.
            lMessageID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo errHandle
        End If

        ' LoadDataFromDB wrote the fields directly, skipping the setters, so the status is set
        ' here to mark the object as matching the database.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusUnchanged
        Return LoadFromDB
' Also reached with no run-time error when the key has no row. ClearData runs first, so a failed
' load leaves an empty New object rather than a mix of old and new fields.
errHandle:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Loads a row as a template for a new one: after success MessageID is -1 and the status is
    ''' New, so the next SaveToDB inserts a fresh row with its own key instead of updating the
    ''' source. Example: with row 5 loaded and unedited, CopyFromDB(5) then SaveToDB yields a second
    ''' row holding row 5's values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lMessageID
            If lKey < 0 Then
                CopyFromDB = False
                Exit Function
            End If
        End If

        ' When the same key is already loaded with no edits, the query is skipped. MessageID is
        ' dropped and the status flips to New, as on the reload path.
        If lKey = lMessageID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusUnchanged Then
            lMessageID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusNew
            CopyFromDB = True
        Else
            ' When the object holds another key or has unsaved edits, the row is read again, so
            ' any pending edits are overwritten.
            If LoadFromDB(lKey) = False Then
                CopyFromDB = False
            Else
                lMessageID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusNew
                CopyFromDB = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Writes the object according to its status: New inserts, Changed updates by MessageID,
    ''' Unchanged returns True without touching the database, and any other status is an error.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo errHandle
        Dim strRunSQL As String
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusNew
                    strRunSQL = GetInsertSQL()
                    ' The database assigns the key, since the insert text leaves out MessageID.
                    ' The returned ID is stored directly, so after a failed insert MessageID holds
                    ' the zero or negative value that came back.
                    lMessageID = G_objService.DB_GetInsertID(strRunSQL, False)
                    If lMessageID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusUnchanged
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo errHandle
                    End If

                ' ChangeObjStatus moves only Unchanged to Changed, so this branch normally follows
                ' a load or save, and an edited New object still goes through the insert branch.
                Case CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusChanged
                    strRunSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strRunSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusUnchanged
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo errHandle
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusUnchanged
                    SaveToDB = True
                Case Else
                    ' Empty and Saved statuses land here, as does any other value forced through
                    ' ObjStatus.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo errHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo errHandle
        End If
        ' Success exits here so the handler below is skipped.
        Exit Function

errHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Deletes the row for lKey, or for the current MessageID when lKey is omitted or negative;
    ''' unlike LoadFromDB, the no-key case sets a message. On success this object is cleared to New
    ''' with MessageID -1, even when lKey named a different row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo errHandle

        Dim strRunSQL As String
        If lKey < 0 Then
            lKey = lMessageID
            If lKey < 0 Then
                strErrorMsg = "请输入编号!"
                Delete = False
                Exit Function
            End If
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key is an Integer and is appended bare; for example, lKey 12 gives Delete From
            ' MsgMessage Where MessageID= 12.
            strRunSQL = "Delete From MsgMessage Where MessageID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strRunSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo errHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo errHandle
        End If

        ' ClearData also resets the status to New, so calling SaveToDB next would insert a row
        ' built from the cleared defaults.
        Call ClearData()
        Return Delete
' On failure the fields are kept as they were, unlike the failure path of LoadFromDB.
errHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Copies one row's columns into the private fields by column name, skipping the setters so the
    ''' status is left alone. When the key has no row, it returns False without setting a message.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo errHandle
        Dim rsMsgMess As ADODB.Recordset
        rsMsgMess = G_objService.DB_ExecSelectSQL("Select * From MsgMessage Where MessageID = " & lKey, False)
        If rsMsgMess.EOF Then
            rsMsgMess.Close()
            LoadDataFromDB = False
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Numbers pass through SB_MyVal, text through SB_MyTrim and dates through DB_MyDate. Each
        ' column is read by name, so a missing column raises an error that reaches errHandle, and
        ' by then the fields read so far are already overwritten.
        lMessageID = G_objService.SB_MyVal(rsMsgMess.Fields("MessageID").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsMsgMess.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsMsgMess.Fields("MakingDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsMsgMess.Fields("LatestPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsMsgMess.Fields("LatestDate").Value)
        strSubstract = G_objService.SB_MyTrim(rsMsgMess.Fields("Substract").Value)
        strContent = G_objService.SB_MyTrim(rsMsgMess.Fields("Content").Value)
        lLevelCount = G_objService.SB_MyVal(rsMsgMess.Fields("LevelCount").Value)
        lMessageType = G_objService.SB_MyVal(rsMsgMess.Fields("MessageType").Value)
        lMsgStatus = G_objService.SB_MyVal(rsMsgMess.Fields("MsgStatus").Value)
        lMsgInOutType = G_objService.SB_MyVal(rsMsgMess.Fields("MsgInOutType").Value)
        strRegistName = G_objService.SB_MyTrim(rsMsgMess.Fields("RegistName").Value)
        strWXTemplet = G_objService.SB_MyTrim(rsMsgMess.Fields("WXTemplet").Value)
        lMsgSendType = G_objService.SB_MyVal(rsMsgMess.Fields("MsgSendType").Value)
        lMsgCount = G_objService.SB_MyVal(rsMsgMess.Fields("MsgCount").Value)
        strMsgNote = G_objService.SB_MyTrim(rsMsgMess.Fields("MsgNote").Value)
        strHTMLLink = G_objService.SB_MyTrim(rsMsgMess.Fields("HTMLLink").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsMsgMess.Fields("DepartmentNo").Value)
        lMainID = G_objService.SB_MyVal(rsMsgMess.Fields("MainID").Value)
        lSubID = G_objService.SB_MyVal(rsMsgMess.Fields("SubID").Value)
        lOut1ID = G_objService.SB_MyVal(rsMsgMess.Fields("Out1ID").Value)
        lOut2ID = G_objService.SB_MyVal(rsMsgMess.Fields("Out2ID").Value)
        lOut3ID = G_objService.SB_MyVal(rsMsgMess.Fields("Out3ID").Value)
        lOut4ID = G_objService.SB_MyVal(rsMsgMess.Fields("Out4ID").Value)
        lOut5ID = G_objService.SB_MyVal(rsMsgMess.Fields("Out5ID").Value)
        lValidFlag = G_objService.SB_MyVal(rsMsgMess.Fields("ValidFlag").Value)
        rsMsgMess.Close()
        Exit Function

errHandle:
        ' The recordset is closed only if it exists and is still open, because the error may come
        ' from the query itself and leave rsMsgMess as Nothing.
        If Not rsMsgMess Is Nothing AndAlso rsMsgMess.State <> ADODB.ObjectStateEnum.adStateClosed Then rsMsgMess.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Builds an UPDATE that writes all 25 non-key columns from the fields, keyed on MessageID.
    ''' Text goes through SB_FormatSQLString inside single quotes, dates are quoted in yyyy-MM-dd
    ''' HH:mm:ss form, and integers are appended bare.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strResult As String
        strResult = "Update MsgMessage Set "

        strResult = strResult & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Example: the cleared default date yields MakingDate='1900-01-01 00:00:00'.
        strResult = strResult & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult = strResult & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strResult = strResult & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult = strResult & "Substract='" & G_objService.SB_FormatSQLString(strSubstract) & "',"
        strResult = strResult & "Content='" & G_objService.SB_FormatSQLString(strContent) & "',"
        strResult = strResult & "LevelCount=" & lLevelCount & ","
        strResult = strResult & "MessageType=" & lMessageType & ","
        strResult = strResult & "MsgStatus=" & lMsgStatus & ","
        strResult = strResult & "MsgInOutType=" & lMsgInOutType & ","
        strResult = strResult & "RegistName='" & G_objService.SB_FormatSQLString(strRegistName) & "',"
        strResult = strResult & "WXTemplet='" & G_objService.SB_FormatSQLString(strWXTemplet) & "',"
        strResult = strResult & "MsgSendType=" & lMsgSendType & ","
        strResult = strResult & "MsgCount=" & lMsgCount & ","
        strResult = strResult & "MsgNote='" & G_objService.SB_FormatSQLString(strMsgNote) & "',"
        strResult = strResult & "HTMLLink='" & G_objService.SB_FormatSQLString(strHTMLLink) & "',"
        strResult = strResult & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        ' A cleared ID of -1 is written as MainID=-1, with no quotes.
        strResult = strResult & "MainID=" & lMainID & ","
        strResult = strResult & "SubID=" & lSubID & ","
        strResult = strResult & "Out1ID=" & lOut1ID & ","
        strResult = strResult & "Out2ID=" & lOut2ID & ","
        strResult = strResult & "Out3ID=" & lOut3ID & ","
        strResult = strResult & "Out4ID=" & lOut4ID & ","
        strResult = strResult & "Out5ID=" & lOut5ID & ","
        strResult = strResult & "ValidFlag=" & lValidFlag & ""

        ' MessageID appears only in the WHERE clause, never in the SET list, so an update cannot
        ' change the key.
        strResult = strResult & " Where MessageID=" & lMessageID
        GetUpdateSQL = strResult
    End Function
    ''' <summary>
    ''' Builds an INSERT whose 25-name column list and value list must stay in the same order.
    ''' MessageID is left out so the database supplies it and DB_GetInsertID can return it.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strResult As String
        strResult = "Insert Into MsgMessage ("

        strResult = strResult & "MakingPersonNo,"
        strResult = strResult & "MakingDate,"
        strResult = strResult & "LatestPersonNo,"
        strResult = strResult & "LatestDate,"
        strResult = strResult & "Substract,"
        strResult = strResult & "Content,"
        strResult = strResult & "LevelCount,"
        strResult = strResult & "MessageType,"
        strResult = strResult & "MsgStatus,"
        strResult = strResult & "MsgInOutType,"
        strResult = strResult & "RegistName,"
        strResult = strResult & "WXTemplet,"
        strResult = strResult & "MsgSendType,"
        strResult = strResult & "MsgCount,"
        strResult = strResult & "MsgNote,"
        strResult = strResult & "HTMLLink,"
        strResult = strResult & "DepartmentNo,"
        strResult = strResult & "MainID,"
        strResult = strResult & "SubID,"
        strResult = strResult & "Out1ID,"
        strResult = strResult & "Out2ID,"
        strResult = strResult & "Out3ID,"
        strResult = strResult & "Out4ID,"
        strResult = strResult & "Out5ID,"
        strResult = strResult & "ValidFlag"
        ' The values below follow the column order above one for one, quoted and formatted the
        ' same way as in GetUpdateSQL.
        strResult = strResult & ") Values("

        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strResult = strResult & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strResult = strResult & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strSubstract) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strContent) & "',"
        strResult = strResult & lLevelCount & ","
        strResult = strResult & lMessageType & ","
        strResult = strResult & lMsgStatus & ","
        strResult = strResult & lMsgInOutType & ","
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strRegistName) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strWXTemplet) & "',"
        strResult = strResult & lMsgSendType & ","
        strResult = strResult & lMsgCount & ","
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strMsgNote) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strHTMLLink) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strResult = strResult & lMainID & ","
        strResult = strResult & lSubID & ","
        strResult = strResult & lOut1ID & ","
        strResult = strResult & lOut2ID & ","
        strResult = strResult & lOut3ID & ","
        strResult = strResult & lOut4ID & ","
        strResult = strResult & lOut5ID & ","
        strResult = strResult & lValidFlag & ""

        strResult = strResult & ")"
        GetInsertSQL = strResult
    End Function
    ''' <summary>
    ''' Resets every field to its empty value, the status to New and MessageID to -1; the
    ''' constructor, a failed LoadFromDB and a successful Delete all depend on this.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusNew
        lMessageID = -1
        strMakingPersonNo = ""
        ' With Option Strict Off the string converts to a Date at run time, so both dates become
        ' midnight on 1900-01-01.
        dtMakingDate = "1900-01-01"
        strLatestPersonNo = ""
        dtLatestDate = "1900-01-01"
        strSubstract = ""
        strContent = ""
        lLevelCount = 0
        lMessageType = 0
        lMsgStatus = 0
        lMsgInOutType = 0
        strRegistName = ""
        strWXTemplet = ""
        lMsgSendType = 0
        lMsgCount = 0
        strMsgNote = ""
        strHTMLLink = ""
        strDepartmentNo = ""
        ' The ID fields reset to -1, while counts, types and flags reset to 0.
        lMainID = -1
        lSubID = -1
        lOut1ID = -1
        lOut2ID = -1
        lOut3ID = -1
        lOut4ID = -1
        lOut5ID = -1
        lValidFlag = 0
    End Sub
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only Unchanged moves to Changed. New stays New, so an edited new object still inserts, and
    ''' Empty, Changed and Saved are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusEmpty
            Case CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusNew
            Case CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusUnchanged
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusSaved
        End Select
    End Sub
End Class
