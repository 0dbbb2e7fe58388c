' Keeps one row of the SysEDIImport table in memory and writes it back with SQL text built from
' its fields. lObjStatus records whether the object is new, edited or in step with the row, and
' SaveToDB uses it to choose between insert and update. Property setters route edits through
' ChangeObjStatus, so a loaded record becomes ToBeUpdate only when a value really changes. The
' EDIData blob travels apart from the other columns: LoadDataFromDB reads it only on request, and
' SavePicData writes it only after the row's ID is known. Every database call goes through
' G_objService, so SetService must first store a connected service, and failures are appended to
' strErrorMsg, which ErrorMessage exposes.
Option Strict Off
Option Explicit On
Public Class SysEDIImport
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Drives SaveToDB: SC_New inserts, SC_ToBeUpdate updates, SC_Normal does nothing, and any
    ''' other value fails.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    Private strErrorMsg As String
    ''' <summary>
    ''' A value of -1 means no row yet; a successful insert replaces it with the ID the database
    ''' returns.
    ''' </summary>
    Private lEDIImportID As Integer
    Private lEDIType As Integer
    Private lEDIStatus As Integer
    ''' <summary>
    ''' Filled only by the EDIData setter or by a load with bLoadPicData set; otherwise it keeps
    ''' whatever it held before.
    ''' </summary>
    Private oEDIData As Object
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strEDINote As String
    Private lImportFlag As Integer
    Private dtImportDate As Date
    Private strImportPersonNo As String
    Private strImportNote As String
    Private strEDIFileName As String
    Private strErrorDesc As String
    Private lImpDataID As Integer
    ''' <summary>
    ''' Set only by the EDIData setter and cleared by ClearData, a load or a blob write. It decides whether SavePicData
    ''' touches the blob.
    ''' </summary>
    Private bAttachChange As Boolean = False
    ''' <summary>
    ''' ClearData runs here, so a fresh object starts as SC_New with ID -1 and 1900-01-01 dates.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the service only when it reports a connection; on False the previously stored service
    ''' stays in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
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
            ' Assigns the status directly without ChangeObjStatus, so a caller can force an insert
            ' or update or skip the save.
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
    ''' This setter leaves the status alone, so changing only the ID does not mark a loaded record
    ''' for update; LoadFromDB, CopyFromDB and Delete fall back to this ID when called without a
    ''' key.
    ''' </summary>
    Public Property EDIImportID() As Integer
        Get
            EDIImportID = lEDIImportID
        End Get
        Set(ByVal Value As Integer)
            lEDIImportID = Value
        End Set
    End Property
    Public Property EDIType() As Integer
        Get
            EDIType = lEDIType
        End Get
        Set(ByVal Value As Integer)
            If lEDIType <> Value Then
                lEDIType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property EDIStatus() As Integer
        Get
            EDIStatus = lEDIStatus
        End Get
        Set(ByVal Value As Integer)
            If lEDIStatus <> Value Then
                lEDIStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property EDIData() As Object
        Get
            EDIData = oEDIData
        End Get
        Set(ByVal Value As Object)
            ' No comparison is made for an Object value, so assigning even the same blob schedules
            ' a rewrite in SavePicData.
            oEDIData = Value
            Call ChangeObjStatus()
            bAttachChange = True
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' The comparison keeps a no-op assignment from dirtying the record: on a loaded
            ' SC_Normal object, setting MakingDate to its current value leaves SC_Normal, while a
            ' different date makes it SC_ToBeUpdate.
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
    Public Property EDINote() As String
        Get
            EDINote = strEDINote
        End Get
        Set(ByVal Value As String)
            If strEDINote <> Value Then
                strEDINote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ImportFlag() As Integer
        Get
            ImportFlag = lImportFlag
        End Get
        Set(ByVal Value As Integer)
            If lImportFlag <> Value Then
                lImportFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ImportDate() As Date
        Get
            ImportDate = dtImportDate
        End Get
        Set(ByVal Value As Date)
            If dtImportDate <> Value Then
                dtImportDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ImportPersonNo() As String
        Get
            ImportPersonNo = strImportPersonNo
        End Get
        Set(ByVal Value As String)
            If strImportPersonNo <> Value Then
                strImportPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ImportNote() As String
        Get
            ImportNote = strImportNote
        End Get
        Set(ByVal Value As String)
            If strImportNote <> Value Then
                strImportNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EDIFileName() As String
        Get
            EDIFileName = strEDIFileName
        End Get
        Set(ByVal Value As String)
            If strEDIFileName <> Value Then
                strEDIFileName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ErrorDesc() As String
        Get
            ErrorDesc = strErrorDesc
        End Get
        Set(ByVal Value As String)
            If strErrorDesc <> Value Then
                strErrorDesc = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ImpDataID() As Integer
        Get
            ImpDataID = lImpDataID
        End Get
        Set(ByVal Value As Integer)
            If lImpDataID <> Value Then
                lImpDataID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
 
  ''' <summary>
  ''' A negative key means use the current ID. On success the status becomes SC_Normal. On any
  ''' failure, including a missing row, ClearData wipes every field, so unsaved edits are lost and
  ''' the object becomes SC_New.
  ''' </summary>
  Public Function LoadFromDB(Optional ByVal lKey As Integer = -1, Optional ByVal bLoadPicData As Boolean = False) As Boolean
        On Error GoTo L1
        Dim bSuccess As Boolean
        If lKey < 0 Then lKey = lEDIImportID


        ' Returns the default False without touching strErrorMsg or the fields.
        If lKey < 0 Then Exit Function
        bSuccess = False
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey, bLoadPicData) = True Then
                lEDIImportID = lKey
                bSuccess = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_Normal
        ' A freshly loaded blob is not a pending change, so the next save must not write it back.
        bAttachChange = False
        LoadFromDB = bSuccess
        Exit Function
L1:
        ClearData()
        ' Messages are appended, not replaced, and no method here resets strErrorMsg, so text from
        ' earlier calls stays in front.
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function


    ''' <summary>
    ''' Turns this object into an unsaved copy of a row, so the next SaveToDB inserts a new row.
    ''' When the key is already loaded and unchanged, the database is not read again. Neither path
    ''' leaves bAttachChange set, so the copy's insert writes no blob unless EDIData is assigned
    ''' again.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lEDIImportID
        If lKey < 0 Then Exit Function
        If lKey = lEDIImportID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_Normal Then
            lEDIImportID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_New
            CopyFromDB = True
            Exit Function
        End If
        ' Loads without the blob, so oEDIData keeps its earlier value.
        If LoadFromDB(lKey) = True Then
            lEDIImportID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_New
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SC_New
                    strSQL = GetInsertSQL()
                    ' A positive return is taken as the new row's ID; zero or less counts as a
                    ' failed insert.
                    lEDIImportID = G_objService.DB_GetInsertID(strSQL, False)
                    If lEDIImportID > 0 Then
                        ' Setting SC_ToBeUpdate before the blob write means that if SavePicData
                        ' throws, the error goes to L1 with this status and the new ID kept. A
                        ' retry then updates the row instead of inserting a duplicate, and the
                        ' blob is written again because bAttachChange is still set.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_ToBeUpdate
                        Call SavePicData()
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_Normal
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SC_ToBeUpdate
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' If the blob write fails here, the columns are already updated but the
                        ' status stays SC_ToBeUpdate, so the whole update is repeated on the next
                        ' save.
                        Call SavePicData()
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_Normal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SC_Normal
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
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by the given key, which may differ from this object's row, yet on success ClearData
    ''' still resets this object to an empty SC_New record.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If lKey < 0 Then lKey = lEDIImportID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' The key is an Integer, so it is concatenated as a plain numeric literal.
            strSQL = "Delete From SysEDIImport Where EDIImportID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_New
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

        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Copies one row's columns into the fields through the service's conversion helpers and
    ''' returns False when no row matches. The blob is read only when bLoadPicData is True.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer, ByVal bLoadPicData As Boolean) As Boolean
        On Error GoTo L0
        Dim rs As ADODB.Recordset
        rs = G_objService.DB_ExecSelectSQL("Select * From SysEDIImport Where EDIImportID = " & lKey, False)
        With rs
            If .EOF Then
                .Close()
                LoadDataFromDB = False
                Exit Function
            Else
                ' The result is set to True before the fields are read; if any field read raises
                ' an error, L0 turns it back to False.
                LoadDataFromDB = True
            End If
            lEDIType = G_objService.SB_MyVal(.Fields("EDIType").Value)
            lEDIStatus = G_objService.SB_MyVal(.Fields("EDIStatus").Value)
            dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
            strEDINote = G_objService.SB_MyTrim(.Fields("EDINote").Value)
            lImportFlag = G_objService.SB_MyVal(.Fields("ImportFlag").Value)
            dtImportDate = G_objService.DB_MyDate(.Fields("ImportDate").Value)
            strImportPersonNo = G_objService.SB_MyTrim(.Fields("ImportPersonNo").Value)

            strImportNote = G_objService.SB_MyTrim(.Fields("ImportNote").Value)
            strEDIFileName = G_objService.SB_MyTrim(.Fields("EDIFileName").Value)
            strErrorDesc = G_objService.SB_MyTrim(.Fields("ErrorDesc").Value)


            lImpDataID = G_objService.SB_MyVal(.Fields("ImpDataID").Value)

            If bLoadPicData Then
                ' GetChunk reads at most 20,000,000 bytes in this single call, so any part of the
                ' blob beyond that is not loaded.
                oEDIData = .Fields.Item("EDIData").GetChunk(20000000)
            End If
            .Close()

        End With
        Exit Function
