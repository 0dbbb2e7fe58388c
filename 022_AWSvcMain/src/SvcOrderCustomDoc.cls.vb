' Holds one row of the SvcOrderCustomDoc table in fields that mirror its columns, and uses
' lObjStatus to track whether the in-memory copy is new, loaded or edited. Property setters move a
' loaded object into the update state through ChangeObjStatus. SaveToDB then picks an insert or an
' update from that state, with the SQL text built by GetInsertSQL or GetUpdateSQL. LoadFromDB,
' CopyFromDB and Delete read the row through LoadDataFromDB, and ClearData resets the column
' fields to defaults. Loading, saving and deleting all call through G_objService, so SetService
' must have supplied a connected service first.
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class SvcOrderCustomDoc
    Inherits SysBaseCargo
    ''' <summary>
    ''' Lifecycle state. Init marks an unsaved object, OldData follows a load or a successful save,
    ''' and Update follows a setter change on loaded data. SaveToDB branches on this value to choose
    ''' insert, update or nothing.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Set by the failing branch, with ErrorToString() output appended at the error label. It is
    ''' not cleared on success, so it is meaningful only after a method has returned False.
    ''' </summary>
    Dim strErrorMsg As String
    ''' <summary>
    ''' Primary key. It is -1 after ClearData and after CopyFromDB detaches the copy, and SaveToDB
    ''' fills it from the key returned by the insert.
    ''' </summary>
    Dim lOrderCustomDocID As Int32
    Dim lOrderBillID As Int32
    ''' <summary>
    ''' Starts at -1. On insert, SaveToDB fills it from SV_GetSubOrderBillID and then through
    ''' CheckHBillID while it is still unset.
    ''' </summary>
    Dim lHBillID As Int32
    Dim strCustomDocNo As String
    Dim strCustomDocCode As String
    Dim dtMakingDate As DateTime
    Dim strMakingPersonNo As String
    ''' <summary>
    ''' LatestDate and LatestPersonNo are read back from the row, but the insert and update text
    ''' write the service's current time and LG_GetParaStr(101) in their place.
    ''' </summary>
    Dim dtLatestDate As DateTime
    Dim strLatestPersonNo As String
    Dim lCommitFlag As Int32
    Dim dtCommitDate As DateTime
    Dim strCommitPersonNo As String
    Dim lReturnFlag As Int32
    Dim dtReturnDate As DateTime
    Dim strReturnPersonNo As String
    Dim lOverFlag As Int32
    Dim dtOverDate As DateTime
    Dim strOverPersonNo As String
    Dim strDocCompanyNo As String
    Dim strCustomDocNote As String
    Dim lGrantFlag As Int32
    Dim dtGrantDate As DateTime
    Dim strGrantPersonNo As String
    Dim lDocStatus As Int32
    Dim lExpressID As Int32
    Dim strExpressCode As String
    Dim strExpressCorp As String
    Dim strDocCompanyName As String
    Dim strDoc1Note As String
    Dim strDoc2Note As String
    Dim strExpressCorpNo As String
    Dim dtExpressSendDate As DateTime

    ''' <summary>
    ''' Starts in Init with the ClearData defaults, so the first SaveToDB on a new instance performs
    ''' an insert.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Accepts the service only while its connection is open. On False, G_objService keeps whatever
    ''' it held before, and the caller must not go on to the database methods.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The setter writes the state directly and does not go through ChangeObjStatus, so a caller
    ''' can force any state; for example, OldData makes SaveToDB skip writing.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus = Value Then
                '状态一致
            Else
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
    ''' Unlike the column setters, this one never calls ChangeObjStatus. Changing only the key
    ''' leaves the state as it was, and an update in Update state then targets the row with the new
    ''' key.
    ''' </summary>
    Public Property OrderCustomDocID() As Int32
        Get
            OrderCustomDocID = lOrderCustomDocID
        End Get
        Set(ByVal Value As Int32)
            lOrderCustomDocID = Value
        End Set
    End Property

    Public Property OrderBillID() As Int32
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Int32)
            ' Each column setter follows this pattern: it assigns and calls ChangeObjStatus only
            ' when the value differs, so writing back the same value does not mark a loaded object
            ' as changed.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Int32
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Int32)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomDocNo() As String
        Get
            CustomDocNo = strCustomDocNo
        End Get
        Set(ByVal Value As String)
            If strCustomDocNo <> Value Then
                strCustomDocNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomDocCode() As String
        Get
            CustomDocCode = strCustomDocCode
        End Get
        Set(ByVal Value As String)
            If strCustomDocCode <> Value Then
                strCustomDocCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As DateTime
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As DateTime)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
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

    Public Property LatestDate() As DateTime
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As DateTime)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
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

    Public Property CommitFlag() As Int32
        Get
            CommitFlag = lCommitFlag
        End Get
        Set(ByVal Value As Int32)
            If lCommitFlag <> Value Then
                lCommitFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CommitDate() As DateTime
        Get
            CommitDate = dtCommitDate
        End Get
        Set(ByVal Value As DateTime)
            If dtCommitDate <> Value Then
                dtCommitDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CommitPersonNo() As String
        Get
            CommitPersonNo = strCommitPersonNo
        End Get
        Set(ByVal Value As String)
            If strCommitPersonNo <> Value Then
                strCommitPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReturnFlag() As Int32
        Get
            ReturnFlag = lReturnFlag
        End Get
        Set(ByVal Value As Int32)
            If lReturnFlag <> Value Then
                lReturnFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReturnDate() As DateTime
        Get
            ReturnDate = dtReturnDate
        End Get
        Set(ByVal Value As DateTime)
            If dtReturnDate <> Value Then
                dtReturnDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReturnPersonNo() As String
        Get
            ReturnPersonNo = strReturnPersonNo
        End Get
        Set(ByVal Value As String)
            If strReturnPersonNo <> Value Then
                strReturnPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverFlag() As Int32
        Get
            OverFlag = lOverFlag
        End Get
        Set(ByVal Value As Int32)
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverDate() As DateTime
        Get
            OverDate = dtOverDate
        End Get
        Set(ByVal Value As DateTime)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverPersonNo() As String
        Get
            OverPersonNo = strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DocCompanyNo() As String
        Get
            DocCompanyNo = strDocCompanyNo
        End Get
        Set(ByVal Value As String)
            If strDocCompanyNo <> Value Then
                strDocCompanyNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomDocNote() As String
        Get
            CustomDocNote = strCustomDocNote
        End Get
        Set(ByVal Value As String)
            If strCustomDocNote <> Value Then
                strCustomDocNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GrantFlag() As Int32
        Get
            GrantFlag = lGrantFlag
        End Get
        Set(ByVal Value As Int32)
            If lGrantFlag <> Value Then
                lGrantFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GrantDate() As DateTime
        Get
            GrantDate = dtGrantDate
        End Get
        Set(ByVal Value As DateTime)
            If dtGrantDate <> Value Then
                dtGrantDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GrantPersonNo() As String
        Get
            GrantPersonNo = strGrantPersonNo
        End Get
        Set(ByVal Value As String)
            If strGrantPersonNo <> Value Then
                strGrantPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DocStatus() As Int32
        Get
            DocStatus = lDocStatus
        End Get
        Set(ByVal Value As Int32)
            If lDocStatus <> Value Then
                lDocStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData defaults ExpressID to -1, while the flag fields and DocStatus default to 0.
    ''' </summary>
    Public Property ExpressID() As Int32
        Get
            ExpressID = lExpressID
        End Get
        Set(ByVal Value As Int32)
            If lExpressID <> Value Then
                lExpressID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExpressCode() As String
        Get
            ExpressCode = strExpressCode
        End Get
        Set(ByVal Value As String)
            If strExpressCode <> Value Then
                strExpressCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExpressCorp() As String
        Get
            ExpressCorp = strExpressCorp
        End Get
        Set(ByVal Value As String)
            If strExpressCorp <> Value Then
                strExpressCorp = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DocCompanyName() As String
        Get
            DocCompanyName = strDocCompanyName
        End Get
        Set(ByVal Value As String)
            If strDocCompanyName <> Value Then
                strDocCompanyName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Doc1Note() As String
        Get
            Doc1Note = strDoc1Note
        End Get
        Set(ByVal Value As String)
            If strDoc1Note <> Value Then
                strDoc1Note = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Doc2Note() As String
        Get
            Doc2Note = strDoc2Note
        End Get
        Set(ByVal Value As String)
            If strDoc2Note <> Value Then
                strDoc2Note = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExpressCorpNo() As String
        Get
            ExpressCorpNo = strExpressCorpNo
        End Get
        Set(ByVal Value As String)
            If strExpressCorpNo <> Value Then
                strExpressCorpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExpressSendDate() As DateTime
        Get
            ExpressSendDate = dtExpressSendDate
        End Get
        Set(ByVal Value As DateTime)
            If dtExpressSendDate <> Value Then
                dtExpressSendDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no key, the current ID is used. If both are negative, the function exits before any
    ''' query and returns False without a message, leaving the fields untouched; for example,
    ''' LoadFromDB() on a fresh object with ID -1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bResult As Boolean
        If lKey < 0 Then lKey = lOrderCustomDocID
        If lKey < 0 Then Exit Function
        bResult = False
        ' Only after LoadDataFromDB succeeds is the key stored as the object's ID. LoadDataFromDB
        ' itself never sets lOrderCustomDocID.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lOrderCustomDocID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' LoadDataFromDB writes the backing fields directly and bypasses the setters, so the state
        ' must be set to OldData here for SaveToDB to treat the object as unchanged.
        lObjStatus = SysObjStatusConstants.SysObjStatusOldData
        LoadFromDB = bResult
        Exit Function
