' Holds one row of the WMSOutBoxDtl table in memory and moves it to and from the database through
' the service object stored by SetService. The object keeps a status value that decides what
' SaveToDB does: New rows are inserted, Modified rows are updated, and rows loaded unchanged from
' the database are left alone. Property setters move a loaded row to Modified only when a value
' really changes. Every insert, update or delete is followed by a call to WMSOutPallet.CheckTotal
' for each pallet the row belongs to, or belonged to, with a positive pallet ID. Call SetService
' with a connected service before any database method.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst

Public Class WMSOutBoxDtl
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Despite the note, this status is read and written throughout. SaveToDB, CopyFromDB,
    ''' ClearData and ChangeObjStatus all depend on it.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants = 0 'Now We Don't Use This
    ''' <summary>
    ''' Failure paths append to this text and no shown method resets it, so one message can hold
    ''' several errors in a row.
    ''' </summary>
    Private strErrorMsg As String = ""


    ''' <summary>
    ''' Primary key. ClearData sets it to -1, meaning no stored row. SaveToDB fills it from the
    ''' insert result.
    ''' </summary>
    Private lOutBoxDtlID As Integer                 'OutBoxDtlID
    Private lOutBoxID As Integer                    'OutBoxID
    Private lOutPalletID As Integer                 'OutPalletID
    Private lOutPreItemID As Integer                'OutPreItemID
    Private strOutCargoNo As String                 'OutCargoNo
    Private cOutCargoQty As Decimal                 'OutCargoQty
    Private cOutCargoPkgQty As Decimal              'OutCargoPkgQty
    Private strOutCargoBarCode As String            'OutCargoBarCode
    Private dtMakingDate As Date                    'MakingDate
    Private strMakingPersonNo As String             'MakingPersonNo
    Private strOutCargoNote As String               'OutCargoNote


    ''' <summary>
    ''' ClearData runs through SetDefaultNew, so a new object starts as status New with -1 IDs and a
    ''' 1900-01-01 MakingDate.
    ''' </summary>
    Sub New()
        SetDefaultNew()
    End Sub


    ''' <summary>
    ''' The service is stored only if it reports a live connection. On False, the object keeps
    ''' whatever service it had before.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
            Exit Function
        End If
        SetService = False
    End Function


    Public Property ObjStatus() As SysObjStatusConstants
        Get
            'Now We Don't Use This
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            'Now We Don't Use This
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
    ''' Unlike the other setters, this one never calls ChangeObjStatus, so changing the key alone
    ''' does not make SaveToDB write anything.
    ''' </summary>
    Public Property OutBoxDtlID() As Integer
        'OutBoxDtlID
        Get
            OutBoxDtlID = lOutBoxDtlID
        End Get
        Set(ByVal Value As Integer)
            lOutBoxDtlID = Value
        End Set
    End Property

    Public Property OutBoxID() As Integer
        'OutBoxID
        Get
            OutBoxID = lOutBoxID
        End Get
        Set(ByVal Value As Integer)
            ' The comparison makes assigning the current value a no-op, so a loaded row stays
            ' FromDB and SaveToDB issues no update.
            If lOutBoxID <> Value Then
                lOutBoxID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPalletID() As Integer
        'OutPalletID
        Get
            OutPalletID = lOutPalletID
        End Get
        Set(ByVal Value As Integer)
            If lOutPalletID <> Value Then
                lOutPalletID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemID() As Integer
        'OutPreItemID
        Get
            OutPreItemID = lOutPreItemID
        End Get
        Set(ByVal Value As Integer)
            If lOutPreItemID <> Value Then
                lOutPreItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutCargoNo() As String
        'OutCargoNo
        Get
            OutCargoNo = strOutCargoNo
        End Get
        Set(ByVal Value As String)
            If strOutCargoNo <> Value Then
                strOutCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutCargoQty() As Decimal
        'OutCargoQty
        Get
            OutCargoQty = cOutCargoQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutCargoQty <> Value Then
                cOutCargoQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutCargoPkgQty() As Decimal
        'OutCargoPkgQty
        Get
            OutCargoPkgQty = cOutCargoPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutCargoPkgQty <> Value Then
                cOutCargoPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutCargoBarCode() As String
        'OutCargoBarCode
        Get
            OutCargoBarCode = strOutCargoBarCode
        End Get
        Set(ByVal Value As String)
            If strOutCargoBarCode <> Value Then
                strOutCargoBarCode = Value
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

    Public Property OutCargoNote() As String
        'OutCargoNote
        Get
            OutCargoNote = strOutCargoNote
        End Get
        Set(ByVal Value As String)
            If strOutCargoNote <> Value Then
                strOutCargoNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' The default -1 means use the current OutBoxDtlID. A negative key exits before any query and
    ''' returns the Boolean default False.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo UnableToLoad

        If lKey < 0 Then
            lKey = lOutBoxDtlID
        End If
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False

        ' Jumping to the handler clears all fields, so a failed load never leaves a row
        ' half-filled.
        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            GoTo UnableToLoad
        End If

        If LoadDataFromDB(lKey) = False Then GoTo UnableToLoad

        ' The status is set to FromDB only after the fields are filled, so later setter calls
        ' switch the row to Modified.
        lOutBoxDtlID = lKey
        LoadFromDB = True
        lObjStatus = SysObjStatusConstants.SysObjFromDB_e

        Exit Function
