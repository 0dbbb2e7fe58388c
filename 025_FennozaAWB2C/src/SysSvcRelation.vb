' Reads and writes one row of the SysSvcRelation table: a master and sub relation type, three
' source IDs and three destination IDs with their type codes, and a note for each side. Each
' instance tracks its own status in lObjStatus. ClearData marks it new, a successful load marks it
' existing, and a property setter that really changes a value moves an existing object to changed
' through ChangeObjStatus. SaveToDB reads that status to choose between the INSERT from
' GetInsertSQL, the UPDATE from GetUpdateSQL, or no write. All database work goes through
' G_objService, which SetService assigns only for a connected server, and failures come back as
' False with text in ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst
Imports CalvoBex.SysConst.SysObjStatusConstants
Imports ADODB

Public Class SysSvcRelation
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Decides what SaveToDB does: new inserts, changed updates, existing writes nothing, and any
    ''' other value is reported as an error.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants

    ''' <summary>
    ''' No method here resets this text, so messages from several failed calls build up one after
    ''' another until the object is discarded.
    ''' </summary>
    Dim strErrorMsg As String

    ''' <summary>
    ''' -1 means the object has no row yet; the value is filled from DB_GetInsertID after an insert
    ''' and used as the WHERE key by update, load and delete.
    ''' </summary>
    Dim lSvcRelationID As Integer

    Dim lMstRelationType As Integer
    Dim lSubRelationType As Integer

    ''' <summary>
    ''' ClearData starts every source and destination ID at -1 and every type field at 0.
    ''' </summary>
    Dim lFrom1ID As Integer '来源1ID
    Dim lFrom2ID As Integer '来源2ID
    Dim lFrom3ID As Integer '来源3ID

    Dim lFrom1Type As Integer '来源1ID类型
    Dim lFrom2Type As Integer '来源2ID类型

    Dim lTo1ID As Integer '目的1ID
    Dim lTo2ID As Integer '目的2ID
    Dim lTo3ID As Integer '目的3ID

    Dim lTo1Type As Integer '类型1
    Dim lTo2Type As Integer '类型2

    Dim strFromNote As String
    Dim strToNote As String

    ''' <summary>
    ''' When the server is not connected, the earlier service is kept and False is returned, so a
    ''' failed call never leaves G_objService pointing at an unconnected server.
    ''' </summary>
    Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

    ''' <summary>
    ''' A new object starts from the ClearData defaults: status new, ID -1, so its first SaveToDB
    ''' inserts.
    ''' </summary>
    Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The setter writes the status directly and skips ChangeObjStatus, so a caller can force a
    ''' state, for example changed to make SaveToDB issue an update.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Setting the key does not call ChangeObjStatus, so it marks nothing as changed; a later
    ''' LoadFromDB with no argument uses this value as the row to read.
    ''' </summary>
    Public Property SvcRelationID() As Integer
        Get
            SvcRelationID = lSvcRelationID
        End Get
        Set(ByVal Value As Integer)
            lSvcRelationID = Value
        End Set
    End Property

    ''' <summary>
    ''' The early exit for an equal value keeps an existing object from being marked changed when a
    ''' field is set to what it already holds; the other data setters follow the same pattern.
    ''' </summary>
    Public Property MstRelationType() As Integer
        Get
            MstRelationType = lMstRelationType
        End Get
        Set(ByVal Value As Integer)
            If lMstRelationType = Value Then Exit Property

            lMstRelationType = Value
            ChangeObjStatus()

        End Set

    End Property

    Public Property SubRelationType() As Integer
        Get
            SubRelationType = lSubRelationType
        End Get
        Set(ByVal Value As Integer)
            If lSubRelationType = Value Then Exit Property

            lSubRelationType = Value
            ChangeObjStatus()

        End Set

    End Property

    Public Property From1ID() As Integer
        Get
            From1ID = lFrom1ID
        End Get
        Set(ByVal Value As Integer)
            If lFrom1ID = Value Then Exit Property

            lFrom1ID = Value
            ChangeObjStatus()

        End Set

    End Property

    Public Property From2ID() As Integer
        Get
            From2ID = lFrom2ID
        End Get
        Set(ByVal Value As Integer)
            If lFrom2ID = Value Then Exit Property

            lFrom2ID = Value
            ChangeObjStatus()

        End Set

    End Property

    Public Property From3ID() As Integer
        Get
            From3ID = lFrom3ID
        End Get
        Set(ByVal Value As Integer)
            If lFrom3ID = Value Then Exit Property

            lFrom3ID = Value
            ChangeObjStatus()

        End Set

    End Property


    Public Property From1Type() As Integer
        Get
            From1Type = lFrom1Type
        End Get
        Set(ByVal Value As Integer)
            If lFrom1Type = Value Then Exit Property

            lFrom1Type = Value
            ChangeObjStatus()

        End Set
    End Property

    Public Property From2Type() As Integer
        Get
            From2Type = lFrom2Type
        End Get
        Set(ByVal Value As Integer)
            If lFrom2Type = Value Then Exit Property

            lFrom2Type = Value
            ChangeObjStatus()

        End Set
    End Property

    Public Property To1ID() As Integer
        Get
            To1ID = lTo1ID
        End Get
        Set(ByVal Value As Integer)
            If lTo1ID = Value Then Exit Property

            lTo1ID = Value
            ChangeObjStatus()

        End Set

    End Property

    Public Property To2ID() As Integer
        Get
            To2ID = lTo2ID
        End Get
        Set(ByVal Value As Integer)
            If lTo2ID = Value Then Exit Property

            lTo2ID = Value
            ChangeObjStatus()

        End Set

    End Property

    Public Property To3ID() As Integer
        Get
            To3ID = lTo3ID
        End Get
        Set(ByVal Value As Integer)
            If lTo3ID = Value Then Exit Property

            lTo3ID = Value
            ChangeObjStatus()

        End Set

    End Property


    Public Property To1Type() As Integer
        Get
            To1Type = lTo1Type
        End Get
        Set(ByVal Value As Integer)
            If lTo1Type = Value Then Exit Property

            lTo1Type = Value
            ChangeObjStatus()

        End Set
    End Property

    Public Property To2Type() As Integer
        Get
            To2Type = lTo2Type
        End Get
        Set(ByVal Value As Integer)
            If lTo2Type = Value Then Exit Property

            lTo2Type = Value
            ChangeObjStatus()

        End Set
    End Property

    Public Property FromNote() As String
        Get
            FromNote = strFromNote
        End Get
        Set(ByVal Value As String)
            ' With VB string comparison, Nothing equals an empty string, so setting Nothing on an
            ' empty note exits without marking a change.
            If strFromNote = Value Then Exit Property

            strFromNote = Value
            ChangeObjStatus()

        End Set
    End Property

    Public Property ToNote() As String
        Get
            ToNote = strToNote
        End Get
        Set(ByVal Value As String)
            If strToNote = Value Then Exit Property

            strToNote = Value
            ChangeObjStatus()

        End Set
    End Property

    ''' <summary>
    ''' With no argument the current SvcRelationID is used; if that is still -1, as after ClearData,
    ''' the function returns False at once without touching the fields or the message.
    ''' </summary>
    Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lSvcRelationID
        If lKey < 0 Then Exit Function

        ' Any later failure jumps to L1, where ClearData wipes every field and sets the status
        ' back to new, so a failed load never leaves half-read values behind.
        LoadFromDB = False

        If G_objService.DB_IsConnect Then

            If LoadDataFromDB(lKey) Then
                lSvcRelationID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Status becomes existing only after a successful read, so a SaveToDB straight after a
        ' load writes nothing until a setter changes a value.
        lObjStatus = OBJECT_EXIST

        Exit Function
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Turns stored data into a new unsaved object so that the next SaveToDB inserts a second row
    ''' with the same values.
    ''' </summary>
    Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lSvcRelationID

        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' If this object already holds the requested row unchanged, no database read is needed;
        ' only the status flips to new. For example, holding row 7 as existing, CopyFromDB(7)
        ' leaves ID 7, and the insert then replaces it with the new key. A changed object is
        ' reloaded instead, which discards its unsaved edits.
        If lKey = lSvcRelationID And lObjStatus = OBJECT_EXIST Then
            lObjStatus = OBJECT_NEW
            CopyFromDB = True
        Else
            If LoadFromDB(lKey) Then
                ' Clearing the key after the load keeps the copy from being tied to the row it was
                ' read from.
                lSvcRelationID = -1
                lObjStatus = OBJECT_NEW
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Unlike LoadFromDB, a failure here leaves every field and the status as they were, so the
    ''' caller can read ErrorMessage and try again.
    ''' </summary>
    Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim strSQL As String

        If G_objService.DB_IsConnect Then

            Select Case lObjStatus

                Case OBJECT_NEW

                    strSQL = GetInsertSQL()

                    ' Only a returned key greater than zero counts as success; otherwise the
                    ' returned value stays in lSvcRelationID while the status stays new.
                    lSvcRelationID = G_objService.DB_GetInsertID(strSQL, False)

                    If lSvcRelationID > 0 Then
                        lObjStatus = OBJECT_EXIST
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case OBJECT_CHANGED

                    ' The UPDATE is keyed on the current lSvcRelationID, so that value must still
                    ' be the row that was loaded.
                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = OBJECT_EXIST
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' An unchanged object needs no write and still reports success.
                Case OBJECT_EXIST

                    SaveToDB = True

                ' OBJECT_NULL lands here, because ChangeObjStatus never moves an object out of
                ' that state.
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
    End Function

    ''' <summary>
    ''' The key may name a row other than the one this object holds, yet on success this object is
    ''' still cleared and set to new.
    ''' </summary>
    Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If lKey < 0 Then lKey = lSvcRelationID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then

            ' The key is a number joined straight into the SQL text.
            strSQL = "Delete From SysSvcRelation Where SvcRelationID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = OBJECT_NEW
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

        ' Runs only after a successful delete, resetting the ID to -1 and every field to its
        ' default.
        ClearData()

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Fields are filled only after the EOF check, so a missing key returns False with no field
    ''' changed; LoadFromDB then clears them anyway.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim objRst As Recordset
        Dim strSQL As String

        strSQL = "Select * From SysSvcRelation Where SvcRelationID = " & lKey

        objRst = G_objService.DB_ExecSelectSQL(strSQL, False)

        If objRst.EOF Then
            LoadDataFromDB = False
            objRst.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        ' Each numeric column goes through SB_MyVal and each note through SB_MyTrim before being
        ' stored in its field.
        lMstRelationType = G_objService.SB_MyVal(objRst.Fields("MstRelationType").Value)
        lSubRelationType = G_objService.SB_MyVal(objRst.Fields("SubRelationType").Value)

        lFrom1ID = G_objService.SB_MyVal(objRst.Fields("From1ID").Value)
        lFrom2ID = G_objService.SB_MyVal(objRst.Fields("From2ID").Value)
        lFrom3ID = G_objService.SB_MyVal(objRst.Fields("From3ID").Value)

        lFrom1Type = G_objService.SB_MyVal(objRst.Fields("From1Type").Value)
        lFrom2Type = G_objService.SB_MyVal(objRst.Fields("From2Type").Value)

        lTo1ID = G_objService.SB_MyVal(objRst.Fields("To1ID").Value)
        lTo2ID = G_objService.SB_MyVal(objRst.Fields("To2ID").Value)
        lTo3ID = G_objService.SB_MyVal(objRst.Fields("To3ID").Value)

        lTo1Type = G_objService.SB_MyVal(objRst.Fields("To1Type").Value)
        lTo2Type = G_objService.SB_MyVal(objRst.Fields("To2Type").Value)

        strFromNote = G_objService.SB_MyTrim(objRst.Fields("FromNote").Value)

        strToNote = G_objService.SB_MyTrim(objRst.Fields("ToNote").Value)


        objRst.Close()
        Exit Function
