' Maps one row of the WMSOutBox table to an object and tracks whether its values are new, edited
' or unchanged since they were read. SetService first places a connected SysServer in the
' inherited G_objService, which every database method uses. LoadFromDB fills the fields through
' LoadDataFromDB, and the property setters flag edits through ChangeObjStatus. SaveToDB then picks
' an INSERT or UPDATE built by GetInsertSQL or GetUpdateSQL from the status, and Delete removes
' the row and resets the object. Failures come back as a False return, with text in ErrorMessage.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst
Imports CalvoBex.SysConst.SysObjStatusConstants

Public Class WMSOutBox
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that SaveToDB switches on: sosNew inserts, sosObjChanged updates,
    ''' sosObjFromDb does nothing, and any other value is an error.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Branches that fail assign a message here, and the error handlers append ErrorToString() to
    ''' it. Only the constructor sets it to empty, so text from earlier failures can remain.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' A value of -1 means no row yet. SaveToDB sets it from DB_GetInsertID after an insert, and it
    ''' is the WHERE key for updates.
    ''' </summary>
    Private lOutBoxID As Integer
    Private lOutPreMainID As Integer
    Private lOutMainID As Integer
    Private strOutBoxBarCode As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private cOutBoxPcsQty As Decimal
    Private cOutBoxWTQty As Decimal
    Private cOutBoxVolQty As Decimal
    Private strOutBoxCargoNos As String
    Private strOutBoxCargoNames As String
    Private strOutBoxNote As String
    Private lOutBoxOverFlag As Integer
    Private dtOutBoxOverDate As Date
    Private strOutBoxOverPersonNo As String

    ''' <summary>
    ''' SetDefaultNew runs ClearData, which sets the status to sosNew again and the IDs to -1. No
    ''' service is attached yet, so SetService must be called before any database method.
    ''' </summary>
    Public Sub New()
        lObjStatus = SysConst.SysObjStatusConstants.sosNew
        strErrorMsg = ""
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is kept only if it reports a live connection. On False, any service attached
    ''' earlier stays in place.
    ''' </summary>
    Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            Me.G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lets callers force the state. Setting sosObjFromDb makes SaveToDB skip writing, and setting
    ''' sosObjChanged forces an UPDATE.
    ''' </summary>
    Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus, so changing only the key
    ''' leaves the status alone. The key is still the default for LoadFromDB and Delete and the
    ''' WHERE key of the UPDATE.
    ''' </summary>
    Property OutBoxID() As Integer
        Get
            OutBoxID = lOutBoxID
        End Get
        Set(ByVal Value As Integer)
            lOutBoxID = Value
        End Set
    End Property

    Property OutPreMainID() As Integer
        Get
            OutPreMainID = lOutPreMainID
        End Get
        Set(ByVal Value As Integer)
            ' Each data setter compares before it writes, so assigning the value already held
            ' leaves a loaded object at sosObjFromDb and SaveToDB then skips it.
            If lOutPreMainID <> Value Then
                lOutPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OutMainID() As Integer
        Get
            OutMainID = lOutMainID
        End Get
        Set(ByVal Value As Integer)
            If lOutMainID <> Value Then
                lOutMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OutBoxBarCode() As String
        Get
            OutBoxBarCode = strOutBoxBarCode
        End Get
        Set(ByVal Value As String)
            ' VB string inequality treats Nothing and "" as equal, so assigning Nothing to an
            ' empty field does not mark the object changed.
            If strOutBoxBarCode <> Value Then
                strOutBoxBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property MakingDate() As Date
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

    Property MakingPersonNo() As String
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

    Property OutBoxPcsQty() As Decimal
        Get
            OutBoxPcsQty = cOutBoxPcsQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutBoxPcsQty <> Value Then
                cOutBoxPcsQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OutBoxWTQty() As Decimal
        Get
            OutBoxWTQty = cOutBoxWTQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutBoxWTQty <> Value Then
                cOutBoxWTQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OutBoxVolQty() As Decimal
        Get
            OutBoxVolQty = cOutBoxVolQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutBoxVolQty <> Value Then
                cOutBoxVolQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OutBoxCargoNos() As String
        Get
            OutBoxCargoNos = strOutBoxCargoNos
        End Get
        Set(ByVal Value As String)
            If strOutBoxCargoNos <> Value Then
                strOutBoxCargoNos = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OutBoxCargoNames() As String
        Get
            OutBoxCargoNames = strOutBoxCargoNames
        End Get
        Set(ByVal Value As String)
            If strOutBoxCargoNames <> Value Then
                strOutBoxCargoNames = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OutBoxNote() As String
        Get
            OutBoxNote = strOutBoxNote
        End Get
        Set(ByVal Value As String)
            If strOutBoxNote <> Value Then
                strOutBoxNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OutBoxOverFlag() As Integer
        Get
            OutBoxOverFlag = lOutBoxOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOutBoxOverFlag <> Value Then
                lOutBoxOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OutBoxOverDate() As Date
        Get
            OutBoxOverDate = dtOutBoxOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOutBoxOverDate <> Value Then
                dtOutBoxOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OutBoxOverPersonNo() As String
        Get
            OutBoxOverPersonNo = strOutBoxOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOutBoxOverPersonNo <> Value Then
                strOutBoxOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' With the default -1 the key falls back to lOutBoxID. If that is also negative, as on a fresh
    ''' object, it returns False without setting a message.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bRet As Boolean
        If lKey < 0 Then
            lKey = lOutBoxID
        End If
        If lKey < 0 Then
            Return False
        End If

        ' A missing connection and a missing row both jump to L1, so the fields are wiped rather
        ' than left partly filled.
        If Me.G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) = False Then
                bRet = False
                GoTo L1
            Else
                ' LoadDataFromDB already read OutBoxID from the row, and this keeps the field
                ' equal to the key that was asked for.
                lOutBoxID = lKey
                bRet = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            bRet = False
            GoTo L1
        End If
        ' Must come after the load, because LoadDataFromDB writes fields directly and bypasses the
        ' setters. Only the success path sets this.
        lObjStatus = SysConst.SysObjStatusConstants.sosObjFromDb
        Return bRet
