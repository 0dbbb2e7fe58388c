' Keeps one row of the MsgToPerson table in memory, keyed by ToPersonID. The row holds the
' MessageID it belongs to, a recipient number, read and delete flags, three pairs of flag and name
' columns, and a read date. Reads go through LoadDataFromDB, and writes go through SaveToDB with
' SQL from GetInsertSQL or GetUpdateSQL, all on the G_objService that SetService sets. lObjStatus
' picks the write: CopyNew inserts and takes the new ToPersonID, ToChange updates by ToPersonID,
' and NoChange writes nothing. A data property setter that stores a different value marks a loaded
' row ToChange, but the key setter never does.
Option Strict Off
Option Explicit On

Public Class OAMsgTo : Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Decides what SaveToDB does. It is CopyNew after ClearData, NoChange after a good load or
    ''' save, and ToChange once a loaded row is edited.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text that failing methods set or extend. It survives ClearData, so it can include text
    ''' from earlier calls.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Row key of MsgToPerson. The value -1 stands for no held row and makes the key-taking methods
    ''' stop when no key is passed.
    ''' </summary>
    Private lToPersonID As Integer
    ''' <summary>
    ''' ClearData sets this to -1, unlike the other numeric columns, which it sets to 0.
    ''' </summary>
    Private lMessageID As Integer
    Private strToPersonNo As String
    Private lReadFlag As Integer
    Private lDeleteFlag As Integer
    Private lCargoMSNFlag As Integer
    Private strCargoMSNName As String
    Private lEmailFlag As Integer
    Private strEmailName As String
    Private lSMSFlag As Integer
    Private strSMSName As String
    ''' <summary>
    ''' ClearData sets this to 1900-01-01, which is written as '1900-01-01 00:00:00' if the row is
    ''' saved unchanged.
    ''' </summary>
    Private dtReadDate As Date

    Public Sub New()

        ' Construction clears the object, so it begins in CopyNew with ToPersonID -1 and is ready
        ' to be inserted.
        SetDefaultNew()

    End Sub

    ''' <summary>
    ''' The server is taken only when it reports a live connection. A refused server leaves the
    ''' earlier G_objService unchanged.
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
            ' Assigns the state as given, bypassing ChangeObjStatus, so a caller can move the
            ' object to any state, including ones SaveToDB refuses.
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

    Public Property ToPersonID() As Integer
        Get
            ToPersonID = lToPersonID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the key does not mark the object changed. It only changes which row later
            ' loads, deletes and updates use.
            lToPersonID = Value
        End Set
    End Property

    Public Property MessageID() As Integer
        Get
            MessageID = lMessageID
        End Get
        Set(ByVal Value As Integer)
            ' Because of the inequality check, for example, a loaded row keeps NoChange when
            ' MessageID is set to the value it already holds, and turns ToChange only for a
            ' different value.
            If lMessageID <> Value Then
                lMessageID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ToPersonNo() As String
        Get
            ToPersonNo = strToPersonNo
        End Get
        Set(ByVal Value As String)
            If strToPersonNo <> Value Then
                strToPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReadFlag() As Integer
        Get
            ReadFlag = lReadFlag
        End Get
        Set(ByVal Value As Integer)
            If lReadFlag <> Value Then
                lReadFlag = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoMSNFlag() As Integer
        Get
            CargoMSNFlag = lCargoMSNFlag
        End Get
        Set(ByVal Value As Integer)
            If lCargoMSNFlag <> Value Then
                lCargoMSNFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoMSNName() As String
        Get
            CargoMSNName = strCargoMSNName
        End Get
        Set(ByVal Value As String)
            If strCargoMSNName <> Value Then
                strCargoMSNName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EmailFlag() As Integer
        Get
            EmailFlag = lEmailFlag
        End Get
        Set(ByVal Value As Integer)
            If lEmailFlag <> Value Then
                lEmailFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EmailName() As String
        Get
            EmailName = strEmailName
        End Get
        Set(ByVal Value As String)
            If strEmailName <> Value Then
                strEmailName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SMSFlag() As Integer
        Get
            SMSFlag = lSMSFlag
        End Get
        Set(ByVal Value As Integer)
            If lSMSFlag <> Value Then
                lSMSFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SMSName() As String
        Get
            SMSName = strSMSName
        End Get
        Set(ByVal Value As String)
            If strSMSName <> Value Then
                strSMSName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReadDate() As Date
        Get
            ReadDate = dtReadDate
        End Get
        Set(ByVal Value As Date)
            If dtReadDate <> Value Then
                dtReadDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads row lKey, or the held ToPersonID when no key is passed. A key that is still negative
    ''' returns False and changes nothing. A missing row, a lost connection or a read error clears
    ''' the object and extends the error text, while success keeps the key and sets NoChange.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lToPersonID
        If lKey < 0 Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                ' The loader fills only data columns, so the key that was found is kept here.
                lToPersonID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only after a full load, so the freshly read values count as matching the
        ' database.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_NoChange

        Exit Function

