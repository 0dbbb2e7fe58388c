' Holds one SvcOrderCustom database row as an editable object and moves it to and from the
' database through the shared G_objService connection. Property setters change a field only when
' the value differs, and then move the object from Normal to NeedSave through ChangeObjStatus.
' SaveToDB then picks an INSERT or UPDATE from that status. LoadFromDB and CopyFromDB fill the
' fields through LoadDataFromDB. ClearData resets everything to a new, unsaved record. SetService
' must supply a connected service before any database call, because every database method first
' checks G_objService.DB_IsConnect.
Option Strict Off
Option Explicit On 

Imports CalvoBex
Imports ADODB

Public Class SvcOrderCustom
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives persistence: NewNoSave means SaveToDB inserts, NeedSave means it updates, and Normal
    ''' means it does nothing.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants '对象状态：
    ''' <summary>
    ''' Each failing method appends to this text. Nothing in this class clears it, so messages from
    ''' earlier failures stay in front of newer ones.
    ''' </summary>
    Private strErrorMsg As String '错误信息

    'Subs Tables Fields Meathods Defines

    Private lOrderCustomID As Integer
    ''' <summary>
    ''' ClearData sets this to 1 unless it is called with bCopy True, in which case the current
    ''' value is kept.
    ''' </summary>
    Private lCustomType As Integer
    ''' <summary>
    ''' Like CustomType, this keeps its value when ClearData runs with bCopy True.
    ''' </summary>
    Private strCustomAgentNo As String
    Private lCustomResultType As Integer
    Private strCustomNote As String
    Private lCustomDestType As Integer
    Private lDocGetType As Integer
    Private strDocGetTime As String
    Private strDocGetContactor As String
    Private strDocGetAddress As String
    Private strDocGetTel As String
    ''' <summary>
    ''' This and dtOverCusDate default to 1900-01-01, and the SQL builders write them as 'yyyy-MM-dd
    ''' HH:mm:ss' text.
    ''' </summary>
    Private dtOverPortDate As Date
    Private dtOverCusDate As Date
    Private strCheckAgentNo As String
    Private strCheckNote As String
    ''' <summary>
    ''' This is the last column in both the INSERT and UPDATE statements, so it is written without a
    ''' trailing comma.
    ''' </summary>
    Private lCustomDocIndex As Integer

    ''' <summary>
    ''' A new object starts cleared, with ID -1 and status NewNoSave, so saving it right away
    ''' inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only if it reports a live connection; otherwise G_objService is left
    ''' as it was and False is returned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            '数据库是有效的，认为是可以连接数据库的。
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

    ''' <summary>
    ''' The setter writes the status directly and skips ChangeObjStatus, so a caller can force
    ''' Normal or NeedSave to control what SaveToDB will do.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        ' 对象状态属性：
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' 设置对象状态属性：
            If lObjStatus <> Value Then
                lObjStatus = Value
                '不作其他事情
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read this after any method returns False, because the methods report their reason here
    ''' instead of raising errors.
    ''' </summary>
    ReadOnly Property ErrorMessage() As String
        ' 错误信息：
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    'Subs Tables Fields Meathods Properties

    Public Property OrderCustomID() As Integer
        Get
            ' Unlike the other properties, setting the ID does not mark the object dirty. It only
            ' changes which row GetUpdateSQL targets and which row LoadFromDB, CopyFromDB and
            ' Delete use by default.
            OrderCustomID = lOrderCustomID
        End Get
        Set(ByVal Value As Integer)
            lOrderCustomID = Value
        End Set
    End Property

    Public Property CustomType() As Integer
        Get
            CustomType = lCustomType
        End Get
        Set(ByVal Value As Integer)
            ' The setter skips the status change when the value is unchanged, so assigning the
            ' same value to a loaded object leaves it Normal and SaveToDB issues no UPDATE.
            If lCustomType <> Value Then
                lCustomType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomAgentNo() As String
        Get
            CustomAgentNo = strCustomAgentNo
        End Get
        Set(ByVal Value As String)
            If strCustomAgentNo <> Value Then
                strCustomAgentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomResultType() As Integer
        Get
            CustomResultType = lCustomResultType
        End Get
        Set(ByVal Value As Integer)
            If lCustomResultType <> Value Then
                lCustomResultType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomNote() As String
        Get
            CustomNote = strCustomNote
        End Get
        Set(ByVal Value As String)
            If strCustomNote <> Value Then
                strCustomNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomDestType() As Integer
        Get
            CustomDestType = lCustomDestType
        End Get
        Set(ByVal Value As Integer)
            If lCustomDestType <> Value Then
                lCustomDestType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DocGetType() As Integer
        Get
            DocGetType = lDocGetType
        End Get
        Set(ByVal Value As Integer)
            If lDocGetType <> Value Then
                lDocGetType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DocGetTime() As String
        Get
            DocGetTime = strDocGetTime
        End Get
        Set(ByVal Value As String)
            If strDocGetTime <> Value Then
                strDocGetTime = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DocGetContactor() As String
        Get
            DocGetContactor = strDocGetContactor
        End Get
        Set(ByVal Value As String)
            If strDocGetContactor <> Value Then
                strDocGetContactor = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DocGetAddress() As String
        Get
            DocGetAddress = strDocGetAddress
        End Get
        Set(ByVal Value As String)
            If strDocGetAddress <> Value Then
                strDocGetAddress = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DocGetTel() As String
        Get
            DocGetTel = strDocGetTel
        End Get
        Set(ByVal Value As String)
            If strDocGetTel <> Value Then
                strDocGetTel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverPortDate() As Date
        Get
            OverPortDate = dtOverPortDate
        End Get
        Set(ByVal Value As Date)
            ' Dates are compared by value, so reassigning the same date and time does not mark the
            ' object for saving.
            If dtOverPortDate <> Value Then
                dtOverPortDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverCusDate() As Date
        Get
            OverCusDate = dtOverCusDate
        End Get
        Set(ByVal Value As Date)
            If dtOverCusDate <> Value Then
                dtOverCusDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckAgentNo() As String
        Get
            CheckAgentNo = strCheckAgentNo
        End Get
        Set(ByVal Value As String)
            If strCheckAgentNo <> Value Then
                strCheckAgentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckNote() As String
        Get
            CheckNote = strCheckNote
        End Get
        Set(ByVal Value As String)
            If strCheckNote <> Value Then
                strCheckNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomDocIndex() As Integer
        Get
            CustomDocIndex = lCustomDocIndex
        End Get
        Set(ByVal Value As Integer)
            If lCustomDocIndex <> Value Then
                lCustomDocIndex = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A negative key means "use the current ID". For example, a freshly cleared object has ID -1,
    ''' so LoadFromDB() returns False at once, leaves the fields untouched and adds no error text.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler

        If lKey < 0 Then lKey = lOrderCustomID
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' A missing row makes LoadDataFromDB return False with no message, and that case also
            ' goes to the handler, which wipes the fields.
            If LoadDataFromDB(lKey) Then
                ' The ID is stored only after the row has been read, so a failed load never leaves
                ' the object pointing at a key that has no data behind it.
                lOrderCustomID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' A successful load leaves the object clean, so edits made after this point are what flips
        ' it to NeedSave.
        lObjStatus = SysObjStatusConstants.SysObjStatusNormal

        Exit Function

        ErrorHandler:
        ' On any failure ClearData resets every field and sets the ID to -1, so the object is left
        ' as a blank new record, not half-filled.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved duplicate: the data is kept, the ID becomes -1 and the
    ''' status becomes NewNoSave, so the next SaveToDB inserts a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lOrderCustomID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lOrderCustomID And lObjStatus = SysObjStatusConstants.SysObjStatusNormal Then
            lOrderCustomID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNewNoSave
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lOrderCustomID = -1 '表示为复制的数据
            lObjStatus = SysObjStatusConstants.SysObjStatusNewNoSave
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ''' <summary>
    ''' lFromType and lBillKey are passed to GetSetIDsString together with the new ID and the
    ''' custom-bill constant, which builds the statement that links the row to its bill.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        On Error GoTo ErrorHandler

        Dim strSQL As String

        If G_objService.DB_IsConnect Then

            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNewNoSave
                    strSQL = GetInsertSQL()
                    ' The INSERT leaves out OrderCustomID, and the returned value becomes the
                    ' object's ID. Any value of 0 or below is treated as a failed insert.
                    lOrderCustomID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderCustomID > 0 Then
                        ' The status and ID are set before the link update, so if that update then
                        ' fails, the object still counts as saved, and a later SaveToDB in Normal
                        ' status does nothing.
                        lObjStatus = SysObjStatusConstants.SysObjStatusNormal '变成正常状态：
                        SaveToDB = True

                        ' lFromType and lBillKey are used only on insert, to attach the new row to
                        ' its bill. If this link update fails, SaveToDB returns False.
                        strSQL = GetSetIDsString(G_objService, lFromType, SvcIDOrderBillConstants.SvcIDOrderBillCustom, lBillKey, lOrderCustomID)
                        If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                            strErrorMsg = "关联单据错误!"
                            GoTo ErrorHandler
                        End If

                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.SysObjStatusNeedSave
                    ' The UPDATE is keyed on the current lOrderCustomID, so the ID must still
                    ' belong to the row that was loaded.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusNormal '变成正常状态：
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.SysObjStatusNormal
                    SaveToDB = True '不作任何事情
                ' Any other status, including SysObjStatusLoaded, is rejected without touching the
                ' database.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        Exit Function

        ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function

    ''' <summary>
    ''' Deletes the row with the given key, or with this object's ID if no key is given. A negative
    ''' key fails with the "please enter a number" message before any connection check.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler

        Dim strSQL As String

        If lKey < 0 Then lKey = lOrderCustomID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key is an Integer, so it is joined into the SQL as a plain number without
            ' quotes.
            strSQL = "Delete SvcOrderCustom Where OrderCustomID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SysObjStatusNewNoSave
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' The fields are cleared after any successful delete, even when lKey named a different row
        ' from the one this object holds.
        ClearData()

        Exit Function

        ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandler

        Dim adoRS As Recordset

        ' Selects every column of the single row matching the key; only the first record is read.
        adoRS = G_objService.DB_ExecSelectSQL("Select * From SvcOrderCustom Where OrderCustomID = " & lKey, False)
        ' An empty result closes the recordset and returns False without setting a message, so the
        ' caller decides how to report a missing row.
        If adoRS.EOF Then
            adoRS.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        LoadDataFromDB = True

        ' Each column is converted through the service's SB_MyVal, SB_MyTrim or DB_MyDate helper,
        ' matched to the type of its field. The values go straight into the backing fields, which
        ' bypasses the setters and leaves the object status unchanged here.
        lCustomType = G_objService.SB_MyVal(adoRS.Fields("CustomType").Value)
        strCustomAgentNo = G_objService.SB_MyTrim(adoRS.Fields("CustomAgentNo").Value)
        lCustomResultType = G_objService.SB_MyVal(adoRS.Fields("CustomResultType").Value)
        strCustomNote = G_objService.SB_MyTrim(adoRS.Fields("CustomNote").Value)
        lCustomDestType = G_objService.SB_MyVal(adoRS.Fields("CustomDestType").Value)
        lDocGetType = G_objService.SB_MyVal(adoRS.Fields("DocGetType").Value)
        strDocGetTime = G_objService.SB_MyTrim(adoRS.Fields("DocGetTime").Value)
        strDocGetContactor = G_objService.SB_MyTrim(adoRS.Fields("DocGetContactor").Value)
        strDocGetAddress = G_objService.SB_MyTrim(adoRS.Fields("DocGetAddress").Value)
        strDocGetTel = G_objService.SB_MyTrim(adoRS.Fields("DocGetTel").Value)
        dtOverPortDate = G_objService.DB_MyDate(adoRS.Fields("OverPortDate").Value)
        dtOverCusDate = G_objService.DB_MyDate(adoRS.Fields("OverCusDate").Value)
        strCheckAgentNo = G_objService.SB_MyTrim(adoRS.Fields("CheckAgentNo").Value)
        strCheckNote = G_objService.SB_MyTrim(adoRS.Fields("CheckNote").Value)
        lCustomDocIndex = G_objService.SB_MyVal(adoRS.Fields("CustomDocIndex").Value)

        adoRS.Close()

        Exit Function

        ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was created and is still open, so an error raised
        ' before or after the select does not cause a second error in the handler.
        If Not adoRS Is Nothing AndAlso adoRS.State = ObjectStateEnum.adStateOpen Then adoRS.Close()
        LoadDataFromDB = False

    End Function

    ''' <summary>
    ''' String fields go through SB_FormatSQLString inside single quotes, and numbers are joined in
    ''' unquoted. For example, CustomType 1 and CustomNote "ok" give CustomType=1,CustomNote='ok',.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update SvcOrderCustom Set "
        strSQL = strSQL & "CustomType=" & lCustomType & ","
        strSQL = strSQL & "CustomAgentNo='" & G_objService.SB_FormatSQLString(strCustomAgentNo) & "',"
        strSQL = strSQL & "CustomResultType=" & lCustomResultType & ","
        strSQL = strSQL & "CustomNote='" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSQL = strSQL & "CustomDestType=" & lCustomDestType & ","
        strSQL = strSQL & "DocGetType=" & lDocGetType & ","
        strSQL = strSQL & "DocGetTime='" & G_objService.SB_FormatSQLString(strDocGetTime) & "',"
        strSQL = strSQL & "DocGetContactor='" & G_objService.SB_FormatSQLString(strDocGetContactor) & "',"
        strSQL = strSQL & "DocGetAddress='" & G_objService.SB_FormatSQLString(strDocGetAddress) & "',"
        strSQL = strSQL & "DocGetTel='" & G_objService.SB_FormatSQLString(strDocGetTel) & "',"
        ' The date is written as quoted text in a fixed 24-hour format, so the default 1900-01-01
        ' becomes '1900-01-01 00:00:00'.
        strSQL = strSQL & "OverPortDate='" & Format(dtOverPortDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverCusDate='" & Format(dtOverCusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckAgentNo='" & G_objService.SB_FormatSQLString(strCheckAgentNo) & "',"
        strSQL = strSQL & "CheckNote='" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strSQL = strSQL & "CustomDocIndex=" & lCustomDocIndex & ""
        strSQL = strSQL & " Where OrderCustomID=" & lOrderCustomID

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' The column list and the Values list must stay in the same order and have the same count,
    ''' because each value is matched to its column by position.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        strSQL = "Insert Into SvcOrderCustom ("
        strSQL = strSQL & "CustomType,"
        strSQL = strSQL & "CustomAgentNo,"
        strSQL = strSQL & "CustomResultType,"
        strSQL = strSQL & "CustomNote,"
        strSQL = strSQL & "CustomDestType,"
        strSQL = strSQL & "DocGetType,"
        strSQL = strSQL & "DocGetTime,"
        strSQL = strSQL & "DocGetContactor,"
        strSQL = strSQL & "DocGetAddress,"
        strSQL = strSQL & "DocGetTel,"
        strSQL = strSQL & "OverPortDate,"
        strSQL = strSQL & "OverCusDate,"
        strSQL = strSQL & "CheckAgentNo,"
        strSQL = strSQL & "CheckNote,"
        strSQL = strSQL & "CustomDocIndex"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lCustomType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomAgentNo) & "',"
        strSQL = strSQL & lCustomResultType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSQL = strSQL & lCustomDestType & ","
        strSQL = strSQL & lDocGetType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDocGetTime) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDocGetContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDocGetAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDocGetTel) & "',"
        strSQL = strSQL & "'" & Format(dtOverPortDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOverCusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strSQL = strSQL & lCustomDocIndex & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' bCopy True keeps CustomType and CustomAgentNo and resets everything else; the default False
    ''' also resets those two. In both cases the ID becomes -1 and the status becomes NewNoSave.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        If bCopy = False Then
            lCustomType = 1
            strCustomAgentNo = ""
        End If

        lObjStatus = SysObjStatusConstants.SysObjStatusNewNoSave

        lOrderCustomID = -1
        lCustomResultType = 0
        strCustomNote = ""
        lCustomDestType = 0
        lDocGetType = 0
        strDocGetTime = ""
        strDocGetContactor = ""
        strDocGetAddress = ""
        strDocGetTel = ""
        ' With Option Strict Off, the string literal is converted to a Date when it is assigned.
        dtOverPortDate = "1900-01-01"
        dtOverCusDate = "1900-01-01"
        strCheckAgentNo = ""
        strCheckNote = ""
        lCustomDocIndex = 0

    End Sub

    Private Sub SetDefaultNew()

        Call ClearData()

    End Sub

    ''' <summary>
    ''' Only Normal changes here, to NeedSave. New records stay NewNoSave so they are still
    ''' inserted, and records in NeedSave or Loaded keep their status.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNewNoSave
                '不做任何事情
            Case SysObjStatusConstants.SysObjStatusNeedSave
                '不做任何事情
            Case SysObjStatusConstants.SysObjStatusNormal
                lObjStatus = SysObjStatusConstants.SysObjStatusNeedSave
            Case SysObjStatusConstants.SysObjStatusLoaded
                '不做任何事情
        End Select

    End Sub

End Class
