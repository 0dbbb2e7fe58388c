' Maps one row of the DocFileManagment table, keyed by FileManagmentID, onto an in-memory object
' and writes it back as generated SQL text. A caller first hands in a connected server with
' SetService. It then loads a row with LoadFromDB, copies one with CopyFromDB, or fills the
' properties of a fresh object, and SaveToDB inserts, updates or does nothing depending on
' lObjStatus. The status is the shared state that ties these together: ClearData and copies set it
' to New, a load or a successful save sets it to NewLoaded, and a data property setter that really
' changes a value moves NewLoaded to ToBeUpdate through ChangeObjStatus. The public data methods
' report failure by returning False, and most also append text to ErrorMessage.
Option Strict Off
Option Explicit On
Imports CalvoBex.SysConst

Public Class OADocManage
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Life-cycle state that SaveToDB switches on: New means insert, ToBeUpdate means update,
    ''' NewLoaded means there is nothing to write, and any other value makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error text accumulates here because the handlers append to it and neither ClearData nor a
    ''' successful call resets it, so after several failures it holds all of their messages; only
    ''' Delete's missing-key branch replaces it outright.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' -1 marks an object with no database row. LoadFromDB, CopyFromDB and Delete treat any
    ''' negative value as no key, while 0 passes through as a real key.
    ''' </summary>
    Private lFileManagmentID As Integer
    Private strMainKeyCode As String
    Private lLevelCount As Integer
    Private strClosetDocumentNo As String
    Private strMstDocumentNo As String
    Private strSubstract As String
    Private strContent As String
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private strLatestPersonNo As String
    Private dtLatestDate As Date
    Private lStatusFMType As Integer
    Private strVersionCode As String
    Private dtValidFromDate As Date
    Private dtValidToDate As Date
    Private strDepartmentNo As String
    Private strClassNo As String
    Private lManagmentType As Integer
    Private strFileObjectNo As String

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the server only when its DB_IsConnect is true; otherwise the previously stored
    ''' G_objService stays in place. Every load, save and delete here reads G_objService, so a
    ''' connected server has to be stored first.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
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
            ' Assigning the status directly bypasses ChangeObjStatus, so a caller can force, for
            ' example, ToBeUpdate on an unchanged object, or NewLoaded to make SaveToDB skip
            ' writing.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other data properties, setting the ID does not call ChangeObjStatus. It only
    ''' changes which key LoadFromDB, CopyFromDB and Delete default to, and which row the next
    ''' Update's Where clause targets.
    ''' </summary>
    Public Property FileManagmentID() As Integer
        Get
            FileManagmentID = lFileManagmentID
        End Get
        Set(ByVal Value As Integer)
            lFileManagmentID = Value
        End Set
    End Property

    Public Property MainKeyCode() As String
        Get
            MainKeyCode = strMainKeyCode
        End Get
        Set(ByVal Value As String)
            ' The equality guard means that assigning the value already held leaves a loaded
            ' object NewLoaded, so SaveToDB issues no Update. Every data setter below follows the
            ' same guard-then-ChangeObjStatus pattern.
            If strMainKeyCode = Value Then Exit Property
            strMainKeyCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property LevelCount() As Integer
        Get
            LevelCount = lLevelCount
        End Get
        Set(ByVal Value As Integer)
            If lLevelCount = Value Then Exit Property
            lLevelCount = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ClosetDocumentNo() As String
        Get
            ClosetDocumentNo = strClosetDocumentNo
        End Get
        Set(ByVal Value As String)
            If strClosetDocumentNo = Value Then Exit Property
            strClosetDocumentNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MstDocumentNo() As String
        Get
            MstDocumentNo = strMstDocumentNo
        End Get
        Set(ByVal Value As String)
            If strMstDocumentNo = Value Then Exit Property
            strMstDocumentNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property Substract() As String
        Get
            Substract = strSubstract
        End Get
        Set(ByVal Value As String)
            If strSubstract = Value Then Exit Property
            strSubstract = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property Content() As String
        Get
            Content = strContent
        End Get
        Set(ByVal Value As String)
            If strContent = Value Then Exit Property
            strContent = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Exit Property
            strMakingPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates compare by full date and time, so writing back the same value exits here.
            ' Differing only by seconds still counts as a change.
            If dtMakingDate = Value Then Exit Property
            dtMakingDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo = Value Then Exit Property
            strLatestPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate = Value Then Exit Property
            dtLatestDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property StatusFMType() As Integer
        Get
            StatusFMType = lStatusFMType
        End Get
        Set(ByVal Value As Integer)
            ' Integer properties like this one go into the generated SQL unquoted, as their
            ' decimal text.
            If lStatusFMType = Value Then Exit Property
            lStatusFMType = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property VersionCode() As String
        Get
            VersionCode = strVersionCode
        End Get
        Set(ByVal Value As String)
            If strVersionCode = Value Then Exit Property
            strVersionCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ValidFromDate() As Date
        Get
            ValidFromDate = dtValidFromDate
        End Get
        Set(ByVal Value As Date)
            If dtValidFromDate = Value Then Exit Property
            dtValidFromDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ValidToDate() As Date
        Get
            ValidToDate = dtValidToDate
        End Get
        Set(ByVal Value As Date)
            If dtValidToDate = Value Then Exit Property
            dtValidToDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo = Value Then Exit Property
            strDepartmentNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo = Value Then Exit Property
            strClassNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ManagmentType() As Integer
        Get
            ManagmentType = lManagmentType
        End Get
        Set(ByVal Value As Integer)
            If lManagmentType = Value Then Exit Property
            lManagmentType = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property FileObjectNo() As String
        Get
            FileObjectNo = strFileObjectNo
        End Get
        Set(ByVal Value As String)
            If strFileObjectNo = Value Then Exit Property
            strFileObjectNo = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Reads one row into the fields and marks the object NewLoaded. With the default -1 the
    ''' current ID is used, so after FileManagmentID = 42, LoadFromDB() loads row 42. A missing row
    ''' or a lost connection goes to the handler, which calls ClearData, so a failed load leaves a
    ''' blank New object with ID -1 instead of the previous data.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bResult As Boolean

        On Error GoTo LoadFromDB_Err

        If lKey < 0 Then
            lKey = lFileManagmentID
        End If
        ' When no non-negative key is available it returns False here, with fields, status and
        ' message untouched.
        If lKey < 0 Then Exit Function

        bResult = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' The key is stored only after LoadDataFromDB succeeds, because that method fills
                ' every data column but never the ID.
                lFileManagmentID = lKey
                bResult = True
            Else
                GoTo LoadFromDB_Err
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadFromDB_Err
        End If
        ' Reached only on success. LoadDataFromDB writes the fields directly rather than through
        ' the setters, so the status is set once here instead of being moved to ToBeUpdate by each
        ' field.
        lObjStatus = SysObjStatusConstants.SysObjStatus_NewLoaded

        LoadFromDB = bResult
        Exit Function
LoadFromDB_Err:
        ' ClearData also resets lObjStatus and the ID, so this path discards whatever the object
        ' held before the call.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Loads a row and then detaches it from its key, so the next SaveToDB inserts a new row
    ''' carrying the same field values. A key that is still negative after falling back to the
    ''' current ID returns False.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lFileManagmentID
        End If
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' Shortcut for the record already loaded and unchanged: there is no reload. The ID becomes
        ' -1 and the status New, as after a reload; SaveToDB sets the new
        ' insert ID.
        If lKey = lFileManagmentID And lObjStatus = SysObjStatusConstants.SysObjStatus_NewLoaded Then
            lFileManagmentID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatus_New
            CopyFromDB = True
            Exit Function
        End If

        ' Reached when the key differs from the current ID or the object is not NewLoaded. For
        ' example, an object holding row 7 with unsaved edits (ToBeUpdate) reloads row 7, so those
        ' edits are not in the copy. On failure LoadFromDB has already cleared the object.
        If LoadFromDB(lKey) Then
            lFileManagmentID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatus_New
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus and leaves it NewLoaded on success, so a second
    ''' call right after runs no SQL. ToBeDelete and any other status return False with an error
    ''' message.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo SaveToDB_Err
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatus_New
                    strSQL = GetInsertSQL()
                    ' The returned ID is stored before it is checked, so when this branch fails,
                    ' the value of 0 or less that came back stays in FileManagmentID.
                    lFileManagmentID = G_objService.DB_GetInsertID(strSQL, False)
                    If lFileManagmentID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_NewLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveToDB_Err
                    End If
                Case SysObjStatusConstants.SysObjStatus_ToBeUpdate
                    strSQL = GetUpdateSQL()
                    ' The Where clause uses the current FileManagmentID, so the row updated is the
                    ' one last loaded or inserted unless the ID was reassigned since.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_NewLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveToDB_Err
                    End If
                ' Nothing has changed since the last load or save, so no SQL runs and the call
                ' succeeds.
                Case SysObjStatusConstants.SysObjStatus_NewLoaded
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveToDB_Err
            End Select
        Else
            ' 没有与数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo SaveToDB_Err
        End If
        Exit Function
SaveToDB_Err:
        ' Appends the runtime error text to whatever message the failing branch set.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the row with the given key, defaulting to the object's own ID, and then clears this
    ''' object. ClearData runs even when lKey names a different row, so Delete(otherKey) also blanks
    ''' the current object's fields. When the database call fails, the fields stay as they were.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo Delete_Err

        If lKey < 0 Then
            lKey = lFileManagmentID
        End If
        If lKey < 0 Then
            Delete = False
            ' Unlike the other error paths, this one replaces any earlier error text rather than
            ' appending to it.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key is an Integer turned into text with CStr, so only its digits enter the
            ' statement.
            strSQL = "Delete From DocFileManagment Where FileManagmentID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SysObjStatus_New
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Delete_Err
            End If
            Delete = True
        Else
            ' 没有与数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo Delete_Err
        End If

        ' Only reached after a successful delete. It sets the status back to New and the ID to -1,
        ' so a later SaveToDB would insert the cleared fields as a new row.
        Call ClearData()

        Exit Function
Delete_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Runs a Select for one key and copies each column into its field through the service's trim,
    ''' number and date helpers. An empty result returns False with every field unchanged. It sets
    ''' neither the ID nor the status, which LoadFromDB does. If a conversion fails partway, the
    ''' earlier fields are already overwritten and the handler only closes the recordset.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim objRs As ADODB.Recordset
        Dim strSQL As String

        On Error GoTo LoadDataFromDB_Err

        strSQL = "Select * From DocFileManagment Where FileManagmentID = " & CStr(lKey)
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRs.EOF Then
            LoadDataFromDB = False
            objRs.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        strMainKeyCode = G_objService.SB_MyTrim(objRs.Fields("MainKeyCode").Value)
        ' If the helper yields a fractional number, CInt rounds half to even, so 2.5 becomes 2 and
        ' 3.5 becomes 4. A value outside the Integer range raises an overflow that lands in the
        ' handler.
        lLevelCount = CInt(G_objService.SB_MyVal(objRs.Fields("LevelCount").Value))
        strClosetDocumentNo = G_objService.SB_MyTrim(objRs.Fields("ClosetDocumentNo").Value)
        strMstDocumentNo = G_objService.SB_MyTrim(objRs.Fields("MstDocumentNo").Value)
        strSubstract = G_objService.SB_MyTrim(objRs.Fields("Substract").Value)
        strContent = G_objService.SB_MyTrim(objRs.Fields("Content").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(objRs.Fields("LatestPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(objRs.Fields("LatestDate").Value)
        lStatusFMType = CInt(G_objService.SB_MyVal(objRs.Fields("StatusFMType").Value))
        strVersionCode = G_objService.SB_MyTrim(objRs.Fields("VersionCode").Value)
        dtValidFromDate = G_objService.DB_MyDate(objRs.Fields("ValidFromDate").Value)
        dtValidToDate = G_objService.DB_MyDate(objRs.Fields("ValidToDate").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRs.Fields("DepartmentNo").Value)
        strClassNo = G_objService.SB_MyTrim(objRs.Fields("ClassNo").Value)
        lManagmentType = CInt(G_objService.SB_MyVal(objRs.Fields("ManagmentType").Value))
        strFileObjectNo = G_objService.SB_MyTrim(objRs.Fields("FileObjectNo").Value)
        objRs.Close()
        Exit Function
LoadDataFromDB_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was created and is still open, because an error can
        ' occur either before the Select returns or after the normal Close.
        If Not objRs Is Nothing AndAlso objRs.State <> ADODB.ObjectStateEnum.adStateClosed Then objRs.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds an Update for all 18 data columns, keyed by the current FileManagmentID, which is
    ''' never in the Set list itself. Strings pass through SB_FormatSQLString inside single quotes,
    ''' integers go in bare, and dates become quoted text; for example, a MakingDate of 1 January
    ''' 1900 is written as '1900-01-01 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update DocFileManagment Set "
        strSQL = strSQL & "MainKeyCode='" & G_objService.SB_FormatSQLString(strMainKeyCode) & "',"
        strSQL = strSQL & "LevelCount=" & lLevelCount & ","
        strSQL = strSQL & "ClosetDocumentNo='" & G_objService.SB_FormatSQLString(strClosetDocumentNo) & "',"
        strSQL = strSQL & "MstDocumentNo='" & G_objService.SB_FormatSQLString(strMstDocumentNo) & "',"
        strSQL = strSQL & "Substract='" & G_objService.SB_FormatSQLString(strSubstract) & "',"
        strSQL = strSQL & "Content='" & G_objService.SB_FormatSQLString(strContent) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StatusFMType=" & lStatusFMType & ","
        strSQL = strSQL & "VersionCode='" & G_objService.SB_FormatSQLString(strVersionCode) & "',"
        strSQL = strSQL & "ValidFromDate='" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ValidToDate='" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "ManagmentType=" & lManagmentType & ","
        ' The last column carries no trailing comma, so a column added after it must put one back
        ' here before the Where clause.
        strSQL = strSQL & "FileObjectNo='" & G_objService.SB_FormatSQLString(strFileObjectNo) & "'"
        strSQL = strSQL & " Where FileManagmentID=" & CStr(lFileManagmentID)

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Lists the same 18 columns as GetUpdateSQL and leaves out FileManagmentID, whose value
    ''' SaveToDB gets back from DB_GetInsertID. The column list and the value list are matched only
    ''' by position, so a column added to one must go at the same place in the other.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into DocFileManagment ("
        strSQL = strSQL & "MainKeyCode,"
        strSQL = strSQL & "LevelCount,"
        strSQL = strSQL & "ClosetDocumentNo,"
        strSQL = strSQL & "MstDocumentNo,"
        strSQL = strSQL & "Substract,"
        strSQL = strSQL & "Content,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "StatusFMType,"
        strSQL = strSQL & "VersionCode,"
        strSQL = strSQL & "ValidFromDate,"
        strSQL = strSQL & "ValidToDate,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "ManagmentType,"
        strSQL = strSQL & "FileObjectNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMainKeyCode) & "',"
        strSQL = strSQL & lLevelCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClosetDocumentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMstDocumentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubstract) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContent) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' HH is the 24-hour clock, so 2:30 in the afternoon is written as 14:30:00 and the stored
        ' time keeps its half of the day.
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lStatusFMType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVersionCode) & "',"
        strSQL = strSQL & "'" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & lManagmentType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFileObjectNo) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty value and puts the object into a new, unsaved state with ID
    ''' -1. The constructor, failed loads and successful deletes all pass through here. The error
    ''' message is left as it is.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjStatus_New
        lFileManagmentID = -1
        strMainKeyCode = ""
        lLevelCount = 0
        strClosetDocumentNo = ""
        strMstDocumentNo = ""
        strSubstract = ""
        strContent = ""
        strMakingPersonNo = ""
        ' Date fields get 1 January 1900 from a string literal, converted implicitly because
        ' Option Strict is Off.
        dtMakingDate = "1900-01-01"
        strLatestPersonNo = ""
        dtLatestDate = "1900-01-01"
        lStatusFMType = 0
        strVersionCode = ""
        dtValidFromDate = "1900-01-01"
        dtValidToDate = "1900-01-01"
        strDepartmentNo = ""
        strClassNo = ""
        lManagmentType = 0
        strFileObjectNo = ""
    End Sub

    Private Sub SetDefaultNew()
        ' Every new instance starts in the New state with ID -1, so its first SaveToDB inserts.
        Call ClearData()
    End Sub

    ' 改变当前对象状态
    Private Sub ChangeObjStatus()
        ' Only NewLoaded changes, becoming ToBeUpdate so that SaveToDB issues an Update. A New
        ' object stays New, so edits made before its first save still end in an Insert.
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatus_New
                ' 不改变状态

            Case SysObjStatusConstants.SysObjStatus_ToBeUpdate
                ' 不改变状态

            Case SysObjStatusConstants.SysObjStatus_NewLoaded
                ' 状态由新增入库状态改为待更新状态
                lObjStatus = SysObjStatusConstants.SysObjStatus_ToBeUpdate

            ' ToBeDelete is kept here, and SaveToDB rejects that status through its Case Else
            ' branch.
            Case SysObjStatusConstants.SysObjStatus_ToBeDelete
                ' 不改变状态

        End Select

    End Sub
End Class