L1:
        ' Any failure, including a missing row, resets the object through ClearData. A failed
        ' reload therefore discards unsaved edits and leaves the object in Init with ID -1.
        ClearData(False)
        strErrorMsg &= ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns this object into an unsaved duplicate of row lKey. The ID is cleared and the state set
    ''' to Init, so the next SaveToDB inserts a new row. OrderBillID and HBillID keep the source
    ''' values, so the HBillID lookup in SaveToDB is skipped when the source already had one above
    ''' 0.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderCustomDocID
        ' A negative key with no current ID returns False and sets no error message.
        If lKey < 0 Then
            CopyFromDB = False
        Else
            ' Already loaded and unchanged, so the in-memory values are reused without reading the
            ' table. The ID is cleared as on the other path, so the copy no longer points at the
            ' source row.
            If lKey = lOrderCustomDocID And lObjStatus = SysObjStatusConstants.SysObjStatusOldData Then
                lOrderCustomDocID = -1
                lObjStatus = SysObjStatusConstants.SysObjStatusInit
                CopyFromDB = True

            Else
                ' Example: an object loaded with ID 57 in OldData and called with 58 reloads row
                ' 58 here and then detaches; called with 57, it takes the branch above without a
                ' query. If this load fails, LoadFromDB has already cleared the object.
                If LoadFromDB(lKey) Then
                    lOrderCustomDocID = -1
                    lObjStatus = SysObjStatusConstants.SysObjStatusInit
                    CopyFromDB = True
                Else
                    CopyFromDB = False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Init inserts and Update rewrites the row. OldData is a success that sends no SQL, and any
    ''' other state fails. After either write, ExecProcedure is called with lOrderBillID, and only
    ''' when the write succeeded.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusInit
                    '为子对象寻找主对象表的值
                    If lHBillID < 0 And lOrderBillID > 0 Then
                        lHBillID = G_objService.SV_GetSubOrderBillID(SvcTabShareTypeConstants.SysTabshareTypePersist, lOrderBillID, SvcIDOrderBillConstants.SvcIDOrderCustomDoc)
                    End If
                    CheckHBillID()
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID supplies the new key. A result of 0 or less counts as a
                    ' failed insert: the state stays Init, so a retry inserts again.
                    lOrderCustomDocID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderCustomDocID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusOldData
                        Call ExecProcedure(G_objService, 2, 0, lOrderBillID, -1, "", "")
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' GetUpdateSQL rewrites every column except the key for the row matching
                ' lOrderCustomDocID. Success depends only on DB_ExecUpdateSQL returning True.
                Case SysObjStatusConstants.SysObjStatusUpdate
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusOldData
                        Call ExecProcedure(G_objService, 2, 0, lOrderBillID, -1, "", "")
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so the call reports success
                ' without touching the database.
                Case SysObjStatusConstants.SysObjStatusOldData
                    SaveToDB = True
                ' This catches NewCopy and any other value. ChangeObjStatus leaves NewCopy
                ' unchanged, so such an object fails here until ObjStatus is set directly.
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
        ' Unlike LoadFromDB, a failed save keeps the field values, so the caller can correct them
        ' and call SaveToDB again.
        strErrorMsg &= ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes row lKey, or the current ID when no key is passed. A negative result is rejected
    ''' with a message before any connection check.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bResult As Boolean
        Dim strSQL As String
        If lKey < 0 Then lKey = lOrderCustomDocID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        bResult = False

        If G_objService.DB_IsConnect Then
            ' The row is reloaded first so that ExecProcedure and the log entry use the stored
            ' OrderBillID and values, not edits held in memory. A failed reload has already
            ' cleared the object before the message below is set.
            If LoadFromDB(lKey) Then
                strSQL = "Delete SvcOrderCustomDoc Where OrderCustomDocID= " & lKey
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = SysObjStatusConstants.SysObjStatusInit
                    bResult = True
                    Call ExecProcedure(G_objService, 2, 0, lOrderBillID, -1, "", "")
                    ' GetLogString reads the fields loaded just above, so it must run before the
                    ' ClearData call at the end.
                    G_objService.LG_WriteToLog(GetLogString, lOrderBillID)
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If
            Else
                strErrorMsg = "装载数据错误!"
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only on success. It leaves the object at its defaults (ID -1, Init) so it no
        ' longer refers to the removed row.
        ClearData(False)
        Delete = bResult
        Exit Function