UnableToLoad:
        ' ErrorToString with no argument describes the current Err. On a GoTo from this code that
        ' may be empty, and then only the message set above remains.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function


    ''' <summary>
    ''' Makes this object a copy of a stored row that the next SaveToDB inserts as a new record. For
    ''' example, with key 12 already loaded, the ID becomes -1 and the status New, so saving inserts
    ''' a duplicate of row 12 with a fresh ID.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lOutBoxDtlID
        End If
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        ElseIf lKey = lOutBoxDtlID And lObjStatus = SysObjStatusConstants.SysObjFromDB_e Then
            lOutBoxDtlID = -1
            lObjStatus = SysObjStatusConstants.SysObjNew_e
            CopyFromDB = True
            Exit Function
        ElseIf LoadFromDB(lKey) Then
            lOutBoxDtlID = -1
            lObjStatus = SysObjStatusConstants.SysObjNew_e
            CopyFromDB = True
            Exit Function
        End If
        CopyFromDB = False
    End Function


    ''' <summary>
    ''' The status chooses the action. New inserts, Modified updates, FromDB returns True without
    ''' touching the database, and any other status, including InDeleting, fails.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo UnableToSave

        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            GoTo UnableToSave
        End If
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjNew_e
                Dim strSQL As String
                strSQL = GetInsertSQL()
                ' A positive ID is taken as a successful insert. Zero or less is reported as an
                ' insert error.
                lOutBoxDtlID = G_objService.DB_GetInsertID(strSQL, False)
                If lOutBoxDtlID > 0 Then
                    ' Pallet IDs of -1, as set by ClearData, or 0 skip the CheckTotal call.
                    If lOutPalletID > 0 Then
                        Dim clsOutPallet As New WMSOutPallet
                        clsOutPallet.SetService(G_objService)
                        clsOutPallet.CheckTotal(lOutPalletID)
                    End If
                    lObjStatus = SysObjStatusConstants.SysObjFromDB_e
                    SaveToDB = True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo UnableToSave
                End If
            Case SysObjStatusConstants.SysObjModified_e
                Dim strSQL As String
                strSQL = GetUpdateSQL()
                ' The old row is read before the update runs, so it still shows the pallet the row
                ' used to belong to.
                Dim clsOldDtl As New WMSOutBoxDtl
                clsOldDtl.SetService(G_objService)
                clsOldDtl.LoadFromDB(lOutBoxDtlID)
                Dim lOldPalletID As Integer = clsOldDtl.OutPalletID
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    If lOutPalletID > 0 Then
                        Dim clsOutPallet As New WMSOutPallet
                        clsOutPallet.SetService(G_objService)
                        clsOutPallet.CheckTotal(lOutPalletID)
                    End If
                    ' When the row moves between pallets, both pallets get a CheckTotal call. For
                    ' example, moving from pallet 5 to pallet 7 calls CheckTotal(7) and then
                    ' CheckTotal(5). If both IDs are 5, only one call is made.
                    If lOldPalletID > 0 And lOldPalletID <> lOutPalletID Then
                        Dim clsOldPallet As New WMSOutPallet
                        clsOldPallet.SetService(G_objService)
                        clsOldPallet.CheckTotal(lOldPalletID)
                    End If

                    lObjStatus = SysObjStatusConstants.SysObjFromDB_e
                    SaveToDB = True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo UnableToSave
                End If
            ' An unchanged loaded row counts as saved, with no SQL sent.
            Case SysObjStatusConstants.SysObjFromDB_e
                SaveToDB = True
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo UnableToSave
        End Select

        Exit Function

UnableToSave:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function


    ''' <summary>
    ''' The default -1 again means use the current OutBoxDtlID. If that is also negative, the method
    ''' fails before any connection check.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo CannotDeleteObject

        If lKey < 0 Then
            lKey = lOutBoxDtlID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            GoTo CannotDeleteObject
        End If

        Dim strSQL As String
        ' A separate object loads the row before the delete, so its pallet ID is still known
        ' afterwards for CheckTotal. If this load fails, its OutPalletID is -1 and no pallet call
        ' is made.
        Dim clsOutBoxDtl As New WMSOutBoxDtl
        clsOutBoxDtl.SetService(G_objService)
        clsOutBoxDtl.LoadFromDB(lKey)


        ' The key is given as an argument, so this can delete a row other than the one this object
        ' holds. Even then, the object's own fields are cleared on success.
        strSQL = "Delete From WMSOutBoxDtl Where OutBoxDtlID= " & lKey
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            If clsOutBoxDtl.OutPalletID > 0 Then
                Dim clsOutPallet As New WMSOutPallet
                clsOutPallet.SetService(G_objService)
                clsOutPallet.CheckTotal(clsOutBoxDtl.OutPalletID)
            End If


            lObjStatus = SysObjStatusConstants.SysObjNew_e
            Delete = True
        Else
            strErrorMsg = "删除数据错误!"
            GoTo CannotDeleteObject
        End If
        Delete = True


        ' After a successful delete the object is back to a blank New state with ID -1, so a later
        ' SaveToDB would insert the cleared values.
        ClearData()

        Exit Function