L0:
        LoadDataFromDB = False
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Numeric fields are joined unquoted, so an unset To1ID gives "To1ID=-1,"; only the two notes
    ''' are quoted, after passing through SB_FormatSQLString.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strMySQL As String
        strMySQL = "Update SysSvcRelation Set "
        strMySQL = strMySQL & "MstRelationType=" & lMstRelationType & ","
        strMySQL = strMySQL & "SubRelationType=" & lSubRelationType & ","
        strMySQL = strMySQL & "From1ID=" & lFrom1ID & ","
        strMySQL = strMySQL & "From2ID=" & lFrom2ID & ","
        strMySQL = strMySQL & "From3ID=" & lFrom3ID & ","

        strMySQL = strMySQL & "From1Type=" & lFrom1Type & ","
        strMySQL = strMySQL & "From2Type=" & lFrom2Type & ","

        strMySQL = strMySQL & "To1ID=" & lTo1ID & ","
        strMySQL = strMySQL & "To2ID=" & lTo2ID & ","
        strMySQL = strMySQL & "To3ID=" & lTo3ID & ","

        strMySQL = strMySQL & "To1Type=" & lTo1Type & ","
        strMySQL = strMySQL & "To2Type=" & lTo2Type & ","

        strMySQL = strMySQL & "FromNote='" & G_objService.SB_FormatSQLString(strFromNote) & "',"
        strMySQL = strMySQL & "ToNote='" & G_objService.SB_FormatSQLString(strToNote) & "'"

        strMySQL = strMySQL & " Where SvcRelationID=" & lSvcRelationID

        GetUpdateSQL = strMySQL

    End Function
    ''' <summary>
    ''' The column list and the value list must stay in the same order. A new column needs matching
    ''' edits here, in GetUpdateSQL, in LoadDataFromDB and in ClearData. SvcRelationID is left out
    ''' because SaveToDB gets it from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strMySQL As String

        strMySQL = "Insert Into SysSvcRelation ("

        strMySQL = strMySQL & "MstRelationType,"
        strMySQL = strMySQL & "SubRelationType,"

        strMySQL = strMySQL & "From1ID,"
        strMySQL = strMySQL & "From2ID,"
        strMySQL = strMySQL & "From3ID,"

        strMySQL = strMySQL & "From1Type,"
        strMySQL = strMySQL & "From2Type,"
        strMySQL = strMySQL & "To1ID,"
        strMySQL = strMySQL & "To2ID,"
        strMySQL = strMySQL & "To3ID,"

        strMySQL = strMySQL & "To1Type,"
        strMySQL = strMySQL & "To2Type,"

        strMySQL = strMySQL & "FromNote,"
        strMySQL = strMySQL & "ToNote"


        strMySQL = strMySQL & ") Values("

        strMySQL = strMySQL & lMstRelationType & ","
        strMySQL = strMySQL & lSubRelationType & ","

        strMySQL = strMySQL & lFrom1ID & ","
        strMySQL = strMySQL & lFrom2ID & ","
        strMySQL = strMySQL & lFrom3ID & ","

        strMySQL = strMySQL & lFrom1Type & ","
        strMySQL = strMySQL & lFrom2Type & ","

        strMySQL = strMySQL & lTo1ID & ","
        strMySQL = strMySQL & lTo2ID & ","
        strMySQL = strMySQL & lTo3ID & ","

        strMySQL = strMySQL & lTo1Type & ","
        strMySQL = strMySQL & lTo2Type & ","

        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strFromNote) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strToNote) & "'"

        strMySQL = strMySQL & ")"

        GetInsertSQL = strMySQL

    End Function

    ''' <summary>
    ''' Resets the status as well as the data, so after this call SaveToDB inserts rather than
    ''' updates.
    ''' </summary>
    Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = OBJECT_NEW

        lSvcRelationID = -1

        lMstRelationType = 0
        lSubRelationType = 0

        lFrom1ID = -1
        lFrom2ID = -1
        lFrom3ID = -1

        lFrom1Type = 0
        lFrom2Type = 0

        lTo1ID = -1
        lTo2ID = -1
        lTo3ID = -1

        lTo1Type = 0
        lTo2Type = 0

        strFromNote = ""
        strToNote = ""

    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only an existing object becomes changed. A new one stays new, so edits before the first save
    ''' still lead to an insert; a changed one stays changed, and a null one stays null.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case OBJECT_NEW
            Case OBJECT_CHANGED
            Case OBJECT_EXIST
                lObjStatus = OBJECT_CHANGED
            Case OBJECT_NULL
        End Select
    End Sub

End Class