L1:
        strErrorMsg &= ErrorToString()
        Delete = False
    End Function


    ''' <summary>
    ''' Copies each column into its backing field through the service helpers: SB_MyVal for numbers,
    ''' SB_MyTrim for text and DB_MyDate for dates. The setters are bypassed, so lObjStatus is left
    ''' for the caller to set. A missing row returns False without adding a message.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0
        Dim rsData As ADODB.Recordset
        Dim strSQL As String
        strSQL = "Select * From SvcOrderCustomDoc Where OrderCustomDocID = " & lKey
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        With rsData
            If .EOF Then
                LoadDataFromDB = False
                .Close()
                Exit Function
            End If
            ' Set before the field reads. If any read throws, control jumps to L0, which resets
            ' the result to False even though some fields may already have been overwritten.
            LoadDataFromDB = True
            lOrderBillID = G_objService.SB_MyVal(.Fields("OrderBillID").Value)
            lHBillID = G_objService.SB_MyVal(.Fields("HBillID").Value)
            strCustomDocNo = G_objService.SB_MyTrim(.Fields("CustomDocNo").Value)
            strCustomDocCode = G_objService.SB_MyTrim(.Fields("CustomDocCode").Value)
            dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
            dtLatestDate = G_objService.DB_MyDate(.Fields("LatestDate").Value)
            strLatestPersonNo = G_objService.SB_MyTrim(.Fields("LatestPersonNo").Value)
            lCommitFlag = G_objService.SB_MyVal(.Fields("CommitFlag").Value)
            dtCommitDate = G_objService.DB_MyDate(.Fields("CommitDate").Value)
            strCommitPersonNo = G_objService.SB_MyTrim(.Fields("CommitPersonNo").Value)
            lReturnFlag = G_objService.SB_MyVal(.Fields("ReturnFlag").Value)
            dtReturnDate = G_objService.DB_MyDate(.Fields("ReturnDate").Value)
            strReturnPersonNo = G_objService.SB_MyTrim(.Fields("ReturnPersonNo").Value)
            lOverFlag = G_objService.SB_MyVal(.Fields("OverFlag").Value)
            dtOverDate = G_objService.DB_MyDate(.Fields("OverDate").Value)
            strOverPersonNo = G_objService.SB_MyTrim(.Fields("OverPersonNo").Value)
            strDocCompanyNo = G_objService.SB_MyTrim(.Fields("DocCompanyNo").Value)
            strCustomDocNote = G_objService.SB_MyTrim(.Fields("CustomDocNote").Value)
            lGrantFlag = G_objService.SB_MyVal(.Fields("GrantFlag").Value)
            dtGrantDate = G_objService.DB_MyDate(.Fields("GrantDate").Value)
            strGrantPersonNo = G_objService.SB_MyTrim(.Fields("GrantPersonNo").Value)
            lDocStatus = G_objService.SB_MyVal(.Fields("DocStatus").Value)
            lExpressID = G_objService.SB_MyVal(.Fields("ExpressID").Value)
            strExpressCode = G_objService.SB_MyTrim(.Fields("ExpressCode").Value)
            strExpressCorp = G_objService.SB_MyTrim(.Fields("ExpressCorp").Value)
            strDocCompanyName = G_objService.SB_MyTrim(.Fields("DocCompanyName").Value)
            strDoc1Note = G_objService.SB_MyTrim(.Fields("Doc1Note").Value)
            strDoc2Note = G_objService.SB_MyTrim(.Fields("Doc2Note").Value)
            strExpressCorpNo = G_objService.SB_MyTrim(.Fields("ExpressCorpNo").Value)
            dtExpressSendDate = G_objService.DB_MyDate(.Fields("ExpressSendDate").Value)
            .Close()
        End With
        Exit Function