CannotDeleteObject:

        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function


    ''' <summary>
    ''' Fills every field from the row with the given key. It returns False without changing any
    ''' field when no row matches. It does not set the status; LoadFromDB does that.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ExitErr


        Dim rsRecordset As Recordset
        rsRecordset = G_objService.DB_ExecSelectSQL("Select * From WMSOutBoxDtl Where OutBoxDtlID = " & lKey, False)
        ' An empty result means no matching key. The recordset is closed here because the normal
        ' close further down is never reached.
        If rsRecordset.EOF Then
            LoadDataFromDB = False
            rsRecordset.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        ' Columns are read by name, so renaming a table column breaks the load at run time and
        ' sends it to ExitErr.
        lOutBoxDtlID = G_objService.SB_MyVal(rsRecordset.Fields("OutBoxDtlID").Value)
        lOutBoxID = G_objService.SB_MyVal(rsRecordset.Fields("OutBoxID").Value)
        lOutPalletID = G_objService.SB_MyVal(rsRecordset.Fields("OutPalletID").Value)
        lOutPreItemID = G_objService.SB_MyVal(rsRecordset.Fields("OutPreItemID").Value)
        strOutCargoNo = G_objService.SB_MyTrim(rsRecordset.Fields("OutCargoNo").Value)
        cOutCargoQty = G_objService.SB_MyVal(rsRecordset.Fields("OutCargoQty").Value)
        cOutCargoPkgQty = G_objService.SB_MyVal(rsRecordset.Fields("OutCargoPkgQty").Value)
        strOutCargoBarCode = G_objService.SB_MyTrim(rsRecordset.Fields("OutCargoBarCode").Value)
        dtMakingDate = G_objService.DB_MyDate(rsRecordset.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsRecordset.Fields("MakingPersonNo").Value)
        strOutCargoNote = G_objService.SB_MyTrim(rsRecordset.Fields("OutCargoNote").Value)
        rsRecordset.Close()
        Exit Function

ExitErr:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' The recordset is closed only if it exists and is still open, because the error may
        ' happen before the query returns or after the close.
        If Not rsRecordset Is Nothing AndAlso rsRecordset.State <> ObjectStateEnum.adStateClosed Then
            rsRecordset.Close()
        End If
    End Function


    ''' <summary>
    ''' Writes every column except the key from the current fields. Numbers go in unquoted through
    ''' CStr, text goes quoted through SB_FormatSQLString, and the date is quoted in yyyy-MM-dd
    ''' HH:mm:ss form. For example, the ClearData default date becomes '1900-01-01 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update WMSOutBoxDtl Set " _
        & "OutBoxID=" & CStr(lOutBoxID) & "," _
        & "OutPalletID=" & CStr(lOutPalletID) & "," _
        & "OutPreItemID=" & CStr(lOutPreItemID) & "," _
        & "OutCargoNo='" & G_objService.SB_FormatSQLString(strOutCargoNo) & "'," _
        & "OutCargoQty=" & CStr(cOutCargoQty) & "," _
        & "OutCargoPkgQty=" & CStr(cOutCargoPkgQty) & "," _
        & "OutCargoBarCode='" & G_objService.SB_FormatSQLString(strOutCargoBarCode) & "'," _
        & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'," _
        & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'," _
        & "OutCargoNote='" & G_objService.SB_FormatSQLString(strOutCargoNote) & "'"
        ' The key from lOutBoxDtlID limits the update to this one row.
        strSQL = strSQL & " Where OutBoxDtlID=" & lOutBoxDtlID
        GetUpdateSQL = strSQL
    End Function


    ''' <summary>
    ''' OutBoxDtlID is left out of the insert because SaveToDB gets the new key back from
    ''' DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into WMSOutBoxDtl ("

        strSQL = strSQL & "OutBoxID,"
        strSQL = strSQL & "OutPalletID,"
        strSQL = strSQL & "OutPreItemID,"
        strSQL = strSQL & "OutCargoNo,"
        strSQL = strSQL & "OutCargoQty,"
        strSQL = strSQL & "OutCargoPkgQty,"
        strSQL = strSQL & "OutCargoBarCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "OutCargoNote"


        ' The values below must stay in the same order as the column list above. Adding a column
        ' means adding it in both places at the same position.
        strSQL = strSQL & ") Values("

        strSQL = strSQL & CStr(lOutBoxID) & ","
        strSQL = strSQL & CStr(lOutPalletID) & ","
        strSQL = strSQL & CStr(lOutPreItemID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutCargoNo) & "',"
        strSQL = strSQL & CStr(cOutCargoQty) & ","
        strSQL = strSQL & CStr(cOutCargoPkgQty) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutCargoBarCode) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutCargoNote) & "'"


        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function


    ''' <summary>
    ''' Resets the status to New and every field to its blank value. The -1 IDs are the values the
    ''' other methods treat as not set, for example in the negative-key checks and the pallet-ID
    ''' tests before CheckTotal.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '** 清空值
        lObjStatus = SysObjStatusConstants.SysObjNew_e

        lOutBoxDtlID = -1                            'OutBoxDtlID
        lOutBoxID = -1                               'OutBoxID
        lOutPalletID = -1                            'OutPalletID
        lOutPreItemID = -1                           'OutPreItemID
        strOutCargoNo = ""                           'OutCargoNo
        cOutCargoQty = 0                             'OutCargoQty
        cOutCargoPkgQty = 0                          'OutCargoPkgQty
        strOutCargoBarCode = ""                      'OutCargoBarCode
        dtMakingDate = CDate("1900-01-01")           'MakingDate
        strMakingPersonNo = ""                       'MakingPersonNo
        strOutCargoNote = ""                         'OutCargoNote

    End Sub


    ''' <summary>
    ''' This is the only step the constructor runs, so a fresh object and a cleared object are in
    ''' the same state.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()

    End Sub


    ''' <summary>
    ''' Only a row loaded from the database moves to Modified. New rows stay New, so they are still
    ''' inserted, and rows being deleted keep their status.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjNew_e
                Exit Sub
            Case SysObjStatusConstants.SysObjModified_e
                Exit Sub
            Case SysObjStatusConstants.SysObjFromDB_e
                lObjStatus = SysObjStatusConstants.SysObjModified_e
            Case SysObjStatusConstants.SysObjInDeleting_e
                Exit Sub
        End Select
    End Sub

End Class
