' Holds one row of the SysFormTab table in memory and keeps it in step with the database through
' the shared G_objService. Each public setter except FormTabID and ObjStatus calls ChangeObjStatus
' when its value really changes, which turns a SysOBJ_LOAD object into SysOBJ_LOADCHG. SaveToDB
' reads that status to decide what to write: it inserts for SysOBJ_NOTLOAD, updates for
' SysOBJ_LOADCHG, and does nothing for SysOBJ_LOAD. LoadFromDB, CopyFromDB and Delete take an
' optional key that falls back to FormTabID. Failures return False and add text to ErrorMessage.
Imports ADODB
Imports Fennoza.CalvoBex

Partial Public Class SysFormTab
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB's choice of insert, update or no-op. Setters move it only through
    ''' ChangeObjStatus, while load, copy, save, delete and ClearData assign it directly.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Texts are only ever appended, never reset here, so after several failures it holds all their
    ''' messages run together.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' A value of -1, set by ClearData and CopyFromDB, means no database row. Otherwise it is the
    ''' key for loads, updates and deletes, and SaveToDB fills it from the insert ID.
    ''' </summary>
    Private lFormTabID As Integer

    Private lFormPageIndex As Integer

    Private lFormListIndex As Integer

    Private lTabType As Integer

    Private strTabCaption As String

    Private lTabCapIdx As Integer

    Private strTabDesc As String

    Private lTabHeight As Integer

    Private lMatchIndex As Integer

    Private strAttSQL As String

    Private strTabURL As String

    Private strTabPara As String

    Private lOrderIdx As Integer

    Private lValidFlag As Integer

    Private lPvValIndex As Integer

    Private lPvBitIndex As Integer

    Private lPrvShowFlag As Integer


    Public Sub New()
        MyBase.New()

        ' Leaves a new object in SysOBJ_NOTLOAD with default values, so saving it straight away
        ' inserts a row.
        SetDefaultNew()
    End Sub

    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' When the given service reports no connection, the current G_objService is kept and False
        ' is returned.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function


    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The setter assigns directly without ChangeObjStatus, so a caller can force any
            ' state, for example SysOBJ_LOAD to make SaveToDB skip writing.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property FormTabID() As Integer
        Get
            Return lFormTabID
        End Get
        Set(ByVal Value As Integer)
            ' Does not mark the object changed, because the update never writes FormTabID.
            ' Changing it retargets later loads, deletes and the update's Where clause.
            lFormTabID = Value
        End Set
    End Property


    Public Property FormPageIndex() As Integer
        Get
            Return lFormPageIndex
        End Get
        Set(ByVal Value As Integer)
            ' Assigning the same value leaves the status alone, so writing unchanged data back
            ' from a form does not force an update; every setter below follows this pattern.
            If lFormPageIndex <> Value Then
                lFormPageIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FormListIndex() As Integer
        Get
            Return lFormListIndex
        End Get
        Set(ByVal Value As Integer)
            If lFormListIndex <> Value Then
                lFormListIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property TabType() As Integer
        Get
            Return lTabType
        End Get
        Set(ByVal Value As Integer)
            If lTabType <> Value Then
                lTabType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property TabCaption() As String
        Get
            Return strTabCaption
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing to an
            ' empty caption does not mark the object changed.
            If strTabCaption <> Value Then
                strTabCaption = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property TabCapIdx() As Integer
        Get
            Return lTabCapIdx
        End Get
        Set(ByVal Value As Integer)
            If lTabCapIdx <> Value Then
                lTabCapIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TabDesc() As String
        Get
            Return strTabDesc
        End Get
        Set(ByVal Value As String)
            If strTabDesc <> Value Then
                strTabDesc = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property TabHeight() As Integer
        Get
            Return lTabHeight
        End Get
        Set(ByVal Value As Integer)
            If lTabHeight <> Value Then
                lTabHeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MatchIndex() As Integer
        Get
            Return lMatchIndex
        End Get
        Set(ByVal Value As Integer)
            If lMatchIndex <> Value Then
                lMatchIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AttSQL() As String
        Get
            Return strAttSQL
        End Get
        Set(ByVal Value As String)
            If strAttSQL <> Value Then
                strAttSQL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TabURL() As String
        Get
            Return strTabURL
        End Get
        Set(ByVal Value As String)
            If strTabURL <> Value Then
                strTabURL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TabPara() As String
        Get
            Return strTabPara
        End Get
        Set(ByVal Value As String)
            If strTabPara <> Value Then
                strTabPara = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderIdx() As Integer
        Get
            Return lOrderIdx
        End Get
        Set(ByVal Value As Integer)
            If lOrderIdx <> Value Then
                lOrderIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property PvValIndex() As Integer
        Get
            Return lPvValIndex
        End Get
        Set(ByVal Value As Integer)
            If lPvValIndex <> Value Then
                lPvValIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PvBitIndex() As Integer
        Get
            Return lPvBitIndex
        End Get
        Set(ByVal Value As Integer)
            If lPvBitIndex <> Value Then
                lPvBitIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrvShowFlag() As Integer
        Get
            Return lPrvShowFlag
        End Get
        Set(ByVal Value As Integer)
            If lPrvShowFlag <> Value Then
                lPrvShowFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the row for lKey into the fields and, on success, sets the status to SysOBJ_LOAD and
    ''' FormTabID to lKey.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo LoadFromDBErr

        ' Example: after row 5 is loaded, LoadFromDB() reuses 5. A cleared object holds -1, so the
        ' call returns False without touching the database or ErrorMessage.
        If lKey < 0 Then lKey = lFormTabID
        If lKey < 0 Then Return False

        Dim blnRC As Boolean = False

        If G_objService.DB_IsConnect() Then
            ' Also taken when no row matches, because LoadDataFromDB returns False at EOF.
            If Not LoadDataFromDB(lKey) Then GoTo LoadFromDBErr
            lFormTabID = lKey
            blnRC = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadFromDBErr
        End If

        ' The status is set after the fields because LoadDataFromDB writes the backing fields
        ' directly, bypassing the setters. The load therefore never raises a change status of its
        ' own.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_LOAD
        Return blnRC

LoadFromDBErr:
        ' On failure every field is reset and the status becomes SysOBJ_NOTLOAD with FormTabID -1,
        ' so a failed reload discards any unsaved edits.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Leaves the row's values in the fields but detaches them from the row: FormTabID becomes -1
    ''' and the status SysOBJ_NOTLOAD. Example: after loading row 7 and calling CopyFromDB(), the
    ''' next SaveToDB inserts a new row with its own ID.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lFormTabID
        If lKey < 0 Then
            Return False
        ElseIf lKey = lFormTabID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_LOAD Then
            lFormTabID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_NOTLOAD
            Return True
        ElseIf LoadFromDB(lKey) Then
            lFormTabID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_NOTLOAD
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus and leaves it in SysOBJ_LOAD on success.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo SaveDataErr

        Dim blnRC As Boolean

        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_NOTLOAD
                    strSQL = GetInsertSQL()
                    ' The returned value is stored in FormTabID before it is checked, and any
                    ' value that is not above 0 counts as a failed insert.
                    lFormTabID = G_objService.DB_GetInsertID(strSQL, False)
                    If lFormTabID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_LOAD
                        blnRC = True
                        Return blnRC
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveDataErr
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_LOADCHG
                    strSQL = GetUpdateSQL()
                    ' Uses FormTabID in the Where clause, so the object must still carry the key
                    ' it was loaded with.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_LOAD
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveDataErr
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_LOAD
                    ' Nothing has changed since the last load or save, so no SQL is sent.
                    Return True
                ' Reached for SysOBJ_DELETE or any other status value.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveDataErr
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SaveDataErr
        End If

        Return blnRC

SaveDataErr:
        ' Unlike LoadFromDB, a failed save keeps the field values, so the caller can correct them
        ' and retry.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes the row for lKey, or for FormTabID when no key is given, then resets this object
    ''' through ClearData.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo DeleteDataErr

        If lKey < 0 Then lKey = lFormTabID
        If lKey < 0 Then
            Dim blnRC As Boolean = False
            ' A missing key is rejected here, and the error text is set without appending
            ' ErrorToString.
            strErrorMsg = "请输入编号!"
            Return blnRC
        End If

        ' The result is carried in the function name so the shared exit below can return it.
        Delete = False
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            strSQL = "Delete From SysFormTab Where " & _
                    "FormTabID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_NOTLOAD
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo DeleteDataErr
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo DeleteDataErr
        End If

        ' Runs after any successful delete, so this object's fields are reset even when lKey named
        ' a different row.
        ClearData()
        Return Delete

