' Maps one row of the TsMatPrice table to an object with change tracking: setters mark a loaded
' object as modified, and SaveToDB then runs an insert, an update or nothing depending on the
' status value. LoadFromDB reads a row by ID, CopyFromDB turns a row into an unsaved new one, and
' Delete removes a row only when its ConfirmFlag is not above zero. MakeConfirm and
' MakeConfirmCancel change the confirmation columns straight in the database after checking the
' current flag on a separately loaded instance. All database work goes through G_objService, which
' SetService sets only when the given service reports a connection, and failures leave text in
' ErrorMessage.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class TsMatPrice
    Inherits SysBaseCargo

    ''' <summary>
    ''' Every new object starts in the cleared state: ID -1, blank strings, 1900-01-01 dates,
    ''' ValidFlag 1, ConfirmFlag 0 and the init status.
    ''' </summary>
    Sub New()
        SetDefaultNew()
    End Sub

    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' A service that reports no connection is refused, and whatever service was held before
        ' stays in place.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Assigning the status here skips ChangeObjStatus, so a caller can push SaveToDB into insert
    ''' (0), update (2) or no action (1) directly.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The methods below append to this text and none of them resets it, so it can hold messages
    ''' from several earlier failures.
    ''' </summary>
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Holds -1 when no row is attached; LoadFromDB, CopyFromDB and Delete fall back to it when
    ''' given a negative key, and GetUpdateSQL uses it in its Where clause.
    ''' </summary>
    Private lTsMatPriceID As Integer
    Public Property TsMatPriceID() As Integer
        Get
            TsMatPriceID = lTsMatPriceID
        End Get
        Set(ByVal Value As Integer)
            lTsMatPriceID = Value
        End Set
    End Property

    Private lTsMatCustomerID As Integer
    ''' <summary>
    ''' Unlike the TsMatPriceID setter, this setter calls ChangeObjStatus when the value
    ''' changes, so a loaded object becomes modified and SaveToDB writes the new customer ID.
    ''' </summary>
    Public Property TsMatCustomerID() As Integer
        Get
            TsMatCustomerID = lTsMatCustomerID
        End Get
        Set(ByVal Value As Integer)
            If lTsMatCustomerID <> Value Then
                lTsMatCustomerID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strPriMaterialNo As String
    Public Property PriMaterialNo() As String
        Get
            PriMaterialNo = strPriMaterialNo
        End Get
        Set(ByVal Value As String)
            ' This setter and every one below it mark the object only when the value actually
            ' differs, so assigning an equal value leaves a loaded object with nothing to save.
            If strPriMaterialNo <> Value Then
                strPriMaterialNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strPriCustomerNo As String
    Public Property PriCustomerNo() As String
        Get
            PriCustomerNo = strPriCustomerNo
        End Get
        Set(ByVal Value As String)
            If strPriCustomerNo <> Value Then
                strPriCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strNote As String
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private lValidFlag As Integer
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private dtValidFromDate As Date
    Public Property ValidFromDate() As Date
        Get
            ValidFromDate = dtValidFromDate
        End Get
        Set(ByVal Value As Date)
            If dtValidFromDate <> Value Then
                dtValidFromDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private dtValidToDate As Date
    Public Property ValidToDate() As Date
        Get
            ValidToDate = dtValidToDate
        End Get
        Set(ByVal Value As Date)
            If dtValidToDate <> Value Then
                dtValidToDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private cPriUnitPrice As Decimal
    Public Property PriUnitPrice() As Decimal
        Get
            PriUnitPrice = cPriUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cPriUnitPrice <> Value Then
                cPriUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private cPriceMin As Decimal
    Public Property PriceMin() As Decimal
        Get
            PriceMin = cPriceMin
        End Get
        Set(ByVal Value As Decimal)
            If cPriceMin <> Value Then
                cPriceMin = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strSaleMode As String
    Public Property SaleMode() As String
        Get
            SaleMode = strSaleMode
        End Get
        Set(ByVal Value As String)
            If strSaleMode <> Value Then
                strSaleMode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private dtMakingDate As Date
    Public Property MakingDate() As Date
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

    Private strMakingPersonNo As String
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

    ''' <summary>
    ''' SaveToDB never writes this value: both SQL builders put the current time into LatestDate,
    ''' and this field is not refreshed after a save, so it keeps the loaded or assigned value until
    ''' the next load.
    ''' </summary>
    Private dtLatestDate As Date
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strLatestPersonNo As String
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

    Private lConfirmFlag As Integer
    Public Property ConfirmFlag() As Integer
        Get
            ConfirmFlag = lConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            If lConfirmFlag <> Value Then
                lConfirmFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private dtConfirmDate As Date
    Public Property ConfirmDate() As Date
        Get
            ConfirmDate = dtConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtConfirmDate <> Value Then
                dtConfirmDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strConfirmPersonNo As String
    Public Property ConfirmPersonNo() As String
        Get
            ConfirmPersonNo = strConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strConfirmPersonNo <> Value Then
                strConfirmPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fills the fields from one row and marks the object as loaded with status 1; an omitted or
    ''' negative key means the object's own ID.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lTsMatPriceID
        End If

        If lKey < 0 Then
            ' With no usable key the function returns False here without touching the fields or
            ' the error text.
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) = True Then
                lTsMatPriceID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Set directly rather than through the property, because LoadDataFromDB filled the fields
        ' without calling ChangeObjStatus, so a fresh load starts with no pending changes.
        lObjStatus = 1
        Exit Function

L1:
        ' Any failure, including a row that does not exist, resets every field to the ClearData
        ' defaults, so the object's previous contents and ID are lost.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Example: with row 7 loaded, CopyFromDB(5) reads row 5 through LoadFromDB, then detaches it
    ''' with ID -1 and status 0, so the next SaveToDB inserts it as a new row carrying row 5's
    ''' values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lTsMatPriceID
        End If

        If lKey < 0 Then
            ' A negative key with no ID to fall back on returns False and leaves the object
            ' unchanged.
            Exit Function
        End If

        ' The same record is already loaded, so the ID drops to -1 and the status flips to 0
        ' without a read. SaveToDB takes the ID the insert returns.
        If lKey = lTsMatPriceID And lObjStatus = 1 Then
            lTsMatPriceID = -1
            lObjStatus = 0
            Return True
        Else
            ' On a failed load LoadFromDB has already cleared the fields, so the object ends up
            ' empty rather than keeping its former row.
            If LoadFromDB(lKey) Then
                lTsMatPriceID = -1
                lObjStatus = 0
                Return True
            Else
                Return False
            End If
        End If

    End Function
    ''' <summary>
    ''' Status 0 runs GetInsertSQL and keeps the returned key, 2 runs GetUpdateSQL for the current
    ''' ID, 1 does nothing, and any other value is an error. Success leaves status 1, so later
    ''' setter calls mark the object modified again.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case 0 '新增
                    strSQL = GetInsertSQL()
                    lTsMatPriceID = G_objService.DB_GetInsertID(strSQL, False)
                    ' A key of zero or less counts as failure; that value stays in lTsMatPriceID
                    ' and the status stays 0, so calling SaveToDB again attempts another insert.
                    If lTsMatPriceID > 0 Then
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case 2      '修改
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case 1      '不变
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
    End Function

    ''' <summary>
    ''' Deletes row lKey, defaulting to this object's ID, unless SubCheckDelete finds it confirmed;
    ''' after a successful delete this object is cleared even when lKey named a different row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lTsMatPriceID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            If SubCheckDelete(lKey) = False Then
                ' The refusal message was set by SubCheckDelete; this object's fields stay as they
                ' were.
                Exit Function
            End If
            Dim strSQL As String
            strSQL = "Delete From TsMatPrice Where TsMatPriceID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData runs right after this and replaces the status with the init value.
                lObjStatus = 0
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
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Selects the row by its integer key and copies each column into the backing fields directly,
    ''' bypassing the setters so no status change fires; a missing row returns False with nothing
    ''' copied.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rec As Recordset

        rec = G_objService.DB_ExecSelectSQL("Select * From TsMatPrice Where TsMatPriceID = " & lKey, False)
        If rec.EOF Then
            LoadDataFromDB = False
            CloseRecordset(rec)
            Exit Function
        End If

        LoadDataFromDB = True

        lTsMatPriceID = G_objService.SB_MyVal(rec.Fields("TsMatPriceID").Value)
        lTsMatCustomerID = G_objService.SB_MyVal(rec.Fields("TsMatCustomerID").Value)
        strPriMaterialNo = G_objService.SB_MyTrim(rec.Fields("PriMaterialNo").Value)
        strPriCustomerNo = G_objService.SB_MyTrim(rec.Fields("PriCustomerNo").Value)
        strNote = G_objService.SB_MyTrim(rec.Fields("Note").Value)
        lValidFlag = G_objService.SB_MyVal(rec.Fields("ValidFlag").Value)
        dtValidFromDate = G_objService.DB_MyDate(rec.Fields("ValidFromDate").Value)
        dtValidToDate = G_objService.DB_MyDate(rec.Fields("ValidToDate").Value)
        cPriUnitPrice = G_objService.SB_MyVal(rec.Fields("PriUnitPrice").Value)
        cPriceMin = G_objService.SB_MyVal(rec.Fields("PriceMin").Value)
        strSaleMode = G_objService.SB_MyTrim(rec.Fields("SaleMode").Value)
        dtMakingDate = G_objService.DB_MyDate(rec.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rec.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rec.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rec.Fields("LatestPersonNo").Value)
        lConfirmFlag = G_objService.SB_MyVal(rec.Fields("ConfirmFlag").Value)
        dtConfirmDate = G_objService.DB_MyDate(rec.Fields("ConfirmDate").Value)
        strConfirmPersonNo = G_objService.SB_MyTrim(rec.Fields("ConfirmPersonNo").Value)
        CloseRecordset(rec)

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rec can still be Nothing here if the select itself failed, which CloseRecordset allows
        ' for.
        CloseRecordset(rec)
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Writes every column from the fields, not just changed ones, so an update also writes back
    ''' this object's confirmation columns; after MakeConfirm or MakeConfirmCancel on the same ID,
    ''' reload before saving or the stored confirmation is reverted. Strings go through
    ''' SB_FormatSQLString inside quotes, and a 1900-01-01 date is written as '1900-01-01 00:00:00'.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        GetUpdateSQL = "Update TsMatPrice Set "

        GetUpdateSQL = GetUpdateSQL & "TsMatCustomerID=" & lTsMatCustomerID & ","
        GetUpdateSQL = GetUpdateSQL & "PriMaterialNo='" & G_objService.SB_FormatSQLString(strPriMaterialNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "PriCustomerNo='" & G_objService.SB_FormatSQLString(strPriCustomerNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "ValidFlag=" & lValidFlag & ","
        GetUpdateSQL = GetUpdateSQL & "ValidFromDate='" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "ValidToDate='" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "PriUnitPrice=" & cPriUnitPrice & ","
        GetUpdateSQL = GetUpdateSQL & "PriceMin=" & cPriceMin & ","
        GetUpdateSQL = GetUpdateSQL & "SaleMode='" & G_objService.SB_FormatSQLString(strSaleMode) & "',"
        GetUpdateSQL = GetUpdateSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "LatestDate='" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "ConfirmFlag=" & lConfirmFlag & ","
        GetUpdateSQL = GetUpdateSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"

        GetUpdateSQL = GetUpdateSQL & " Where TsMatPriceID=" & lTsMatPriceID
    End Function

    ''' <summary>
    ''' Lists 17 columns and 17 values in the same order and leaves out TsMatPriceID, so the
    ''' database supplies the key that DB_GetInsertID returns; a new column must be added at the
    ''' same position in both lists.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        GetInsertSQL = "Insert Into TsMatPrice ("

        GetInsertSQL = GetInsertSQL & "TsMatCustomerID,"
        GetInsertSQL = GetInsertSQL & "PriMaterialNo,"
        GetInsertSQL = GetInsertSQL & "PriCustomerNo,"
        GetInsertSQL = GetInsertSQL & "Note,"
        GetInsertSQL = GetInsertSQL & "ValidFlag,"
        GetInsertSQL = GetInsertSQL & "ValidFromDate,"
        GetInsertSQL = GetInsertSQL & "ValidToDate,"
        GetInsertSQL = GetInsertSQL & "PriUnitPrice,"
        GetInsertSQL = GetInsertSQL & "PriceMin,"
        GetInsertSQL = GetInsertSQL & "SaleMode,"
        GetInsertSQL = GetInsertSQL & "MakingDate,"
        GetInsertSQL = GetInsertSQL & "MakingPersonNo,"
        GetInsertSQL = GetInsertSQL & "LatestDate,"
        GetInsertSQL = GetInsertSQL & "LatestPersonNo,"
        GetInsertSQL = GetInsertSQL & "ConfirmFlag,"
        GetInsertSQL = GetInsertSQL & "ConfirmDate,"
        GetInsertSQL = GetInsertSQL & "ConfirmPersonNo"
        GetInsertSQL = GetInsertSQL & ") Values("

        GetInsertSQL = GetInsertSQL & lTsMatCustomerID & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strPriMaterialNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strPriCustomerNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        GetInsertSQL = GetInsertSQL & lValidFlag & ","
        GetInsertSQL = GetInsertSQL & "'" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & cPriUnitPrice & ","
        GetInsertSQL = GetInsertSQL & cPriceMin & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strSaleMode) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        GetInsertSQL = GetInsertSQL & lConfirmFlag & ","
        GetInsertSQL = GetInsertSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"

        GetInsertSQL = GetInsertSQL & ")"
    End Function

    ''' <summary>
    ''' Resets the status to init and every field to its empty value; this is the state Sub New,
    ''' failed loads and successful deletes leave behind. Dates use 1900-01-01 as the empty value,
    ''' the same literal MakeConfirmCancel writes back.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.SysStatusInit

        lTsMatPriceID = -1      'Null
        ' The customer ID is cleared to -1, the same value used for the price ID.
        lTsMatCustomerID = -1
        strPriMaterialNo = ""
        strPriCustomerNo = ""
        strNote = ""
        lValidFlag = 1
        dtValidFromDate = "1900-01-01"
        dtValidToDate = "1900-01-01"
        cPriUnitPrice = 0
        cPriceMin = 0
        strSaleMode = ""
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        ' New and cleared objects start with ConfirmFlag 0, so a record inserted without
        ' setting it is stored as not yet approved.
        lConfirmFlag = 0
        dtConfirmDate = "1900-01-01"
        strConfirmPersonNo = ""
    End Sub

    Private Sub SetDefaultNew()

        ClearData()

    End Sub

    ''' <summary>
    ''' Only the loaded state moves, to the modified state; every other state is kept, so a new
    ''' object keeps its pending insert and an already modified one is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysObjStatusConstants.SysStatusInit
                '不修改状态

            Case SysObjStatusConstants.SysStatusNew
                '不修改状态，有可能会被Insert

            Case SysObjStatusConstants.SysStatusLoad
                lObjStatus = SysObjStatusConstants.SysStatusModify

            Case SysObjStatusConstants.SysStatusModify
                '不修改状态

            Case SysObjStatusConstants.SysStatusDelete
                '不修改状态

        End Select

    End Sub

    ''' <summary>
    ''' Checks the flag on a separate instance loaded from the database, so this object's fields and
    ''' status do not change and its ConfirmFlag can be out of date afterwards. Only a row with
    ''' ConfirmFlag 0 is confirmed, with the date from the database server's GetDate() and the
    ''' person from LG_GetParaStr(101).
    ''' </summary>
    Public Function MakeConfirm(lMyTsMatPriceID As Integer) As Boolean
        Dim tsMatPricex As New TsMatPrice
        tsMatPricex.SetService(G_objService)
        If tsMatPricex.LoadFromDB(lMyTsMatPriceID) Then
            If tsMatPricex.ConfirmFlag = 0 Then
                Dim strSQL As String
                strSQL = "Update TsMatPrice Set ConfirmFlag=1,ConfirmDate=GetDate(),ConfirmPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where TsMatPriceID=" & lMyTsMatPriceID
                Return G_objService.DB_ExecUpdateSQL(strSQL, False)
            Else
                strErrorMsg = "此报价已审核，不可重复操作!"
                Return False
            End If
        Else
            ' This replaces, rather than appends to, this object's error text with the helper
            ' instance's message.
            strErrorMsg = tsMatPricex.ErrorMessage
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only a row whose ConfirmFlag is exactly 1 is reset, so a flag of 2 or more can be neither
    ''' confirmed nor cancelled by these two methods, while SubCheckDelete still blocks its
    ''' deletion.
    ''' </summary>
    Public Function MakeConfirmCancel(lMyTsMatPriceID As Integer) As Boolean
        Dim tsMatPricex As New TsMatPrice
        tsMatPricex.SetService(G_objService)
        If tsMatPricex.LoadFromDB(lMyTsMatPriceID) Then
            If tsMatPricex.ConfirmFlag = 1 Then
                Dim strSQL As String
                strSQL = "Update TsMatPrice Set ConfirmFlag=0,ConfirmDate='1900-01-01',ConfirmPersonNo='' Where TsMatPriceID=" & lMyTsMatPriceID
                Return G_objService.DB_ExecUpdateSQL(strSQL, False)
            Else
                strErrorMsg = "此报价未审核，不可取消!"
                Return False
            End If
        Else
            strErrorMsg = tsMatPricex.ErrorMessage
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when the row is missing or its ConfirmFlag is 0 or less, so for a missing row
    ''' Delete runs a statement that removes nothing. There is no error handler here, so a failed
    ''' query is caught by Delete's handler.
    ''' </summary>
    Private Function SubCheckDelete(lMyTsMatPriceID As Integer) As Boolean


        Dim rec As Recordset
        Dim strsql As String

        strsql = "Select ConfirmFlag From TsMatPrice Where TsMatPriceID=" & lMyTsMatPriceID
        rec = G_objService.DB_ExecSelectSQL(strsql, False)

        If rec.EOF = False Then

            If G_objService.SB_MyVal(rec.Fields("ConfirmFlag").Value) > 0 Then
                strErrorMsg = "此数据已审核，不可删除!"
                CloseRecordset(rec)
                Return False
            End If

        End If

        CloseRecordset(rec)
        Return True
    End Function

    ''' <summary>
    ''' Closes only when the recordset exists and its State has the open bit set, so every exit path
    ''' can call it on a Nothing or already closed recordset.
    ''' </summary>
    Private Sub CloseRecordset(ByVal rec As Recordset)
        If Not rec Is Nothing Then
            If (rec.State And ObjectStateEnum.adStateOpen) <> 0 Then rec.Close()
        End If
    End Sub

End Class