L1:
        ' Clearing on failure returns the object to CopyNew with key -1, so no partial row is
        ' mistaken for a loaded one.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function

    End Function

    ''' <summary>
    ''' Prepares a duplicate of a stored row. For example, CopyFromDB(15) loads row 15 and then
    ''' drops the key to -1 with state CopyNew, so SaveToDB inserts a new MsgToPerson row with the
    ''' same values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lToPersonID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' The held record already matches the database, so no reload is done. The source key
        ' is dropped as on the reload path.
        If lKey = lToPersonID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_NoChange Then
            lToPersonID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_CopyNew
            CopyFromDB = True
            Exit Function
        End If

        ' When this load fails, LoadFromDB has already cleared the object, so the False result
        ' comes with empty fields.
        If LoadFromDB(lKey) = True Then
            lToPersonID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_CopyNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ''' <summary>
    ''' Chooses the write from lObjStatus and returns True when it succeeded or was not needed. Any
    ''' state other than CopyNew, ToChange or NoChange, such as ToDelete, is refused with error
    ''' text.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        If G_objService.DB_IsConnect = True Then

            Dim strSQL As String

            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_CopyNew
                    strSQL = GetInsertSQL()
                    ' The inserted row's key replaces ToPersonID. Only a positive key counts as
                    ' success, and on failure the returned value stays in ToPersonID.
                    lToPersonID = G_objService.DB_GetInsertID(strSQL, False)

                    If lToPersonID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_NoChange
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_ToChange
                    ' For example, after LoadFromDB(15) and setting ReadFlag from 0 to 1, the
                    ' state is ToChange, and this sends an Update ending in Where ToPersonID=15.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_NoChange
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_NoChange
                    SaveToDB = True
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
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function

    End Function

    ''' <summary>
    ''' Deletes row lKey, or the held row when no key is passed, and fails with error text for a
    ''' negative key. Whatever row was named, a successful delete clears the held values afterwards.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lToPersonID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect = True Then

            Dim strSQL As String

            ' The key is an Integer joined into the text, so only digits and a sign can reach the
            ' statement.
            strSQL = "Delete From MsgToPerson Where ToPersonID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_CopyNew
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
        ' After clearing, the state is CopyNew with key -1, so calling SaveToDB next would insert
        ' the blank values as a new row.
        Call ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function

    End Function

    ''' <summary>
    ''' Selects one MsgToPerson row and copies its columns into the fields through the service's
    ''' conversion helpers. It returns False without error text when no row matches, and False with
    ''' error text on a read error. The key and the state are set by LoadFromDB, not here.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rdData As ADODB.Recordset
        rdData = G_objService.DB_ExecSelectSQL("Select * From MsgToPerson Where ToPersonID = " & lKey, False)

        ' A recordset at EOF right after the select means that this key has no row.
        If rdData.EOF = True Then
            LoadDataFromDB = False
            rdData.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        lMessageID = G_objService.SB_MyVal(rdData.Fields("MessageID").Value)
        strToPersonNo = G_objService.SB_MyTrim(rdData.Fields("ToPersonNo").Value)
        lReadFlag = G_objService.SB_MyVal(rdData.Fields("ReadFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rdData.Fields("DeleteFlag").Value)
        lCargoMSNFlag = G_objService.SB_MyVal(rdData.Fields("CargoMSNFlag").Value)
        strCargoMSNName = G_objService.SB_MyTrim(rdData.Fields("CargoMSNName").Value)
        lEmailFlag = G_objService.SB_MyVal(rdData.Fields("EmailFlag").Value)
        strEmailName = G_objService.SB_MyTrim(rdData.Fields("EmailName").Value)
        lSMSFlag = G_objService.SB_MyVal(rdData.Fields("SMSFlag").Value)
        strSMSName = G_objService.SB_MyTrim(rdData.Fields("SMSName").Value)
        dtReadDate = G_objService.DB_MyDate(rdData.Fields("ReadDate").Value)
        rdData.Close()

        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' AndAlso keeps State from being read when the select returned Nothing, and the state test
        ' avoids closing a recordset that is already closed.
        If Not rdData Is Nothing AndAlso rdData.State <> ADODB.ObjectStateEnum.adStateClosed Then rdData.Close()
        LoadDataFromDB = False
        Exit Function

    End Function

    ''' <summary>
    ''' Builds an Update of all eleven data columns for the held key. Text columns are quoted after
    ''' SB_FormatSQLString, flags and MessageID go in as numbers, and ReadDate uses yyyy-MM-dd
    ''' HH:mm:ss.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update MsgToPerson Set "

        strSQL = strSQL & "MessageID=" & lMessageID & ","
        strSQL = strSQL & "ToPersonNo='" & G_objService.SB_FormatSQLString(strToPersonNo) & "',"
        strSQL = strSQL & "ReadFlag=" & lReadFlag & ","
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        strSQL = strSQL & "CargoMSNFlag=" & lCargoMSNFlag & ","
        strSQL = strSQL & "CargoMSNName='" & G_objService.SB_FormatSQLString(strCargoMSNName) & "',"
        strSQL = strSQL & "EmailFlag=" & lEmailFlag & ","
        strSQL = strSQL & "EmailName='" & G_objService.SB_FormatSQLString(strEmailName) & "',"
        strSQL = strSQL & "SMSFlag=" & lSMSFlag & ","
        strSQL = strSQL & "SMSName='" & G_objService.SB_FormatSQLString(strSMSName) & "',"
        strSQL = strSQL & "ReadDate='" & Format(dtReadDate, "yyyy-MM-dd HH:mm:ss") & "'"

        ' The Where clause uses the held ToPersonID, so the update reaches the row that was loaded
        ' or inserted.
        strSQL = strSQL & " Where ToPersonID=" & lToPersonID

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' Omits ToPersonID so the database assigns it and DB_GetInsertID can return it. The order of
    ''' the value list below must match this column list one for one.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        strSQL = "Insert Into MsgToPerson ("

        strSQL = strSQL & "MessageID,"
        strSQL = strSQL & "ToPersonNo,"
        strSQL = strSQL & "ReadFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "CargoMSNFlag,"
        strSQL = strSQL & "CargoMSNName,"
        strSQL = strSQL & "EmailFlag,"
        strSQL = strSQL & "EmailName,"
        strSQL = strSQL & "SMSFlag,"
        strSQL = strSQL & "SMSName,"
        strSQL = strSQL & "ReadDate"

        strSQL = strSQL & ") Values("

        ' Values are joined in column order. Strings are quoted after SB_FormatSQLString, and
        ' numbers are not quoted.
        strSQL = strSQL & lMessageID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strToPersonNo) & "',"
        strSQL = strSQL & lReadFlag & ","
        strSQL = strSQL & lDeleteFlag & ","
        strSQL = strSQL & lCargoMSNFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoMSNName) & "',"
        strSQL = strSQL & lEmailFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmailName) & "',"
        strSQL = strSQL & lSMSFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSMSName) & "',"
        strSQL = strSQL & "'" & Format(dtReadDate, "yyyy-MM-dd HH:mm:ss") & "'"

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Puts every field back to its new-object default and sets CopyNew. The error text and the
    ''' service are not touched.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_CopyNew
        lToPersonID = -1
        lMessageID = -1
        strToPersonNo = ""
        lReadFlag = 0
        lDeleteFlag = 0
        lCargoMSNFlag = 0
        strCargoMSNName = ""
        lEmailFlag = 0
        strEmailName = ""
        lSMSFlag = 0
        strSMSName = ""
        dtReadDate = CDate("1900-01-01")

    End Sub

    Private Sub SetDefaultNew()

        Call ClearData()

    End Sub

    ''' <summary>
    ''' Moves only NoChange to ToChange, so an edited loaded row is updated. CopyNew stays CopyNew
    ''' so an unsaved object is still inserted, and ToChange and ToDelete are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_CopyNew

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_ToChange

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_NoChange
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_ToChange
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_ToDelete

        End Select

    End Sub

End Class