L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' The recordset is closed only when it exists and is still open, so an error raised before
        ' or after the Close calls does not lead to a second Close.
        If Not rs Is Nothing AndAlso rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Every column except the key and EDIData is written back: strings pass through
    ''' SB_FormatSQLString, dates use the yyyy-MM-dd HH:mm:ss pattern, and numbers are inlined. For
    ''' example, EDIType 2 and EDIStatus 1 produce "Update SysEDIImport Set
    ''' EDIType=2,EDIStatus=1,...".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SysEDIImport Set "

        strSQL = strSQL & "EDIType=" & lEDIType & ","
        strSQL = strSQL & "EDIStatus=" & lEDIStatus & ","
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "EDINote='" & G_objService.SB_FormatSQLString(strEDINote) & "',"
        strSQL = strSQL & "ImportFlag=" & lImportFlag & ","
        strSQL = strSQL & "ImportDate='" & Format(dtImportDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ImportPersonNo='" & G_objService.SB_FormatSQLString(strImportPersonNo) & "',"

        strSQL = strSQL & "EDIFileName='" & G_objService.SB_FormatSQLString(strEDIFileName) & "',"
        strSQL = strSQL & "ImportNote='" & G_objService.SB_FormatSQLString(strImportNote) & "',"
        strSQL = strSQL & "ErrorDesc='" & G_objService.SB_FormatSQLString(strErrorDesc) & "',"

        ' As the last assignment, this column takes no trailing comma before the Where clause.
        strSQL = strSQL & "ImpDataID=" & lImpDataID & ""

        strSQL = strSQL & " Where EDIImportID=" & lEDIImportID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order, EDIFileName third in both.
    ''' EDIImportID is not supplied, and SaveToDB takes the new ID from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SysEDIImport ("

        strSQL = strSQL & "EDIType,"
        strSQL = strSQL & "EDIStatus,"

        strSQL = strSQL & "EDIFileName,"

        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "EDINote,"
        strSQL = strSQL & "ImportFlag,"
        strSQL = strSQL & "ImportDate,"
        strSQL = strSQL & "ImportPersonNo,"
        strSQL = strSQL & "ImportNote,"
        strSQL = strSQL & "ErrorDesc,"

        strSQL = strSQL & "ImpDataID"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & lEDIType & ","
        strSQL = strSQL & lEDIStatus & ","

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEDIFileName) & "',"

        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEDINote) & "',"
        strSQL = strSQL & "" & lImportFlag & ","
        strSQL = strSQL & "'" & Format(dtImportDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strImportPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strImportNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strErrorDesc) & "',"

        strSQL = strSQL & "" & lImpDataID & ""

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty default and the status to SC_New, so the next SaveToDB
    ''' inserts. The ID and ImpDataID both become -1.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_New
        lEDIImportID = -1
        lEDIType = 0
        lEDIStatus = 0

        oEDIData = Nothing
        ' The string literal is converted to a Date, so a record saved without a MakingDate stores
        ' '1900-01-01 00:00:00'.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strEDINote = ""
        lImportFlag = 0
        dtImportDate = "1900-01-01"
        strImportPersonNo = ""
        strImportNote = ""

        strEDIFileName = ""
        strErrorDesc = ""
        lImpDataID = -1
        bAttachChange = False
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only SC_Normal moves to SC_ToBeUpdate. An SC_New object stays new, so edits before the first
    ''' save still lead to an insert, and SC_ToBeUpdate and SC_Delete are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SC_New
            Case CalvoBex.SysConst.SysObjStatusConstants.SC_ToBeUpdate
            Case CalvoBex.SysConst.SysObjStatusConstants.SC_Normal
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_ToBeUpdate
            Case CalvoBex.SysConst.SysObjStatusConstants.SC_Delete
        End Select
    End Sub
    ''' <summary>
    ''' Writes EDIData in a separate step, because the blob is not part of the insert or update text
    ''' and needs the row's ID. It does nothing unless EDIData was assigned. A failure is logged
    ''' and raised again, so SaveToDB reports it.
    ''' </summary>
    Private Sub SavePicData()
        ' The recordset is opened on the blob column alone with a static cursor and optimistic
        ' locking, so the field can be changed and saved with Update.
        Dim rsEDIData As New ADODB.Recordset
        Dim strSQL As String

        If bAttachChange Then
            Try
                strSQL = "Select EDIData From SysEDIImport Where EDIImportID = " & lEDIImportID
                Call G_objService.DB_GetRecordSet(rsEDIData, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic, -1)
                ' When the row is not found, nothing is written and bAttachChange stays True, so a
                ' later save tries the blob again.
                If Not rsEDIData.EOF Then
                    rsEDIData.Fields("EDIData").AppendChunk(oEDIData)
                    rsEDIData.Update()
                    rsEDIData.Close()
                    bAttachChange = False
                End If

            Catch ex As Exception
                G_objService.Sys_WriteDebug("SysEDIImport", ex.Message)
                Throw
            Finally
                ' This covers both the exception path and the EOF path, where the recordset is
                ' still open.
                If rsEDIData.State <> ADODB.ObjectStateEnum.adStateClosed Then rsEDIData.Close()
            End Try
        End If
    End Sub
End Class
