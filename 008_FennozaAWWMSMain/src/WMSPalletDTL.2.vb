' Maps one row of the WMSPalletDtl table, a goods line on a pallet with its quantities, freeze,
' allocation and mortgage data, onto an object that tracks whether it is empty, new, loaded or
' edited. Callers first hand it a connected service through SetService. LoadFromDB or CopyFromDB
' then fill the fields, property setters move a loaded object into the update state, and SaveToDB
' picks an insert or an update from that state. Saving and deleting run storage and dependency
' checks first, then recompute derived quantities through CheckTotal for this line, its pallet and
' its inbound item. MakeAllocate and MakePalletDtlSeperate build on these steps to reserve
' quantity for outbound pre-items and to split one line into two.
Imports CalvoBex.SysConst
Public Class WMSPalletDtl
    Inherits CalvoBex.SysBaseCargo


    'Sec:Private Property Var
    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.objStatusEmpty
    ''' <summary>
    ''' Error handlers append to this text with &amp;=, while checks assign it outright, so read
    ''' ErrorMessage right after a method returns False.
    ''' </summary>
    Private strErrorMsg As String = ""

    'Sec:Private Property Var
    Private lPalletDtlID As Integer
    Private lPalletID As Integer
    Private lInItemID As Integer
    Private lInPreItemID As Integer
    ''' <summary>
    ''' Piece count placed on this line; CheckTotal derives the package count from it and compares
    ''' it against shipped pieces.
    ''' </summary>
    Private cPalletInCount As Decimal
    ''' <summary>
    ''' PackageQty, OutPcsQty, OutPkgQty and AllocateQty are rewritten in the database by CheckTotal
    ''' from outbound records, so values set through their properties are replaced whenever an
    ''' update save succeeds.
    ''' </summary>
    Private cPackageQty As Decimal
    Private cOutPcsQty As Decimal
    Private cOutPkgQty As Decimal
    Private lFreezeFlag As Integer
    ''' <summary>
    ''' Holds the 1900-01-01 placeholder from ClearData until a freeze date is set or loaded.
    ''' </summary>
    Private dtFreezeDate As Date
    Private strFreezePersonNo As String
    Private cAllocateQty As Decimal
    Private dtMakingDate As Date
    Private dtLatestDate As Date
    Private lPalletDtlStatus As Integer
    Private strPalletDtlCode As String
    Private strPalletDtlSubCode As String
    Private lMortgageID As Integer
    ''' <summary>
    ''' Key of the line this one was split from by MakePalletDtlSeperate; ClearData sets it to -1.
    ''' </summary>
    Private lPalletDtlFromID As Integer
    Private cMortUnitPrice As Decimal
    Private cMortRate As Decimal


    ''' <summary>
    ''' A new instance starts in the Empty state with ClearData's default values; SetService must
    ''' still be called before any database method.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when it reports a live connection; on False the previously stored
    ''' service is kept and later database calls keep using it.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function


    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' The setter does not go through ChangeObjStatus, so callers can force a state, for
            ' example objStatusNew for an object filled by setters after ClearData, which
            ' otherwise stays Empty.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    'ErrorMessage Of Class
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    'Pro Of field


    '[in]    Auto Increment.
    Public Property PalletDtlID() As Integer
        Get
            Return lPalletDtlID
        End Get
        Set(ByVal Value As Integer)
            ' Setting the key does not mark the object as changed, so a key change alone leaves a
            ' Normal object Normal and SaveToDB writes nothing.
            lPalletDtlID = Value
        End Set
    End Property

    Public Property PalletID() As Integer
        Get
            Return lPalletID
        End Get
        Set(ByVal Value As Integer)
            ' Same pattern in every setter below: an equal value leaves the state alone, while a
            ' different value moves a loaded (Normal) object to Update; an Empty or New object
            ' keeps its state.
            If lPalletID <> Value Then
                lPalletID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemID() As Integer
        Get
            Return lInItemID
        End Get
        Set(ByVal Value As Integer)
            If lInItemID <> Value Then
                lInItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletInCount() As Decimal
        Get
            Return cPalletInCount
        End Get
        Set(ByVal Value As Decimal)
            If cPalletInCount <> Value Then
                cPalletInCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPcsQty() As Decimal
        Get
            Return cOutPcsQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutPcsQty <> Value Then
                cOutPcsQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPkgQty() As Decimal
        Get
            Return cOutPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutPkgQty <> Value Then
                cOutPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageQty() As Decimal
        Get
            Return cPackageQty
        End Get
        Set(ByVal Value As Decimal)
            If cPackageQty <> Value Then
                cPackageQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FreezeFlag() As Integer
        Get
            Return lFreezeFlag
        End Get
        Set(ByVal Value As Integer)
            If lFreezeFlag <> Value Then
                lFreezeFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FreezeDate() As Date
        Get
            Return dtFreezeDate
        End Get
        Set(ByVal Value As Date)
            If dtFreezeDate <> Value Then
                dtFreezeDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FreezePersonNo() As String
        Get
            Return strFreezePersonNo
        End Get
        Set(ByVal Value As String)
            If strFreezePersonNo <> Value Then
                strFreezePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllocateQty() As Decimal
        Get
            Return cAllocateQty
        End Get
        Set(ByVal Value As Decimal)
            If cAllocateQty <> Value Then
                cAllocateQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemID() As Integer
        Get
            Return lInPreItemID
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemID <> Value Then
                lInPreItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletDtlStatus() As Integer
        Get
            Return lPalletDtlStatus
        End Get
        Set(ByVal Value As Integer)
            If lPalletDtlStatus <> Value Then
                lPalletDtlStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletDtlCode() As String
        Get
            Return strPalletDtlCode
        End Get
        Set(ByVal Value As String)
            If strPalletDtlCode <> Value Then
                strPalletDtlCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletDtlSubCode() As String
        Get
            Return strPalletDtlSubCode
        End Get
        Set(ByVal Value As String)
            If strPalletDtlSubCode <> Value Then
                strPalletDtlSubCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortgageID() As Integer
        Get
            Return lMortgageID
        End Get
        Set(ByVal Value As Integer)
            If lMortgageID <> Value Then
                lMortgageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletDtlFromID() As Integer
        Get
            Return lPalletDtlFromID
        End Get
        Set(ByVal Value As Integer)
            If lPalletDtlFromID <> Value Then
                lPalletDtlFromID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortUnitPrice() As Decimal
        Get
            Return cMortUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cMortUnitPrice <> Value Then
                cMortUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortRate() As Decimal
        Get
            Return cMortRate
        End Get
        Set(ByVal Value As Decimal)
            If cMortRate <> Value Then
                cMortRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    'LoadFromDB: Load Data From Database!
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Stays False unless the row is read, and it becomes the return value only on the success
        ' path.
        Dim bLoad As Boolean


        On Error GoTo ErrProc
        ' With the default -1 the current key is reused; if that is still negative the method
        ' returns False without clearing fields or setting a message.
        If lKey < 0 Then lKey = lPalletDtlID
        If lKey < 0 Then Exit Function
        bLoad = False

        If G_objService.DB_IsConnect = True Then
            ' A missing row makes LoadDataFromDB return False, which jumps to the handler so the
            ' object does not keep values from an earlier row.
            If LoadDataFromDB(lKey) = False Then GoTo ErrProc
            ' The key is stored only after every column has been read, so a failed read never
            ' pairs a new key with old fields.
            lPalletDtlID = lKey
            bLoad = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrProc
        End If

        ' A loaded object becomes Normal, so any later setter change marks it for update.
        lObjStatus = SysObjStatusConstants.objStatusNormal
        LoadFromDB = bLoad
        Exit Function
ErrProc:
        ' Any failure, including a missing connection, wipes all fields and sets the state back to
        ' Empty before the error text is appended.
        ClearData()
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    'CopyFromDataBase: Load Data From Database and clear key and set New Status!
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lPalletDtlID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lPalletDtlID And lObjStatus = SysObjStatusConstants.objStatusNormal Then
            ' Shortcut when the object already holds that row unchanged. Example: a loaded ID 42
            ' in the Normal state with CopyFromDB(42) skips the read, sets the ID to -1 and the
            ' state to New, and the next SaveToDB inserts a copy under a new ID.
            lPalletDtlID = -1
            lObjStatus = SysObjStatusConstants.objStatusNew
            CopyFromDB = True
        Else
            ' Any other case rereads the row, so unsaved edits on an Update-state object with the
            ' same key are discarded; a failed read leaves the object cleared by LoadFromDB.
            If LoadFromDB(lKey) = True Then
                lPalletDtlID = -1
                lObjStatus = SysObjStatusConstants.objStatusNew
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
        Exit Function

    End Function

    'SaveToDB: Update Or Add Data to Database!
    Public Function SaveToDB(Optional ByVal lType As Integer = -1) As Boolean
        'String Of SQL
        Dim strSQL As String
        'Result TRUE Is OK!
        Dim bSaved As Boolean
        ' Used after the save to recompute the owning pallet's totals.
        Dim objPallet As WMSPallet

        ' lType 1 skips both the insert checks and the pallet recompute at ExitProc, lType 2 skips
        ' only the insert checks, and any other value runs both.
        On Error GoTo ErrProc
        If G_objService.DB_IsConnect() = True Then
            Select Case lObjStatus
                Case SysObjStatusConstants.objStatusNew
                    'New Record Procedure!
                    dtMakingDate = Now()
                    ' Both timestamps are set at insert time, overriding any values the caller
                    ' assigned.
                    dtLatestDate = Now()

                    ' Example: a new record saved with lType 2 skips the mixing checks in
                    ' SubCheckInsert, inserts the row and then recomputes the pallet totals.
                    If lType <> 1 AndAlso lType <> 2 Then If SubCheckInsert() = False Then Return False
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID returns the generated key; zero or a negative value is
                    ' treated as a failed insert.
                    lPalletDtlID = G_objService.DB_GetInsertID(strSQL, False)
                    If lPalletDtlID > 0 Then
                        lObjStatus = SysObjStatusConstants.objStatusNormal
                        bSaved = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrProc
                    End If

                Case SysObjStatusConstants.objStatusUpdate
                    'Update Record Procedure!
                    dtLatestDate = Now()

                    If lType = 2 Then 'Defreeze
                    End If

                    ' SubCheckUpdate accepts every update.
                    If SubCheckUpdate() = False Then Return False
                    strSQL = GetUpdateSQL()
                    ' Every column except the key is written from memory first, and the four
                    ' derived quantity columns are then rewritten from outbound data by
                    ' CheckTotal.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        ' After this call the derived quantity fields held in memory can differ
                        ' from the database until the row is loaded again.
                        CheckTotal(lPalletDtlID)
                        lObjStatus = SysObjStatusConstants.objStatusNormal
                        bSaved = True

                        ' Runs only after a successful update and receives this line's key.
                        ExecProcedure(G_objService, 211, 1, lPalletDtlID, 0, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrProc
                    End If

                ' A Normal object has nothing to write and counts as saved, but ExitProc still
                ' recomputes the pallet totals unless lType is 1.
                Case SysObjStatusConstants.objStatusNormal
                    bSaved = True
                ' Empty and Deleted states land here, including an object filled by setters after
                ' ClearData that was never switched to New.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrProc
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrProc
        End If
' Reached only when the Select ends without an error; the error path skips the pallet recompute.
ExitProc:
        If lType <> 1 Then
            objPallet = New WMSPallet
            objPallet.SetService(G_objService)
            objPallet.CheckTotal(lPalletID)
        End If
        SaveToDB = bSaved
        Exit Function
' Both explicit failures and runtime errors end here, with the runtime text appended after any
' message already set.
ErrProc:
        strErrorMsg &= ErrorToString()
        SaveToDB = False
        Exit Function
    End Function

    'Delete: Delect the record from database!
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        Dim objObj As WMSPalletDtl

        On Error GoTo ErrProc
        ' The default -1 falls back to the current key, so Delete() with no argument removes the
        ' loaded row.
        If lKey < 0 Then lKey = lPalletDtlID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect() = True Then
            ' A separate instance reads the row so its pallet, item and quantity values are still
            ' available for the totals and the log after the row is gone.
            objObj = New WMSPalletDtl
            objObj.SetService(G_objService)
            ' If the row is not found, Delete stays False with no message set, and this object is
            ' still cleared below.
            If objObj.LoadFromDB(lKey) = True Then
                ' Refuses lines that have allocations or barcode rows; this early return keeps the
                ' current fields.
                If SubCheckDelete(lKey) = False Then Return False
                strSQL = "Delete From WMSPalletDtl Where PalletDtlID= " & lKey
                If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                    ' The deleted state is reported as Empty, and ClearData below also resets
                    ' every field.
                    lObjStatus = SysObjStatusConstants.objStatusEmpty
                    Delete = True
                    ' Pallet and inbound item totals are recomputed from the deleted row's IDs, so
                    ' their sums no longer include it.
                    SubCheckTotal(objObj)


                    SubMakeLogDelete(objObj)
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo ErrProc
                End If
                Delete = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrProc
        End If
        ' Runs after a completed delete or a missing row, leaving this object empty with the key
        ' at -1.
        ClearData()
        Exit Function
ErrProc:
        strErrorMsg &= ErrorToString()
        Delete = False
    End Function

    'Sec:Private Load Function
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsTemp As ADODB.Recordset

        On Error GoTo ErrProc
        ' Columns are read by name below, so each one listed must exist in the table or the
        ' handler returns False.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From WMSPalletDtl Where PalletDtlID = " & lKey, False)
        ' No row: the recordset is closed and False returned, which LoadFromDB treats as a
        ' failure.
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Return False
        End If
        LoadDataFromDB = True

        ' Numbers pass through SB_MyVal, dates through DB_MyDate and text through SB_MyTrim, so
        ' every column is converted by the service before it reaches a field.
        lPalletID = G_objService.SB_MyVal(rsTemp.Fields("PalletID").Value)
        lInItemID = G_objService.SB_MyVal(rsTemp.Fields("InItemID").Value)
        lInPreItemID = G_objService.SB_MyVal(rsTemp.Fields("InPreItemID").Value)
        cPalletInCount = G_objService.SB_MyVal(rsTemp.Fields("PalletInCount").Value)
        cOutPcsQty = G_objService.SB_MyVal(rsTemp.Fields("OutPcsQty").Value)
        cOutPkgQty = G_objService.SB_MyVal(rsTemp.Fields("OutPkgQty").Value)
        cPackageQty = G_objService.SB_MyVal(rsTemp.Fields("PackageQty").Value)
        lFreezeFlag = G_objService.SB_MyVal(rsTemp.Fields("FreezeFlag").Value)
        dtFreezeDate = G_objService.DB_MyDate(rsTemp.Fields("FreezeDate").Value)
        strFreezePersonNo = G_objService.SB_MyTrim(rsTemp.Fields("FreezePersonNo").Value)
        cAllocateQty = G_objService.SB_MyVal(rsTemp.Fields("AllocateQty").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        dtLatestDate = G_objService.DB_MyDate(rsTemp.Fields("LatestDate").Value)
        lPalletDtlStatus = G_objService.SB_MyVal(rsTemp.Fields("PalletDtlStatus").Value)
        strPalletDtlCode = G_objService.SB_MyTrim(rsTemp.Fields("PalletDtlCode").Value)
        strPalletDtlSubCode = G_objService.SB_MyTrim(rsTemp.Fields("PalletDtlSubCode").Value)
        lMortgageID = G_objService.SB_MyVal(rsTemp.Fields("MortgageID").Value)
        lPalletDtlFromID = G_objService.SB_MyVal(rsTemp.Fields("PalletDtlFromID").Value)
        cMortUnitPrice = G_objService.SB_MyVal(rsTemp.Fields("MortUnitPrice").Value)
        cMortRate = G_objService.SB_MyVal(rsTemp.Fields("MortRate").Value)
        rsTemp.Close()


        Exit Function
ErrProc:
        strErrorMsg &= ErrorToString()
        ' The recordset is closed only if it was created and is still open when the error
        ' occurred.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        LoadDataFromDB = False
    End Function

    'Sec:Private Get UpdateSQL
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Every field except the key is written back, and the key is used only in the WHERE clause
        ' so that just this row changes.
        strSQL = "Update WMSPalletDtl Set "


        strSQL &= "PalletID=" & lPalletID & ","
        strSQL &= "InItemID=" & lInItemID & ","
        strSQL &= "PalletInCount=" & cPalletInCount & ","
        strSQL &= "OutPcsQty=" & cOutPcsQty & ","
        strSQL &= "OutPkgQty=" & cOutPkgQty & ","
        strSQL &= "PackageQty=" & cPackageQty & ","
        ' Dates go out as quoted yyyy-MM-dd HH:mm:ss text, text fields pass through
        ' SB_FormatSQLString before quoting, and numbers are concatenated directly.
        strSQL &= "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "FreezeFlag=" & lFreezeFlag & ","
        strSQL &= "FreezeDate='" & Format(dtFreezeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "FreezePersonNo='" & G_objService.SB_FormatSQLString(strFreezePersonNo) & "',"
        strSQL &= "AllocateQty=" & cAllocateQty & ","
        strSQL &= "InPreItemID=" & lInPreItemID & ","
        strSQL &= "PalletDtlStatus=" & lPalletDtlStatus & ","
        strSQL &= "PalletDtlCode='" & G_objService.SB_FormatSQLString(strPalletDtlCode) & "',"
        strSQL &= "PalletDtlSubCode='" & G_objService.SB_FormatSQLString(strPalletDtlSubCode) & "',"
        strSQL &= "MortgageID=" & lMortgageID & ","
        strSQL &= "PalletDtlFromID=" & lPalletDtlFromID & ","
        strSQL &= "MortUnitPrice=" & cMortUnitPrice & ","
        strSQL &= "MortRate=" & cMortRate & ""

        strSQL &= " Where PalletDtlID=" & lPalletDtlID

        GetUpdateSQL = strSQL

    End Function

    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the value list below must stay in the same order, 20 entries each;
        ' PalletDtlID is left out because DB_GetInsertID returns the key the database assigns.
        strSQL = "Insert Into WMSPalletDtl ("

        strSQL &= "PalletID,"
        strSQL &= "InItemID,"
        strSQL &= "PalletInCount,"
        strSQL &= "OutPcsQty,"
        strSQL &= "OutPkgQty,"
        strSQL &= "PackageQty,"
        strSQL &= "MakingDate,"
        strSQL &= "LatestDate,"
        strSQL &= "FreezeFlag,"
        strSQL &= "FreezeDate,"
        strSQL &= "FreezePersonNo,"
        strSQL &= "AllocateQty,"
        strSQL &= "InPreItemID,"
        strSQL &= "PalletDtlStatus,"
        strSQL &= "PalletDtlCode,"
        strSQL &= "PalletDtlSubCode,"
        strSQL &= "MortgageID,"
        strSQL &= "PalletDtlFromID,"
        strSQL &= "MortUnitPrice,"
        strSQL &= "MortRate"

        strSQL &= ") Values("

        ' Values follow the column order above exactly, using the same date format and text
        ' formatting as GetUpdateSQL.
        strSQL &= lPalletID & ","
        strSQL &= lInItemID & ","
        strSQL &= cPalletInCount & ","
        strSQL &= cOutPcsQty & ","
        strSQL &= cOutPkgQty & ","
        strSQL &= cPackageQty & ","
        strSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= lFreezeFlag & ","
        strSQL &= "'" & Format(dtFreezeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strFreezePersonNo) & "',"
        strSQL &= cAllocateQty & ","
        strSQL &= lInPreItemID & ","
        strSQL &= lPalletDtlStatus & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strPalletDtlCode) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strPalletDtlSubCode) & "',"
        strSQL &= lMortgageID & ","
        strSQL &= lPalletDtlFromID & ","
        strSQL &= cMortUnitPrice & ","
        strSQL &= cMortRate & ""
        strSQL &= ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets to the Empty state with sentinel values: IDs -1, quantities and flags 0, empty text
    ''' and current timestamps.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.objStatusEmpty


        lPalletDtlID = -1
        lPalletID = -1
        lInItemID = -1
        cPalletInCount = 0
        cOutPcsQty = 0
        cOutPkgQty = 0
        cPackageQty = 0
        lFreezeFlag = 0
        ' Placeholder date meaning no freeze date has been recorded.
        dtFreezeDate = CDate("1900-01-01")
        strFreezePersonNo = ""
        cAllocateQty = 0
        lInPreItemID = -1
        dtMakingDate = Now()
        dtLatestDate = Now()
        lPalletDtlStatus = 0
        strPalletDtlCode = ""
        strPalletDtlSubCode = ""
        lMortgageID = -1
        lPalletDtlFromID = -1
        cMortUnitPrice = 0
        ' The mortgage rate defaults to 1 rather than 0.
        cMortRate = 1
    End Sub

    'SetDefaultNew: Set New Status and Clear Data!
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    'Define Sub Change ObjStatus After Update Property 
    Private Sub ChangeObjStatus()
        ' Only Normal changes, to Update; Update stays Update, and Empty, Deleted and New fall
        ' through the Select unchanged.
        Select Case lObjStatus
            Case SysObjStatusConstants.objStatusEmpty
            Case SysObjStatusConstants.objStatusUpdate
            Case SysObjStatusConstants.objStatusNormal
                lObjStatus = SysObjStatusConstants.objStatusUpdate
            Case SysObjStatusConstants.objStatusDeleted
        End Select
    End Sub

    '检查是否违反不允许混客户或不允许混储要求
    Private Function SubCheckInsert() As Boolean
        ' Used only by SaveToDB for new records, unless lType 1 or 2 skips it.
        Dim objPallet As WMSPallet
        Dim objLocation As MTLocation
        Dim objInItem As WMSInItem
        Dim rsTemp As ADODB.Recordset

        objPallet = New WMSPallet
        objPallet.SetService(G_objService)
        ' If the pallet cannot be loaded or has no location, the insert is allowed without further
        ' checks.
        If objPallet.LoadFromDB(Me.lPalletID) = True Then
            If objPallet.LocationNo <> "" Then
                objLocation = New MTLocation
                Call objLocation.SetService(G_objService)
                If objLocation.LoadFromDB(objPallet.LocationNo) = True Then
                    ' Compares the new item's cargo number, code and style with every distinct
                    ' combination already on unfinished pallets (OverFlag=0) at the same location.
                    ' Example: the location holds A/1/X and the new item is A/1/Y, so the style
                    ' differs and the insert is refused.
                    If objLocation.MixCargoFlag = 0 Then '不允许混储
                        objInItem = New WMSInItem
                        Call objInItem.SetService(G_objService)
                        If objInItem.LoadFromDB(Me.lInItemID) = True Then
                            rsTemp = G_objService.DB_ExecSelectSQL("Select distinct InItemCargoNo,InItemCodeNo,InItemStyleNo " & _
                                                                    " from WMSPalletDtl,WMSPallet,WMSInItem" & _
                                                                    " Where WMSPallet.PalletID=WMSPalletDtl.PalletID" & _
                                                                    " and WMSInItem.InItemID=WMSPalletDtl.InItemID " & _
                                                                    " and  WMSPallet.OverFlag=0  " & _
                                                                    " and  WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(objPallet.LocationNo) & "' ", False)
                            ' A single mismatching combination is enough to refuse; an empty
                            ' location passes.
                            Do Until (rsTemp.EOF = True)
                                If (objInItem.InItemCargoNo <> G_objService.SB_MyTrim(rsTemp.Fields("InItemCargoNo").Value)) Or _
                                   (objInItem.InItemCodeNo <> G_objService.SB_MyTrim(rsTemp.Fields("InItemCodeNo").Value)) Or _
                                   (objInItem.InItemStyleNo <> G_objService.SB_MyTrim(rsTemp.Fields("InItemStyleNo").Value)) Then '存在不同货物
                                    strErrorMsg = "所填库位不允许混储"
                                    Return False
                                End If
                                rsTemp.MoveNext()
                            Loop
                        End If
                    End If
                End If
                ' Compares this item's customer with every distinct customer on unfinished pallets
                ' at the same location; only the first customer row returned for the item is used.
                If objLocation.MixOrderFlag = 0 Then '不允许混客户
                    rsTemp = G_objService.DB_ExecSelectSQL("Select distinct CustomerCode " & _
                                                            " from WMSInItem,WMSInMain" & _
                                                            " Where  WMSInItem.InMainID=WMSInMain.InMainID " & _
                                                            " and  InItemID='" & lInItemID & "' ", False)
                    ' An item with no customer row skips the check.
                    If rsTemp.EOF = False Then
                        Dim rsTemp2 As ADODB.Recordset
                        rsTemp2 = G_objService.DB_ExecSelectSQL("Select distinct CustomerCode " & _
                                                                " from WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain" & _
                                                                " Where WMSPallet.PalletID=WMSPalletDtl.PalletID" & _
                                                                " and WMSInItem.InItemID=WMSPalletDtl.InItemID " & _
                                                                " and WMSInItem.InMainID=WMSInMain.InMainID  " & _
                                                                " and  WMSPallet.OverFlag=0  " & _
                                                                " and  WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(objPallet.LocationNo) & "' ", False)
                        Do Until (rsTemp2.EOF = True)
                            ' Raw field values are compared, so any difference in CustomerCode
                            ' counts as a different customer.
                            If rsTemp.Fields("CustomerCode").Value <> rsTemp2.Fields("CustomerCode").Value Then
                                strErrorMsg = "所填库位不允许混批"
                                Return False
                            End If
                            rsTemp2.MoveNext()
                        Loop
                    End If
                End If

            End If
        End If

        ' Reached when no rule applies or no conflict was found.
        Return True
    End Function

    Private Function SubCheckUpdate() As Boolean

        Return True
    End Function

    Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean
        Dim strSQL As String
        Dim rsTmp As ADODB.Recordset

        ' First refusal: any outbound pre-item detail that points at this line through
        ' PrePalletDtlID and has an existing pre-item and pre-main.
        strSQL = "Select OutPreItemDtlID From WMSOutPreItemDtl,WMSOutPreItem ,WMSOutPreMain " & _
            "where WMSOutPreItemDtl.OutPreItemID =WMSOutPreItem.OutPreItemID " & _
            "and WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID " & _
            "And WMSOutPreItemDtl.PrePalletDtlID=" & lKey
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsTmp.EOF = False Then
            rsTmp.Close()
            strErrorMsg = "此托盘货物已配货，不可删除!"
            Return False
        End If
        rsTmp.Close()

        ' Second refusal: barcode rows in WMSInItemDtl that still reference this line.
        strSQL = "Select ItemDtlID From WMSInItemDtl Where PalletDtlID=" & lKey
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsTmp.EOF = False Then
            rsTmp.Close()
            strErrorMsg = "此托盘货物下已有条码信息，不可删除!"
            Return False
        End If

        rsTmp.Close()
        Return True
    End Function

    'CheckTotal
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        ' A separate instance reads the row, so the fields of the object this is called on stay
        ' untouched.
        Dim objMe As New WMSPalletDtl
        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String
        Dim lPackageQty As Integer
        Dim lOut1Qty As Integer
        Dim lOutQty As Decimal
        Dim lAllocateQty As Decimal

        lOutQty = 0
        lAllocateQty = 0

        objMe.SetService(G_objService)
        ' If the row does not exist, nothing is recomputed.
        If objMe.LoadFromDB(lKeyID) = True Then
            ' Total allocated pieces over the joined pre-item details; the aggregate returns a row
            ' even when no details match.
            strSQL = "Select SUM(PreItemDtlQty) AS AllocateQty" & _
                " From WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain" & _
                " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID " & _
                "and WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID " & _
                "And (WMSOutPreItemDtl.PrePalletDtlID=" & lKeyID & ")"
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            If rsTemp.EOF = False Then
                lAllocateQty = G_objService.SB_MyVal(rsTemp.Fields("AllocateQty").Value)
            End If

            ' Total shipped pieces from outbound items linked to this line.
            strSQL = "Select SUM(OutItemQty) AS OutQty" & _
                " From WMSOutItem,WMSOutMain" & _
                " Where WMSOutItem.OutMainID=WMSOutMain.OutMainID " & _
                "And (WMSOutItem.PalletDtlID=" & lKeyID & ")"
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            If rsTemp.EOF = False Then
                lOutQty = G_objService.SB_MyVal(rsTemp.Fields("OutQty").Value)
            End If

            ' Piece counts are turned into package counts; the outbound count is converted only
            ' when positive, so no shipments leave OutPkgQty at 0.
            lPackageQty = SubCvtPcsToPkg(G_objService, objMe.PalletInCount, -1, objMe.InItemID)
            lOut1Qty = 0
            If lOutQty > 0 Then lOut1Qty = SubCvtPcsToPkg(G_objService, lOutQty, -1, objMe.InItemID)

            ' A direct SQL write bypasses SaveToDB, so no state change, no insert checks and no
            ' further save logic run.
            strSQL = "Update WMSPalletDtl" & _
                    " Set PackageQty=" & lPackageQty & _
                    ",OutPkgQty=" & lOut1Qty & _
                    ",OutPcsQty=" & lOutQty & _
                    ",AllocateQty=" & lAllocateQty & _
                    " Where PalletDtlID=" & lKeyID
            G_objService.DB_ExecUpdateSQL(strSQL, False)

            ' Example: PalletInCount 100 and shipped pieces of 120 give 100 - 120 = -20, so a
            ' debug entry is written; the update above has already been applied.
            If objMe.PalletInCount - lOutQty < 0 Then
                G_objService.Sys_WriteDebug("严重错误", "PalletDtl.CheckTotal方法 PalletDtlID=" & lKeyID & " 数量出现负数！")
            End If

            ' The pallet recompute uses the PalletID of the instance this is called on, so a fresh
            ' instance still holding ClearData's -1 skips it.
            If lPalletID > 0 Then
                Dim objPallet As New WMSPallet
                objPallet.SetService(G_objService)
                objPallet.CheckTotal(lPalletID)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Splits lSepQty pieces off a loaded line: oPalletDtlDest is cleared, filled from the source
    ''' and saved as a new line, and the source is then reduced and saved.
    ''' </summary>
    Friend Function MakePalletDtlSeperate(ByVal oPalletDtlInit As WMSPalletDtl, ByVal oPalletDtlDest As WMSPalletDtl, ByVal lSepQty As Decimal) As Boolean
        ' The source must be in the Normal state so its key and quantities come from the database.
        If oPalletDtlInit.ObjStatus <> SysObjStatusConstants.objStatusNormal Then
            strErrorMsg = "来源PalletDtl必须是已装载数据状态!"
            Return False
        End If

        ' Clearing resets the destination's key to -1 and its state to Empty before the copy.
        oPalletDtlDest.ClearData()
        oPalletDtlDest.PalletID = oPalletDtlInit.PalletID
        oPalletDtlDest.InItemID = oPalletDtlInit.InItemID
        oPalletDtlDest.InPreItemID = oPalletDtlInit.InPreItemID
        oPalletDtlDest.PalletID = oPalletDtlInit.PalletID

        ' Links the new line back to the source key.
        oPalletDtlDest.PalletDtlFromID = oPalletDtlInit.PalletDtlID
        oPalletDtlDest.PalletInCount = lSepQty
        ' The package count is derived only for a positive quantity; zero or negative gives 0
        ' packages.
        If lSepQty > 0 Then
            oPalletDtlDest.PackageQty = SubCvtPcsToPkg(G_objService, lSepQty, 0, oPalletDtlInit.InItemID)
        Else
            oPalletDtlDest.PackageQty = 0
        End If
        oPalletDtlDest.PalletDtlSubCode = oPalletDtlInit.PalletDtlSubCode
        oPalletDtlDest.FreezeFlag = oPalletDtlInit.FreezeFlag
        oPalletDtlDest.FreezeDate = oPalletDtlInit.FreezeDate
        oPalletDtlDest.FreezePersonNo = oPalletDtlInit.FreezePersonNo
        oPalletDtlDest.PalletDtlStatus = oPalletDtlInit.PalletDtlStatus
        oPalletDtlDest.PalletDtlCode = oPalletDtlInit.PalletDtlCode
        oPalletDtlDest.PalletDtlSubCode = oPalletDtlInit.PalletDtlSubCode
        oPalletDtlDest.MakingDate = Now()
        oPalletDtlDest.LatestDate = Now()
        oPalletDtlDest.MortUnitPrice = oPalletDtlInit.MortUnitPrice
        oPalletDtlDest.MortRate = oPalletDtlInit.MortRate

        ' The source is reduced only after the new line is saved. Example: source 100 pieces and
        ' 10 packages, split 30: the destination gets 30 pieces and its converted package count,
        ' and the source gets 70 pieces and 10 minus that count. If the source save then fails,
        ' the new line is already in the database.
        If oPalletDtlDest.SaveToDB() = True Then
            oPalletDtlInit.PalletInCount = oPalletDtlInit.PalletInCount - lSepQty
            oPalletDtlInit.PackageQty = oPalletDtlInit.PackageQty - oPalletDtlDest.PackageQty
            If oPalletDtlInit.SaveToDB() = False Then
                strErrorMsg = "PalletDtl修改保存错误！" & oPalletDtlInit.ErrorMessage
                Return False
            End If

            Return True
        Else
            strErrorMsg = "PalletDtl新增保存错误！" & oPalletDtlDest.ErrorMessage
            Return False
        End If
    End Function

    'MakeAllocate: Aclloc Pallet Quantity
    Friend Function MakeAllocate(ByVal lMyPalletDtlID As Integer, ByVal lMyOutPreItemID As Integer, ByVal lQty As Decimal, ByVal lFromPlanePltDtlID As Integer, ByVal bSetInItemDtl As Boolean) As Integer
        ' Returns the key of the outbound pre-item detail created or increased, or -1 with
        ' ErrorMessage set.
        Dim objPallet As New WMSPallet
        Dim objPalletDtl As New WMSPalletDtl
        Dim objOutPreItemDtl As WMSOutPreItemDtl
        Dim lKeyID As Integer


        objPallet.SetService(G_objService)
        objPalletDtl.SetService(G_objService)
        objOutPreItemDtl = New WMSOutPreItemDtl
        objOutPreItemDtl.SetService(G_objService)

        ' Totals are refreshed first so AllocateQty reflects the current details before
        ' availability is checked.
        If lMyPalletDtlID > 0 Then
            objPalletDtl.CheckTotal(lMyPalletDtlID)
        End If

        If objPalletDtl.LoadFromDB(lMyPalletDtlID) = True Then
            ' Example: PalletInCount 100 and AllocateQty 60 leave 40 available, so a request of 50
            ' returns -1 and a request of 40 proceeds.
            If lQty > objPalletDtl.PalletInCount - objPalletDtl.AllocateQty Then
                strErrorMsg = "PalletDtl配货数量" & lQty & "不能大于可配货数量" & objPalletDtl.PalletInCount - objPalletDtl.AllocateQty
                Return -1
            End If
            ' The pallet is loaded only to copy its location onto a new detail.
            objPallet.LoadFromDB(objPalletDtl.PalletID)
            ' One detail is kept per pre-item and pallet line; an existing detail gets its
            ' quantity increased instead of a second row.
            lKeyID = SubGetOutPreItemDtl(lMyOutPreItemID, lMyPalletDtlID)
            If lKeyID < 1 Then
                'New 
                objOutPreItemDtl.InItemID = objPalletDtl.InItemID
                objOutPreItemDtl.OutPreItemID = lMyOutPreItemID
                objOutPreItemDtl.PreItemDtlQty = lQty
                objOutPreItemDtl.PrePalletDtlID = lMyPalletDtlID
                objOutPreItemDtl.PreItemType = 0
                objOutPreItemDtl.PreLocationNo = objPallet.LocationNo
                objOutPreItemDtl.PreLocationQty = 0
                objOutPreItemDtl.PreFromID = lFromPlanePltDtlID
                If objOutPreItemDtl.SaveToDB() = True Then
                    ' Recomputed after the new detail is saved so AllocateQty includes it.
                    objPalletDtl.CheckTotal(lMyPalletDtlID)
                    If bSetInItemDtl = True Then
                        ' Stamps this line's barcode rows that have not yet shipped (OutItemID<0)
                        ' with the pre-item and the new detail key.
                        G_objService.DB_ExecUpdateSQL("Update WMSInItemDtl Set OutPreItemID=" & lMyOutPreItemID & ",OutPreItemDtlID=" & objOutPreItemDtl.OutPreItemDtlID & " Where OutItemID<0 And (PalletDtlID=" & lMyPalletDtlID & ")", False)
                    End If
                    Return objOutPreItemDtl.OutPreItemDtlID
                Else
                    strErrorMsg = "OutPreItemDtl新增保存错误！" & objOutPreItemDtl.ErrorMessage
                    Return -1
                End If
            Else
                'Load
                If objOutPreItemDtl.LoadFromDB(lKeyID) = True Then
                    ' Adds to the existing quantity, so repeated calls accumulate. Example: 20
                    ' existing plus 15 requested gives 25.
                    objOutPreItemDtl.PreItemDtlQty = objOutPreItemDtl.PreItemDtlQty + lQty
                    If objOutPreItemDtl.SaveToDB() = False Then
                        strErrorMsg = "OutPreItemDtl修改保存错误！" & objOutPreItemDtl.ErrorMessage
                        Return -1
                    End If
                    If bSetInItemDtl = True Then
                        G_objService.DB_ExecUpdateSQL("Update WMSInItemDtl Set OutPreItemID=" & lMyOutPreItemID & ",OutPreItemDtlID=" & objOutPreItemDtl.OutPreItemDtlID & " Where OutItemID<0 And (PalletDtlID=" & lMyPalletDtlID & ")", False)
                    End If
                    Return lKeyID
                Else
                    strErrorMsg = "OutPreItemDtl修改保存错误！" & objOutPreItemDtl.ErrorMessage
                    Return -1
                End If
            End If
        Else
            strErrorMsg = "装载PalletDtl错误！PalletDtlID=" & lMyPalletDtlID
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Builds pipe-separated text from the deleted row's values and loads its pallet so the log
    ''' entry carries the pallet's InMainID and PalletID.
    ''' </summary>
    Private Sub SubMakeLogDelete(ByVal oPalletDtl As WMSPalletDtl)
        Dim strLog As String
        Dim objPallet As WMSPallet

        strLog = "删除WMSPalletDtl PalletDtlID=" & Trim(CStr(oPalletDtl.PalletDtlID)) & _
                        "| PalletID=" & oPalletDtl.PalletID & _
                        "| InItemID=" & oPalletDtl.InItemID

        strLog = strLog & " InQty=" & oPalletDtl.PalletInCount & _
                        "| OutQty=" & oPalletDtl.OutPcsQty & _
                        "| AllocQty=" & oPalletDtl.AllocateQty

        strLog = strLog & " Freeze=" & oPalletDtl.FreezeFlag & _
                          "," & Trim(CStr(oPalletDtl.FreezeDate)) & "|"

        objPallet = New WMSPallet
        objPallet.SetService(G_objService)
        objPallet.LoadFromDB(oPalletDtl.PalletID)

        modSysLog.G_MakeLogWMS(G_objService, modSysLog.SysLogType.Log_WMS_Pallet, strLog, -1, -1, objPallet.InMainID, -1, -1, objPallet.PalletID, -1, -1, -1, -1, -1, "", "", "")
    End Sub

    ''' <summary>
    ''' Each recompute runs only for a positive ID, since -1 is the ClearData sentinel for no link.
    ''' </summary>
    Private Sub SubCheckTotal(ByVal oPalletDtl As WMSPalletDtl)
        If oPalletDtl.PalletID > 0 Then
            Dim objPallet As New WMSPallet
            objPallet.SetService(G_objService)
            objPallet.CheckTotal(oPalletDtl.PalletID)
        End If

        If oPalletDtl.InItemID > 0 Then
            Dim objInItem As New WMSInItem
            objInItem.SetService(G_objService)
            objInItem.CheckTotal(oPalletDtl.InItemID)
        End If
    End Sub
    '-----------------------------------------------------------------
    '--------------------------------label:查找OutPreItemDtlID,如果没有返回-1

    Private Function SubGetOutPreItemDtl(ByVal lMyOutPreItemID As Integer, ByVal lMyPalletDtlID As Integer) As Integer
        Dim strSQL As String
        Dim rsTemp As ADODB.Recordset

        ' Returns the first matching detail key, or -1 when there is none, which MakeAllocate
        ' treats as the signal to create a new detail.
        strSQL = "Select OutPreItemDtlID From WMSOutPreItemDtl Where OutPreItemID=" & lMyOutPreItemID & " And PrePalletDtlID=" & lMyPalletDtlID
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsTemp.EOF = False Then
            Return G_objService.SB_MyVal(rsTemp.Fields("OutPreItemDtlID").Value)
        Else
            Return -1
        End If
    End Function

End Class