DeleteDataErr:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Fills the backing fields from the matching row and returns False when there is none. It does
    ''' not change lObjStatus, which LoadFromDB sets afterwards.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo LoadDataRecErr

        Dim objRec As Recordset

        LoadDataFromDB = False

        ' The key is an Integer turned into text with CStr, so the Where clause holds only digits
        ' and a possible sign.
        objRec = G_objService.DB_ExecSelectSQL("Select * From SysFormTab Where FormTabID = " & CStr(lKey), False)

        With objRec
            ' Closes the recordset before returning so no open recordset is left behind when no
            ' row matches.
            If .EOF Then
                LoadDataFromDB = False
                .Close()
                Return LoadDataFromDB
            End If

            LoadDataFromDB = True

            ' Numeric columns pass through SB_MyVal and text columns through SB_MyTrim before they
            ' are stored.
            lFormTabID = G_objService.SB_MyVal(.Fields("FormTabID").Value)
            lFormPageIndex = G_objService.SB_MyVal(.Fields("FormPageIndex").Value)
            lFormListIndex = G_objService.SB_MyVal(.Fields("FormListIndex").Value)
            lTabType = G_objService.SB_MyVal(.Fields("TabType").Value)
            strTabCaption = G_objService.SB_MyTrim(.Fields("TabCaption").Value)
            lTabCapIdx = G_objService.SB_MyVal(.Fields("TabCapIdx").Value)
            strTabDesc = G_objService.SB_MyTrim(.Fields("TabDesc").Value)
            lTabHeight = G_objService.SB_MyVal(.Fields("TabHeight").Value)
            lMatchIndex = G_objService.SB_MyVal(.Fields("MatchIndex").Value)
            strAttSQL = G_objService.SB_MyTrim(.Fields("AttSQL").Value)
            strTabURL = G_objService.SB_MyTrim(.Fields("TabURL").Value)
            strTabPara = G_objService.SB_MyTrim(.Fields("TabPara").Value)
            lOrderIdx = G_objService.SB_MyVal(.Fields("OrderIdx").Value)
            lValidFlag = G_objService.SB_MyVal(.Fields("ValidFlag").Value)
            lPvValIndex = G_objService.SB_MyVal(.Fields("PvValIndex").Value)
            lPvBitIndex = G_objService.SB_MyVal(.Fields("PvBitIndex").Value)
            lPrvShowFlag = G_objService.SB_MyVal(.Fields("PrvShowFlag").Value)
            ' PrvLockType is read, inserted and updated along with the other columns, although no
            ' property here exposes it.
            lPrvLockType = G_objService.SB_MyVal(.Fields("PrvLockType").Value)
            .Close()
        End With

        Return LoadDataFromDB

LoadDataRecErr:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only when it was opened and is still open, so an error raised
        ' before the select or after .Close does not fail a second time.
        If Not objRec Is Nothing AndAlso objRec.State <> ObjectStateEnum.adStateClosed Then objRec.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds an update that writes every column except FormTabID. Example: FormTabID 12 with
    ''' caption A gives "Update SysFormTab Set FormPageIndex=...,TabCaption='A',... Where
    ''' FormTabID=12".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SysFormTab Set "
        strSQL = strSQL & "FormPageIndex=" & lFormPageIndex & ","
        strSQL = strSQL & "FormListIndex=" & lFormListIndex & ","
        strSQL = strSQL & "TabType=" & lTabType & ","
        ' Text columns pass through SB_FormatSQLString and are wrapped in single quotes, while
        ' integer columns are concatenated as bare numbers.
        strSQL = strSQL & "TabCaption='" & G_objService.SB_FormatSQLString(strTabCaption) & "',"
        strSQL = strSQL & "TabCapIdx=" & lTabCapIdx & ","
        strSQL = strSQL & "TabDesc='" & G_objService.SB_FormatSQLString(strTabDesc) & "',"
        strSQL = strSQL & "TabHeight=" & lTabHeight & ","
        strSQL = strSQL & "MatchIndex=" & lMatchIndex & ","
        strSQL = strSQL & "AttSQL='" & G_objService.SB_FormatSQLString(strAttSQL) & "',"
        strSQL = strSQL & "TabURL='" & G_objService.SB_FormatSQLString(strTabURL) & "',"
        strSQL = strSQL & "TabPara='" & G_objService.SB_FormatSQLString(strTabPara) & "',"
        strSQL = strSQL & "OrderIdx=" & lOrderIdx & ","
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "PvValIndex=" & lPvValIndex & ","
        strSQL = strSQL & "PvBitIndex=" & lPvBitIndex & ","
        strSQL = strSQL & "PrvLockType=" & lPrvLockType & ","
        ' The last column takes no trailing comma so the Where clause joins cleanly.
        strSQL = strSQL & "PrvShowFlag=" & lPrvShowFlag & ""

        strSQL = strSQL & " Where FormTabID=" & CStr(lFormTabID)

        Return strSQL
    End Function

    ''' <summary>
    ''' Builds an insert of 17 columns. FormTabID is left out because SaveToDB gets it back from
    ''' DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SysFormTab ("

        strSQL = strSQL & "FormPageIndex,"
        strSQL = strSQL & "FormListIndex,"
        strSQL = strSQL & "TabType,"
        strSQL = strSQL & "TabCaption,"
        strSQL = strSQL & "TabCapIdx,"
        strSQL = strSQL & "TabDesc,"
        strSQL = strSQL & "TabHeight,"
        strSQL = strSQL & "MatchIndex,"
        strSQL = strSQL & "AttSQL,"
        strSQL = strSQL & "TabURL,"
        strSQL = strSQL & "TabPara,"
        strSQL = strSQL & "OrderIdx,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "PvValIndex,"
        strSQL = strSQL & "PvBitIndex,"
        strSQL = strSQL & "PrvLockType,"
        strSQL = strSQL & "PrvShowFlag"

        ' Values must follow exactly the column order above; swapping one pair would store data in
        ' the wrong columns without any error.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lFormPageIndex & ","
        strSQL = strSQL & lFormListIndex & ","
        strSQL = strSQL & lTabType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTabCaption) & "',"
        strSQL = strSQL & lTabCapIdx & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTabDesc) & "',"
        strSQL = strSQL & lTabHeight & ","
        strSQL = strSQL & lMatchIndex & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAttSQL) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTabURL) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTabPara) & "',"
        strSQL = strSQL & lOrderIdx & ","
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lPvValIndex & ","
        strSQL = strSQL & lPvBitIndex & ","
        strSQL = strSQL & lPrvLockType & ","
        strSQL = strSQL & lPrvShowFlag & ""

        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its new-record default and sets the status to SysOBJ_NOTLOAD, so a
    ''' following SaveToDB inserts. ErrorMessage is left untouched.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_NOTLOAD
        lFormTabID = -1
        ' A value of -1 here and in the other index fields marks them as not chosen.
        lFormPageIndex = -1
        lFormListIndex = -1
        ' Nothing assigned to an Integer yields 0.
        lTabType = Nothing
        strTabCaption = ""
        lTabCapIdx = Nothing
        strTabDesc = ""
        ' New tabs default to a height of 240 and a ValidFlag of 1.
        lTabHeight = 240
        lMatchIndex = -1
        strAttSQL = ""
        strTabURL = ""
        strTabPara = ""
        lOrderIdx = Nothing
        lValidFlag = 1
        lPvValIndex = -1
        lPvBitIndex = -1
        lPrvShowFlag = Nothing
        lPrvLockType = Nothing
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only SysOBJ_LOAD moves, becoming SysOBJ_LOADCHG. SysOBJ_NOTLOAD stays put so an edited new
    ''' object is still inserted, and SysOBJ_DELETE is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_NOTLOAD
            Case CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_LOADCHG
            Case CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_LOAD
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_LOADCHG
            Case CalvoBex.SysConst.SysObjStatusConstants.SysOBJ_DELETE
        End Select
    End Sub
End Class