' Reached by the explicit GoTo and by any runtime error. ClearData resets the ID to -1 and the
' status to sosNew.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()

        Return False
    End Function
    ''' <summary>
    ''' Example: an unedited object loaded with ID 5 becomes ID -1 and sosNew with its values kept,
    ''' so the next SaveToDB inserts a second row with the same data. If the object was edited, the
    ''' row is read again first and the edits are lost.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOutBoxID

        If lKey < 0 Then
            Return False
        End If

        ' Reload is skipped only when this exact row is loaded and unedited. The ID is dropped to
        ' -1 here, so the copy no longer points at the source row; SaveToDB sets the new key.
        If lKey = lOutBoxID And lObjStatus = SysObjStatusConstants.sosObjFromDb Then
            lOutBoxID = -1
            lObjStatus = sosNew
            Return True
        Else
            ' If the reload fails, LoadFromDB has already cleared every field, so the object does
            ' not keep its earlier values.
            If LoadFromDB(lKey) Then
                lOutBoxID = -1
                lObjStatus = sosNew
                Return True
            Else
                Return False
            End If
        End If
    End Function

    '-------------------------------------------------------------------
    '功能：更新数据
    '--------------------------------------------------------------------

    Public Function SaveToDB() As Boolean
        ' Runtime errors and the explicit failure branches all end at L2, which appends
        ' ErrorToString() and returns False.
        On Error GoTo L2
        Dim strSql As String
        Dim ErrMsg As String
        Dim bRet As Boolean
        If G_objService.DB_IsConnect() Then

            Select Case lObjStatus
                Case sosNew  '新对象
                    strSql = GetInsertSQL()
                    ' A result of 0 or less counts as failure. The status then stays sosNew, so
                    ' calling SaveToDB again issues another INSERT.
                    lOutBoxID = G_objService.DB_GetInsertID(strSql,  False)
                    If lOutBoxID > 0 Then
                        lObjStatus = sosObjFromDb
                        bRet = True
                        GoTo L0
                    Else
                        strErrorMsg = "新增数据错误!"
                        bRet = False
                        GoTo L2
                    End If
                Case sosObjChanged    '编辑状态
                    ' The UPDATE is keyed by lOutBoxID and rewrites every column, not just those
                    ' that changed.
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql,  False) Then
                        lObjStatus = sosObjFromDb
                        bRet = True
                        GoTo L0
                    Else
                        strErrorMsg = "更新数据错误!"
                        bRet = False
                        GoTo L2
                    End If

                ' Nothing is sent to the database, and True is returned so callers can save
                ' without checking for edits.
                Case sosObjFromDb   '已存盘
                    bRet = True
                    GoTo L0
                ' Covers sosObjDeleted and any unknown value.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    bRet = False
                    GoTo L2
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            bRet = False
            GoTo L2
        End If