L0:
        strErrorMsg &= ErrorToString()
        LoadDataFromDB = False
        ' The recordset is closed only if it exists and is still open, because the failure may
        ' happen before DB_ExecSelectSQL returns or after the Close call above.
        If Not rsData Is Nothing AndAlso rsData.State <> ADODB.ObjectStateEnum.adStateClosed Then rsData.Close()
    End Function

    ''' <summary>
    ''' Builds one UPDATE over every column except the key, for the row matching lOrderCustomDocID.
    ''' Text passes through SB_FormatSQLString, dates are written as yyyy-MM-dd HH:mm:ss text, and
    ''' numbers are concatenated as they are.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strUpdateSQL As String
        strUpdateSQL = "Update SvcOrderCustomDoc Set "
        strUpdateSQL = strUpdateSQL & "OrderBillID=" & lOrderBillID & ","
        strUpdateSQL = strUpdateSQL & "HBillID=" & lHBillID & ","
        strUpdateSQL = strUpdateSQL & "CustomDocNo='" & G_objService.SB_FormatSQLString(strCustomDocNo) & "',"
        strUpdateSQL = strUpdateSQL & "CustomDocCode='" & G_objService.SB_FormatSQLString(strCustomDocCode) & "',"
        strUpdateSQL = strUpdateSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' These two columns take the service's current time and LG_GetParaStr(101) at save time,
        ' so values set through the LatestDate and LatestPersonNo properties are not stored.
        strUpdateSQL = strUpdateSQL & "LatestDate='" & G_objService.SB_GetTimeNow() & "',"
        strUpdateSQL = strUpdateSQL & "LatestPersonNo='" & G_objService.LG_GetParaStr(101) & "',"
        strUpdateSQL = strUpdateSQL & "CommitFlag=" & lCommitFlag & ","
        strUpdateSQL = strUpdateSQL & "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "CommitPersonNo='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strUpdateSQL = strUpdateSQL & "ReturnFlag=" & lReturnFlag & ","
        strUpdateSQL = strUpdateSQL & "ReturnDate='" & Format(dtReturnDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "ReturnPersonNo='" & G_objService.SB_FormatSQLString(strReturnPersonNo) & "',"
        strUpdateSQL = strUpdateSQL & "OverFlag=" & lOverFlag & ","
        strUpdateSQL = strUpdateSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strUpdateSQL = strUpdateSQL & "DocCompanyNo='" & G_objService.SB_FormatSQLString(strDocCompanyNo) & "',"
        strUpdateSQL = strUpdateSQL & "CustomDocNote='" & G_objService.SB_FormatSQLString(strCustomDocNote) & "',"
        strUpdateSQL = strUpdateSQL & "GrantFlag=" & lGrantFlag & ","
        strUpdateSQL = strUpdateSQL & "GrantDate='" & Format(dtGrantDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "GrantPersonNo='" & G_objService.SB_FormatSQLString(strGrantPersonNo) & "',"
        strUpdateSQL = strUpdateSQL & "DocStatus=" & lDocStatus & ","
        strUpdateSQL = strUpdateSQL & "ExpressID=" & lExpressID & ","
        strUpdateSQL = strUpdateSQL & "ExpressCode='" & G_objService.SB_FormatSQLString(strExpressCode) & "',"
        strUpdateSQL = strUpdateSQL & "ExpressCorp='" & G_objService.SB_FormatSQLString(strExpressCorp) & "',"
        strUpdateSQL = strUpdateSQL & "DocCompanyName='" & G_objService.SB_FormatSQLString(strDocCompanyName) & "',"
        strUpdateSQL = strUpdateSQL & "Doc1Note='" & G_objService.SB_FormatSQLString(strDoc1Note) & "',"
        strUpdateSQL = strUpdateSQL & "Doc2Note='" & G_objService.SB_FormatSQLString(strDoc2Note) & "',"
        strUpdateSQL = strUpdateSQL & "ExpressCorpNo='" & G_objService.SB_FormatSQLString(strExpressCorpNo) & "',"
        strUpdateSQL = strUpdateSQL & "ExpressSendDate='" & Format(dtExpressSendDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strUpdateSQL = strUpdateSQL & " Where OrderCustomDocID=" & lOrderCustomDocID
        GetUpdateSQL = strUpdateSQL
    End Function

    ''' <summary>
    ''' The column list and the Values list must stay in matching order. A new column has to be
    ''' added to both lists here, to GetUpdateSQL and to LoadDataFromDB. OrderCustomDocID is left
    ''' out; SaveToDB takes the new key from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strInsertSQL As String
        strInsertSQL = "Insert Into SvcOrderCustomDoc ("
        strInsertSQL = strInsertSQL & "OrderBillID,"
        strInsertSQL = strInsertSQL & "HBillID,"
        strInsertSQL = strInsertSQL & "CustomDocNo,"
        strInsertSQL = strInsertSQL & "CustomDocCode,"
        strInsertSQL = strInsertSQL & "MakingDate,"
        strInsertSQL = strInsertSQL & "MakingPersonNo,"
        strInsertSQL = strInsertSQL & "LatestDate,"
        strInsertSQL = strInsertSQL & "LatestPersonNo,"
        strInsertSQL = strInsertSQL & "CommitFlag,"
        strInsertSQL = strInsertSQL & "CommitDate,"
        strInsertSQL = strInsertSQL & "CommitPersonNo,"
        strInsertSQL = strInsertSQL & "ReturnFlag,"
        strInsertSQL = strInsertSQL & "ReturnDate,"
        strInsertSQL = strInsertSQL & "ReturnPersonNo,"
        strInsertSQL = strInsertSQL & "OverFlag,"
        strInsertSQL = strInsertSQL & "OverDate,"
        strInsertSQL = strInsertSQL & "OverPersonNo,"
        strInsertSQL = strInsertSQL & "DocCompanyNo,"
        strInsertSQL = strInsertSQL & "CustomDocNote,"
        strInsertSQL = strInsertSQL & "GrantFlag,"
        strInsertSQL = strInsertSQL & "GrantDate,"
        strInsertSQL = strInsertSQL & "GrantPersonNo,"
        strInsertSQL = strInsertSQL & "DocStatus,"
        strInsertSQL = strInsertSQL & "ExpressID,"
        strInsertSQL = strInsertSQL & "ExpressCode,"
        strInsertSQL = strInsertSQL & "ExpressCorp,"
        strInsertSQL = strInsertSQL & "DocCompanyName,"
        strInsertSQL = strInsertSQL & "Doc1Note,"
        strInsertSQL = strInsertSQL & "Doc2Note,"
        strInsertSQL = strInsertSQL & "ExpressCorpNo,"
        strInsertSQL = strInsertSQL & "ExpressSendDate"
        strInsertSQL = strInsertSQL & ") Values("
        strInsertSQL = strInsertSQL & lOrderBillID & ","
        strInsertSQL = strInsertSQL & lHBillID & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomDocNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomDocCode) & "',"
        strInsertSQL = strInsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' As in the update text, the latest-change time and person come from the service at the
        ' moment of the insert, not from the fields.
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_GetTimeNow() & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.LG_GetParaStr(101) & "',"
        strInsertSQL = strInsertSQL & lCommitFlag & ","
        strInsertSQL = strInsertSQL & "'" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strInsertSQL = strInsertSQL & lReturnFlag & ","
        strInsertSQL = strInsertSQL & "'" & Format(dtReturnDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strReturnPersonNo) & "',"
        strInsertSQL = strInsertSQL & lOverFlag & ","
        strInsertSQL = strInsertSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strDocCompanyNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomDocNote) & "',"
        strInsertSQL = strInsertSQL & lGrantFlag & ","
        strInsertSQL = strInsertSQL & "'" & Format(dtGrantDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strGrantPersonNo) & "',"
        strInsertSQL = strInsertSQL & lDocStatus & ","
        strInsertSQL = strInsertSQL & lExpressID & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strExpressCode) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strExpressCorp) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strDocCompanyName) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strDoc1Note) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strDoc2Note) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strExpressCorpNo) & "',"
        strInsertSQL = strInsertSQL & "'" & Format(dtExpressSendDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strInsertSQL = strInsertSQL & ")"
        GetInsertSQL = strInsertSQL
    End Function

    ''' <summary>
    ''' Resets the state to Init and sets every ID to -1. Flags and DocStatus become 0 and text
    ''' becomes empty. MakingDate becomes today, and the other dates all get the same fixed
    ''' placeholder. strErrorMsg is not reset.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjStatusInit
        lOrderCustomDocID = -1
        lHBillID = -1
        lOrderBillID = -1
        strCustomDocNo = ""
        strCustomDocCode = ""
        ' Only MakingDate defaults to the current day, so a new row carries a making date even
        ' when the caller never sets one.
        dtMakingDate = Today
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        lCommitFlag = 0
        dtCommitDate = "1900-01-01"
        strCommitPersonNo = ""
        lReturnFlag = 0
        dtReturnDate = "1900-01-01"
        strReturnPersonNo = ""
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        strDocCompanyNo = ""
        strCustomDocNote = ""
        lGrantFlag = 0
        dtGrantDate = "1900-01-01"
        strGrantPersonNo = ""
        lDocStatus = 0
        lExpressID = -1
        strExpressCode = ""
        strExpressCorp = ""
        strDocCompanyName = ""
        strDoc1Note = ""
        strDoc2Note = ""
        strExpressCorpNo = ""
        dtExpressSendDate = "1900-01-01"
    End Sub

    ''' <summary>
    ''' Used by the constructor, so a new instance and a cleared one start from the same defaults.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub

    ''' <summary>
    ''' Only OldData moves to Update. Init stays Init so an unsaved object is still inserted, and
    ''' Update and NewCopy are left unchanged. Example: load gives OldData, setting CustomDocNo
    ''' gives Update, and SaveToDB writes the row and returns the state to OldData.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusInit
            Case SysObjStatusConstants.SysObjStatusUpdate
            Case SysObjStatusConstants.SysObjStatusOldData
                lObjStatus = SysObjStatusConstants.SysObjStatusUpdate
            Case SysObjStatusConstants.SysObjStatusNewCopy
        End Select
    End Sub

    ''' <summary>
    ''' Builds the single-line text that Delete writes to the log: key IDs, document numbers and
    ''' status, then the return, over and grant flag, date and person, each group ended by '|'.
    ''' Example: IDs 57, 40 and 41 start the text as "(Delete OrderDoc) -- IDs:57,40,41|".
    ''' </summary>
    Private Function GetLogString() As String
        Dim strResult As String
        strResult = "(Delete OrderDoc) -- IDs:" & Trim(lOrderCustomDocID) & "," & Trim(lOrderBillID) & "," & Trim(lHBillID) & "|"
        strResult = strResult & " DocNo=" & Trim(strCustomDocNo) & "," & Trim(strCustomDocCode) & "," & lDocStatus & "|"
        strResult = strResult & " Rtn=" & lReturnFlag & "," & Trim(dtReturnDate) & "," & strReturnPersonNo & "|"
        strResult = strResult & " Ovr=" & lOverFlag & "," & Trim(dtOverDate) & "," & strOverPersonNo & "|"
        strResult = strResult & " Grt=" & lGrantFlag & "," & dtGrantDate & "," & strGrantPersonNo & "|"
        GetLogString = strResult
    End Function

    ''' <summary>
    ''' Fills HBillID through GetMBLToHBLID only when OrderBillID is above 0 and HBillID below 1;
    ''' otherwise HBillID is kept.
    ''' </summary>
    Private Sub CheckHBillID()
        ' SaveToDB also calls this right after SV_GetSubOrderBillID, so an HBillID of 0 returned
        ' by that call is still replaced here.
        If lOrderBillID > 0 And lHBillID < 1 Then
            lHBillID = GetMBLToHBLID(G_objService, lOrderBillID)
        End If
    End Sub

End Class