L0:

        Return bRet
L2:

        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '-------------------------------------------------------------------
    '功能：删除数据
    '--------------------------------------------------------------------

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' A negative key, both passed and held, returns False with a message before any SQL is
        ' sent.
        On Error GoTo L1
        Dim strSql As String
        If lKey < 0 Then lKey = lOutBoxID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Delete = False
            Exit Function
        Else
            Delete = False
        End If

        If G_objService.DB_IsConnect() Then

            ' The key is an Integer, so it is concatenated without quoting.
            strSql = "Delete From WMSOutBox Where OutBoxID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql,  False) Then
                ' The status is reset before ClearData runs as well. ClearData empties this object
                ' even when the deleted key differs from the one it holds.
                lObjStatus = sosNew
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
        ' Reached only after a successful delete, so a failed delete keeps the loaded values.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads only the first matching row. An empty result returns False without a message, and the
    ''' caller then clears the object.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsData As ADODB.Recordset
        Dim strSql As String
        strSql = "Select * From WMSOutBox Where " & _
                "OutBoxID = " & lKey

        ' The recordset is closed on every exit, including the error handler, through
        ' CloseRecordset.
        rsData = G_objService.DB_ExecSelectSQL(strSql,  False)
        If rsData.EOF Then
            LoadDataFromDB = False
            CloseRecordset(rsData)
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Raw column values pass through the service helpers SB_MyVal, SB_MyTrim and DB_MyDate
        ' before they reach the typed fields. The fields are written directly, so the status is
        ' not changed here.
        lOutBoxID = G_objService.SB_MyVal(rsData.Fields("OutBoxID").Value)
        lOutPreMainID = G_objService.SB_MyVal(rsData.Fields("OutPreMainID").Value)
        lOutMainID = G_objService.SB_MyVal(rsData.Fields("OutMainID").Value)
        strOutBoxBarCode = G_objService.SB_MyTrim(rsData.Fields("OutBoxBarCode").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        cOutBoxPcsQty = G_objService.SB_MyVal(rsData.Fields("OutBoxPcsQty").Value)
        cOutBoxWTQty = G_objService.SB_MyVal(rsData.Fields("OutBoxWTQty").Value)
        cOutBoxVolQty = G_objService.SB_MyVal(rsData.Fields("OutBoxVolQty").Value)
        strOutBoxCargoNos = G_objService.SB_MyTrim(rsData.Fields("OutBoxCargoNos").Value)
        strOutBoxCargoNames = G_objService.SB_MyTrim(rsData.Fields("OutBoxCargoNames").Value)
        strOutBoxNote = G_objService.SB_MyTrim(rsData.Fields("OutBoxNote").Value)
        lOutBoxOverFlag = G_objService.SB_MyVal(rsData.Fields("OutBoxOverFlag").Value)
        dtOutBoxOverDate = G_objService.DB_MyDate(rsData.Fields("OutBoxOverDate").Value)
        strOutBoxOverPersonNo = G_objService.SB_MyTrim(rsData.Fields("OutBoxOverPersonNo").Value)
        CloseRecordset(rsData)
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        CloseRecordset(rsData)
        Return False
    End Function

    ''' <summary>
    ''' On Error Resume Next means closing never raises. It accepts Nothing and an already closed
    ''' recordset, which the error path of LoadDataFromDB can pass.
    ''' </summary>
    Private Sub CloseRecordset(ByVal rs As ADODB.Recordset)
        On Error Resume Next
        If Not rs Is Nothing Then
            If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
        End If
    End Sub

    ''' <summary>
    ''' Strings go through SB_FormatSQLString inside single quotes, and dates use the format
    ''' yyyy-MM-dd HH:mm:ss. For example, a cleared MakingDate is written as '1900-01-01 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSql As String

        strSql = "Update WMSOutBox Set "

        strSql = strSql & "OutPreMainID=" & lOutPreMainID & ","
        strSql = strSql & "OutMainID=" & lOutMainID & ","
        strSql = strSql & "OutBoxBarCode='" & G_objService.SB_FormatSQLString(strOutBoxBarCode) & "',"
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "OutBoxPcsQty=" & cOutBoxPcsQty & ","
        strSql = strSql & "OutBoxWTQty=" & cOutBoxWTQty & ","
        strSql = strSql & "OutBoxVolQty=" & cOutBoxVolQty & ","
        strSql = strSql & "OutBoxCargoNos='" & G_objService.SB_FormatSQLString(strOutBoxCargoNos) & "',"
        strSql = strSql & "OutBoxCargoNames='" & G_objService.SB_FormatSQLString(strOutBoxCargoNames) & "',"
        strSql = strSql & "OutBoxNote='" & G_objService.SB_FormatSQLString(strOutBoxNote) & "',"
        strSql = strSql & "OutBoxOverFlag=" & lOutBoxOverFlag & ","
        strSql = strSql & "OutBoxOverDate='" & Format(dtOutBoxOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "OutBoxOverPersonNo='" & G_objService.SB_FormatSQLString(strOutBoxOverPersonNo) & "'"
        ' Uses the in-memory ID. After CopyFromDB the ID is -1, but the status is then sosNew, so
        ' this builder is not used.
        strSql = strSql & " Where OutBoxID=" & Me.lOutBoxID
        GetUpdateSQL = strSql
    End Function

    ''' <summary>
    ''' The column list and the VALUES list must stay in the same order. OutBoxID is left out, and
    ''' SaveToDB takes the new key from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSql As String

        strSql = "Insert Into WMSOutBox ("

        strSql = strSql & "OutPreMainID,"
        strSql = strSql & "OutMainID,"
        strSql = strSql & "OutBoxBarCode,"
        strSql = strSql & "MakingDate,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "OutBoxPcsQty,"
        strSql = strSql & "OutBoxWTQty,"
        strSql = strSql & "OutBoxVolQty,"
        strSql = strSql & "OutBoxCargoNos,"
        strSql = strSql & "OutBoxCargoNames,"
        strSql = strSql & "OutBoxNote,"
        strSql = strSql & "OutBoxOverFlag,"
        strSql = strSql & "OutBoxOverDate,"
        strSql = strSql & "OutBoxOverPersonNo"
        strSql = strSql & ") Values("

        ' Numeric fields go in unquoted and text and date fields in quotes, mirroring
        ' GetUpdateSQL.
        strSql = strSql & lOutPreMainID & ","
        strSql = strSql & lOutMainID & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutBoxBarCode) & "',"
        strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & cOutBoxPcsQty & ","
        strSql = strSql & cOutBoxWTQty & ","
        strSql = strSql & cOutBoxVolQty & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutBoxCargoNos) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutBoxCargoNames) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutBoxNote) & "',"
        strSql = strSql & lOutBoxOverFlag & ","
        strSql = strSql & "'" & Format(dtOutBoxOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutBoxOverPersonNo) & "'"
        strSql = strSql & ")"

        GetInsertSQL = strSql
    End Function

    ''' <summary>
    ''' Resets to fixed values: -1 for the IDs, 1900-01-01 for the dates, 0 for the quantities and
    ''' flag, and "" for text. The status becomes sosNew, so a following SaveToDB inserts.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.sosNew
        lOutBoxID = -1
        lOutPreMainID = -1
        lOutMainID = -1
        strOutBoxBarCode = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        cOutBoxPcsQty = 0
        cOutBoxWTQty = 0
        cOutBoxVolQty = 0
        strOutBoxCargoNos = ""
        strOutBoxCargoNames = ""
        strOutBoxNote = ""
        lOutBoxOverFlag = 0
        dtOutBoxOverDate = CDate("1900-01-01")
        strOutBoxOverPersonNo = ""
    End Sub

    ''' <summary>
    ''' New objects use the same values as cleared ones.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only sosObjFromDb moves to sosObjChanged. A new object stays sosNew, so edits before its
    ''' first save still produce an INSERT, and sosObjDeleted is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.sosNew
            Case SysConst.SysObjStatusConstants.sosObjChanged
            Case SysConst.SysObjStatusConstants.sosObjFromDb
                lObjStatus = SysConst.SysObjStatusConstants.sosObjChanged
            Case SysConst.SysObjStatusConstants.sosObjDeleted
        End Select
    End Sub
End Class
