' Maps one WMSPallet row onto private fields and runs the pallet operations built on it: creating
' pallets and details from inbound items, shelving, whole and partial moves, status, freeze and
' attribute changes on details, weight and volume splits, and deletion. Persistence follows an
' object-status cycle. LoadFromDB sets EXIST, a setter that changes a value turns EXIST into
' MODIFY, and SaveToDB inserts a NEW object, updates a MODIFY one and skips an EXIST one. The
' operations mostly create their own WMSPallet, WMSPalletDtl, WMSInItem and MTLocation instances,
' hand each the service given to SetService, and change rows through those objects or direct SQL.
' They then call CheckTotal to rebuild the pallet's stored totals and usually write a WMS log
' entry. Failures come back as False or -1 with the reason in ErrorMessage, and some operations
' leave the IDs they produced in PalletID and PalletDtlID for the caller.
Imports ADODB
Imports CalvoBex

''' <summary>
''' Each instance mirrors one WMSPallet row in its private fields. The operation methods mostly work
''' on other instances they create, and use this one to carry strErrorMsg and the IDs they produced.
''' Because MakePallet and MakeShelve call ClearData first, running an operation on an instance that
''' holds a loaded pallet discards that pallet's fields.
''' </summary>
Public Class WMSPallet
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB. NEW inserts, MODIFY updates and EXIST writes nothing. The initial 0 is
    ''' replaced at construction, because New calls ClearData, which sets OBJ_NEW.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants = 0
    ''' <summary>
    ''' Holds the reason for the last failure. Some paths assign it and others append to it with +=
    ''' (LoadFromDB, LoadDataFromDB, SaveToDB, Delete), so text from an earlier failure can still be
    ''' in front of a later message until a path assigns it afresh.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' -1 means the row has not been stored. SaveToDB fills it from the insert identity, and
    ''' GetUpdateSQL uses it as the WHERE key, so an EXIST object updates whichever row this holds.
    ''' </summary>
    Private lPalletID As Integer
    Private lInPreMainID As Integer
    Private lInMainID As Integer
    Private strPalletCode As String
    Private strPalletBarCode As String
    Private strLocationNo As String
    Private lClearFlag As Integer
    Private dtClearDate As Date
    Private strClearPersonNo As String
    Private strPalletFlowCode As String
    Private lUseCount As Decimal
    Private lAddType As Integer
    Private cPalletPkgQty As Decimal
    Private cPalletPcsQty As Decimal
    Private strPalletCargoNos As String
    Private lOverFlag As Integer
    Private dtOverDate As Date
    Private strOverPersonNo As String
    Private strPalletCargoNames As String
    Private cOutPcsQty As Decimal
    Private cOutPkgQty As Decimal
    ''' <summary>
    ''' MakePallet fills this from its lPltFreezeFlag argument when it creates a pallet. The
    ''' PltFreezeFlag field is a separate column.
    ''' </summary>
    Private lPltLockType As Integer
    Private dtPltLockDate As Date
    Private dtChangeDate As Date
    Private strPltLockPersonNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private lCheckFlag As Integer
    Private strCheckPersonNo As String
    Private dtCheckDate As Date
    Private strUpLCPersonNo As String
    Private dtUpLCDate As Date
    Private cPalletWTQty As Decimal
    Private cPalletVolQty As Decimal
    Private cPalletOwnWTQty As Decimal
    ''' <summary>
    ''' MakeShelve stores 10 here and the move methods store 12. The move methods mostly write it
    ''' with direct SQL, so an instance loaded before such a move keeps the old value until it is
    ''' reloaded.
    ''' </summary>
    Private lPltFreezeFlag As Integer
    ''' <summary>
    ''' Holds the detail created by the last MakePallet, move or split on this object, for callers
    ''' to read through PalletDtlID.
    ''' </summary>
    Private lPalletDtlID As Integer = -1

    ''' <summary>
    ''' A new instance starts as NEW with IDs -1, empty strings and dates of 1900-01-01, so setting
    ''' fields and calling SaveToDB inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is replaced only when it is connected. Otherwise the previous one is kept and
    ''' False is returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Assigning the status directly bypasses ChangeObjStatus. A caller can force NEW to make the
    ''' next SaveToDB insert a copy, which is what CopyFromDB does internally.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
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
    ''' Changing the ID does not alter the status. An EXIST object given another ID still saves
    ''' nothing, and after a later field change its update is written to the row with the new ID.
    ''' </summary>
    Public Property PalletID() As Integer
        Get
            PalletID = lPalletID
        End Get
        Set(ByVal Value As Integer)
            lPalletID = Value
        End Set
    End Property

    ''' <summary>
    ''' Setters mark the object modified only when the value actually changes, so assigning the same
    ''' value triggers no update. PalletID and PalletDtlID never change the status.
    ''' </summary>
    Public Property PalletCode() As String
        Get
            PalletCode = strPalletCode
        End Get
        Set(ByVal Value As String)
            If strPalletCode <> Value Then
                strPalletCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletBarCode() As String
        Get
            PalletBarCode = strPalletBarCode
        End Get
        Set(ByVal Value As String)
            If strPalletBarCode <> Value Then
                strPalletBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Other methods treat an empty location as "not shelved". MakeShelve refuses a pallet whose
    ''' loaded location is non-empty, and Delete releases a location only when this holds text.
    ''' </summary>
    Public Property LocationNo() As String
        Get
            LocationNo = strLocationNo
        End Get
        Set(ByVal Value As String)
            If strLocationNo <> Value Then
                strLocationNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property InMainID() As Integer
        Get
            InMainID = lInMainID
        End Get
        Set(ByVal Value As Integer)
            If lInMainID <> Value Then
                lInMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClearFlag() As Integer
        Get
            ClearFlag = lClearFlag
        End Get
        Set(ByVal Value As Integer)
            If lClearFlag <> Value Then
                lClearFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClearDate() As Date
        Get
            ClearDate = dtClearDate
        End Get
        Set(ByVal Value As Date)
            If dtClearDate <> Value Then
                dtClearDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClearPersonNo() As String
        Get
            ClearPersonNo = strClearPersonNo
        End Get
        Set(ByVal Value As String)
            If strClearPersonNo <> Value Then
                strClearPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletFlowCode() As String
        Get
            PalletFlowCode = strPalletFlowCode
        End Get
        Set(ByVal Value As String)
            If strPalletFlowCode <> Value Then
                strPalletFlowCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UseCount() As Decimal
        Get
            UseCount = lUseCount
        End Get
        Set(ByVal Value As Decimal)
            If lUseCount <> Value Then
                lUseCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AddType() As Integer
        Get
            AddType = lAddType
        End Get
        Set(ByVal Value As Integer)
            If lAddType <> Value Then
                lAddType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletPkgQty() As Decimal
        Get
            PalletPkgQty = cPalletPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cPalletPkgQty <> Value Then
                cPalletPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletPcsQty() As Decimal
        Get
            PalletPcsQty = cPalletPcsQty
        End Get
        Set(ByVal Value As Decimal)
            If cPalletPcsQty <> Value Then
                cPalletPcsQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletCargoNos() As String
        Get
            PalletCargoNos = strPalletCargoNos
        End Get
        Set(ByVal Value As String)
            If strPalletCargoNos <> Value Then
                strPalletCargoNos = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' CheckTotal writes this column in the database directly, so an instance loaded earlier keeps
    ''' its old value until it is reloaded. SubCheckLocationNoInsert counts only pallets with 0 here
    ''' as occupying a location.
    ''' </summary>
    Public Property OverFlag() As Integer
        Get
            OverFlag = lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverDate() As Date
        Get
            OverDate = dtOverDate
        End Get
        Set(ByVal Value As Date)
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

    Public Property PalletCargoNames() As String
        Get
            PalletCargoNames = strPalletCargoNames
        End Get
        Set(ByVal Value As String)
            If strPalletCargoNames <> Value Then
                strPalletCargoNames = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPcsQty() As Decimal
        Get
            OutPcsQty = cOutPcsQty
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
            OutPkgQty = cOutPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutPkgQty <> Value Then
                cOutPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PltLockType() As Integer
        Get
            PltLockType = lPltLockType
        End Get
        Set(ByVal Value As Integer)
            If lPltLockType <> Value Then
                lPltLockType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PltLockDate() As Date
        Get
            PltLockDate = dtPltLockDate
        End Get
        Set(ByVal Value As Date)
            If dtPltLockDate <> Value Then
                dtPltLockDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ChangeDate() As Date
        Get
            ChangeDate = dtChangeDate
        End Get
        Set(ByVal Value As Date)
            If dtChangeDate <> Value Then
                dtChangeDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PltLockPersonNo() As String
        Get
            PltLockPersonNo = strPltLockPersonNo
        End Get
        Set(ByVal Value As String)
            If strPltLockPersonNo <> Value Then
                strPltLockPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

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

    Public Property CheckFlag() As Integer
        Get
            CheckFlag = lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckPersonNo() As String
        Get
            CheckPersonNo = strCheckPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckDate() As Date
        Get
            CheckDate = dtCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtCheckDate <> Value Then
                dtCheckDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UpLCPersonNo() As String
        Get
            UpLCPersonNo = strUpLCPersonNo
        End Get
        Set(ByVal Value As String)
            If strUpLCPersonNo <> Value Then
                strUpLCPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UpLCDate() As Date
        Get
            UpLCDate = dtUpLCDate
        End Get
        Set(ByVal Value As Date)
            If dtUpLCDate <> Value Then
                dtUpLCDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletWTQty() As Decimal
        Get
            PalletWTQty = cPalletWTQty
        End Get
        Set(ByVal Value As Decimal)
            If cPalletWTQty <> Value Then
                cPalletWTQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletVolQty() As Decimal
        Get
            PalletVolQty = cPalletVolQty
        End Get
        Set(ByVal Value As Decimal)
            If cPalletVolQty <> Value Then
                cPalletVolQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletOwnWTQty() As Decimal
        Get
            PalletOwnWTQty = cPalletOwnWTQty
        End Get
        Set(ByVal Value As Decimal)
            If cPalletOwnWTQty <> Value Then
                cPalletOwnWTQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PltFreezeFlag() As Integer
        Get
            PltFreezeFlag = lPltFreezeFlag
        End Get
        Set(ByVal Value As Integer)
            If lPltFreezeFlag <> Value Then
                lPltFreezeFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreMainID() As Integer
        Get
            InPreMainID = lInPreMainID
        End Get
        Set(ByVal Value As Integer)
            If lInPreMainID <> Value Then
                lInPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletDtlID() As Integer
        Get
            PalletDtlID = lPalletDtlID
        End Get
        Set(ByVal Value As Integer)
            lPalletDtlID = Value
        End Set
    End Property

    ''' <summary>
    ''' A negative key falls back to the current PalletID. On any failure ClearData wipes the
    ''' object, so earlier state is lost.
    ''' </summary>
    Public Function LoadFromDB(ByVal lKey As Integer) As Boolean
        '---通过主键装载数据
        On Error GoTo L1

        ' The key falls back to PalletID, which is -1 on a fresh object. LoadFromDB(-1) on a fresh
        ' object therefore returns at the next line without reaching ClearData.
        If lKey < 0 Then lKey = lPalletID
        If lKey < 0 Then Return False

        LoadFromDB = False
        ' Without a connection the message is set and control goes to L1. There the object is
        ' reset, and the text for the current Err is appended after the message.
        If G_objService.DB_IsConnect() Then
            ' The key is stored only after LoadDataFromDB succeeds. A row that is not found goes
            ' to L1, where ClearData puts PalletID back to -1 along with every other field.
            If Me.LoadDataFromDB(lKey) Then
                lPalletID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Status becomes EXIST only after a successful load, so later setters switch it to MODIFY.
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_EXIST
        Exit Function
L1:
        ' ClearData also sets status NEW. A failed reload of an EXIST object turns it into a NEW
        ' one, so a later SaveToDB inserts a fresh row instead of updating.
        ClearData(False)
        strErrorMsg += ErrorToString()
        LoadFromDB = False
    End Function

    Public Function LoadFromDBByBarCode(ByVal strBarCode As String) As Boolean
        '---通过托盘条码装载数据
        Dim _Rec As ADODB.Recordset

        ' A Nothing barcode raises here, because this function has no error handler. An empty one
        ' returns False with a message before any query runs.
        If strBarCode.Length = 0 Then
            strErrorMsg = "托盘条码不能为空!"
            Return False
        End If

        ' The same barcode can exist on several pallets, for example when a move copies the old
        ' barcode onto a new pallet. Sorting by PalletID descending makes the newest one win.
        _Rec = G_objService.DB_ExecSelectSQL("Select PalletID From WMSPallet Where PalletBarCode='" & G_objService.SB_FormatSQLString(strBarCode) & "' Order By PalletID DESC", False)
        ' Only the first row of the descending list is used. When nothing matches, this object is
        ' left unchanged, unlike a failed LoadFromDB, which clears it.
        If Not _Rec.EOF Then
            Return LoadFromDB(CInt(G_objService.SB_MyVal(_Rec.Fields("PalletID").Value)))
        Else
            strErrorMsg = "未找到托盘条码为" & strBarCode & "的托盘!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' The result is a NEW object holding the record's data, so that the next SaveToDB inserts a
    ''' copy. When the record is already loaded it is not read again; on both paths PalletID
    ''' becomes -1.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lPalletID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf (lKey = lPalletID And lObjStatus = SysConst.SysObjStatusConstants.OBJ_EXIST) Then
            ' This branch is taken only when the key is this object's own row and the status is
            ' EXIST. A MODIFY object with the same key goes to the reload below instead, so its
            ' unsaved edits are replaced by the stored values before the copy is made.
            lPalletID = -1
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        Else
            ' A failed load leaves the object cleared by LoadFromDB, so CopyFromDB's False also
            ' means the earlier fields are gone.
            If LoadFromDB(lKey) Then
                lPalletID = -1
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' NEW inserts and takes the returned identity as PalletID. MODIFY updates. EXIST saves nothing
    ''' and still returns True.
    ''' </summary>
    Public Function SaveToDB(Optional ByVal lType As Integer = -1) As Boolean
        Dim strSQL As String
        On Error GoTo L1

        If G_objService.DB_IsConnect() Then
            ' Only the three statuses below are handled. OBJ_DELETE, or any other value set
            ' through ObjStatus, goes to Case Else and fails with a message.
            Select Case CType(lObjStatus, SysConst.SysObjStatusConstants)
                Case SysConst.SysObjStatusConstants.OBJ_NEW
                    ' ChangeDate is stamped only on insert. Updates keep whatever the caller set.
                    dtChangeDate = Now()
                    ' The flow code is filled in before GetInsertSQL builds the statement, so a
                    ' generated code is stored with the new row.
                    Call SubSetFlowNo()
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new identity. A value of 0 or
                    ' below counts as failure and the status stays NEW, so calling SaveToDB again
                    ' attempts another insert.
                    lPalletID = G_objService.DB_GetInsertID(strSQL, False)
                    If lPalletID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.OBJ_EXIST
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                ' After a successful update the status goes back to EXIST, so calling SaveToDB
                ' again without further changes writes nothing.
                Case SysConst.SysObjStatusConstants.OBJ_MODIFY
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.OBJ_EXIST
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.OBJ_EXIST
                    SaveToDB = True

                ' Reached, for example, after ObjStatus has been set to OBJ_DELETE by a caller.
                ' Nothing is written and False is returned.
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
        ' Errors raised inside the database calls also land here through On Error. Their text is
        ' appended after any message set above, and the status is left as it was.
        strErrorMsg += ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' The steps run in order. Load first, because the location and log fields come from the loaded
    ''' row. Then check, delete details, delete the pallet row, release the location, write the log,
    ''' and only then clear the object.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        Dim _Rec As ADODB.Recordset

        Dim _TemOldLocation As Integer

        _TemOldLocation = -1
        On Error GoTo L1

        ' Falls back to PalletID as LoadFromDB does. On a fresh object, a call without an argument
        ' stops here with a message and touches nothing.
        If lKey < 0 Then lKey = lPalletID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect() Then
            ' Loading through Me replaces this object's fields with the row being deleted. A
            ' failed load has already cleared the object before this message is set.
            If Not Me.LoadFromDB(lKey) Then
                strErrorMsg = "装载WMSPallet错误!"
                Exit Function
            End If

            ' Any detail of a confirmed inbound, or with shipped or allocated quantity, stops the
            ' delete here, before any detail or pallet row is removed. The loaded fields stay in
            ' the object.
            If Not SubCheckDelete(lKey) Then
                Exit Function
            End If

            ' Details are removed one at a time through WMSPalletDtl.Delete, so each goes through
            ' that class's own delete logic. If one fails, the details already deleted stay
            ' deleted and the pallet row remains.
            Dim _PalletDtl As New WMSPalletDtl
            _PalletDtl.SetService(G_objService)
            _Rec = G_objService.DB_ExecSelectSQL("Select PalletDtlID From WMSPalletDtl Where PalletID=" & lKey, False)
            Do While Not _Rec.EOF
                If Not _PalletDtl.Delete(_Rec.Fields("PalletDtlID").Value) Then
                    strErrorMsg = "删除PalletDtl错误!" & _PalletDtl.ErrorMessage
                    Exit Function
                End If
                _Rec.MoveNext()
            Loop

            strSQL = "Delete From WMSPallet Where PalletID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The row is gone, so the object becomes NEW at once. The location release and the
                ' log below still read the loaded fields.
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
                Delete = True

                ' The location was read by the load above. A pallet never shelved has none to
                ' release.
                If strLocationNo.Length > 0 Then
                    Dim _MTLocation As New MTLocation
                    _MTLocation.SetService(G_objService)

                    ' The location read by the load is released with mode 5. The move methods in
                    ' this class pass 10 to the same call.
                    _MTLocation.MakeLocationRelease(strLocationNo, 5)
                End If

                '----生成Log
                Call SubMakeLogDelete()
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If


        ' Only the success path reaches ClearData. The early exits above and the jump to L1 after
        ' a failed DELETE keep the loaded fields in the object.
        ClearData(False)
        Exit Function
L1:
        strErrorMsg += ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Fills fields only. LoadFromDB sets the ID and status.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim _Rec As ADODB.Recordset
        On Error GoTo L0

        ' Select * means every column named below must exist in WMSPallet. An absent column raises
        ' at its Fields lookup and is handled at L0, where the recordset is closed.
        _Rec = G_objService.DB_ExecSelectSQL("Select * From WMSPallet Where PalletID = " & lKey, False)

        If _Rec.EOF Then
            LoadDataFromDB = False
            _Rec.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        ' Fields are assigned directly rather than through the properties, so loading never calls
        ' ChangeObjStatus or marks anything modified.
        strPalletCode = G_objService.SB_MyTrim(_Rec.Fields("PalletCode").Value)
        strPalletBarCode = G_objService.SB_MyTrim(_Rec.Fields("PalletBarCode").Value)
        strLocationNo = G_objService.SB_MyTrim(_Rec.Fields("LocationNo").Value)
        lInMainID = G_objService.SB_MyVal(_Rec.Fields("InMainID").Value)
        lInPreMainID = G_objService.SB_MyVal(_Rec.Fields("InPreMainID").Value)
        lClearFlag = G_objService.SB_MyVal(_Rec.Fields("ClearFlag").Value)
        dtClearDate = G_objService.DB_MyDate(_Rec.Fields("ClearDate").Value)
        strClearPersonNo = G_objService.SB_MyTrim(_Rec.Fields("ClearPersonNo").Value)
        strPalletFlowCode = G_objService.SB_MyTrim(_Rec.Fields("PalletFlowCode").Value)
        lUseCount = G_objService.SB_MyVal(_Rec.Fields("UseCount").Value)
        lAddType = G_objService.SB_MyVal(_Rec.Fields("AddType").Value)
        cPalletPkgQty = G_objService.SB_MyVal(_Rec.Fields("PalletPkgQty").Value)
        cPalletPcsQty = G_objService.SB_MyVal(_Rec.Fields("PalletPcsQty").Value)
        strPalletCargoNos = G_objService.SB_MyTrim(_Rec.Fields("PalletCargoNos").Value)
        lOverFlag = G_objService.SB_MyVal(_Rec.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(_Rec.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(_Rec.Fields("OverPersonNo").Value)
        strPalletCargoNames = G_objService.SB_MyTrim(_Rec.Fields("PalletCargoNames").Value)
        cOutPcsQty = G_objService.SB_MyVal(_Rec.Fields("OutPcsQty").Value)
        cOutPkgQty = G_objService.SB_MyVal(_Rec.Fields("OutPkgQty").Value)
        lPltLockType = G_objService.SB_MyVal(_Rec.Fields("PltLockType").Value)
        dtPltLockDate = G_objService.DB_MyDate(_Rec.Fields("PltLockDate").Value)
        dtChangeDate = G_objService.DB_MyDate(_Rec.Fields("ChangeDate").Value)
        strPltLockPersonNo = G_objService.SB_MyTrim(_Rec.Fields("PltLockPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(_Rec.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(_Rec.Fields("MakingPersonNo").Value)
        lCheckFlag = G_objService.SB_MyVal(_Rec.Fields("CheckFlag").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(_Rec.Fields("CheckPersonNo").Value)
        dtCheckDate = G_objService.DB_MyDate(_Rec.Fields("CheckDate").Value)
        strUpLCPersonNo = G_objService.SB_MyTrim(_Rec.Fields("UpLCPersonNo").Value)
        dtUpLCDate = G_objService.DB_MyDate(_Rec.Fields("UpLCDate").Value)
        cPalletWTQty = G_objService.SB_MyVal(_Rec.Fields("PalletWTQty").Value)
        cPalletVolQty = G_objService.SB_MyVal(_Rec.Fields("PalletVolQty").Value)
        cPalletOwnWTQty = G_objService.SB_MyVal(_Rec.Fields("PalletOwnWTQty").Value)
        lPltFreezeFlag = G_objService.SB_MyVal(_Rec.Fields("PltFreezeFlag").Value)
        _Rec.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The close is guarded because the error may come from the select itself, before _Rec has
        ' been assigned or opened.
        If Not _Rec Is Nothing AndAlso _Rec.State = ADODB.ObjectStateEnum.adStateOpen Then _Rec.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Every column is written, so this list must stay in step with GetInsertSQL and
    ''' LoadDataFromDB. Dates are written as yyyy-MM-dd HH:mm:ss.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update WMSPallet Set "
        strSQL = strSQL & "PalletCode='" & G_objService.SB_FormatSQLString(strPalletCode) & "',"
        strSQL = strSQL & "PalletBarCode='" & G_objService.SB_FormatSQLString(strPalletBarCode) & "',"
        strSQL = strSQL & "LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & "InMainID=" & lInMainID & ","
        strSQL = strSQL & "ClearFlag=" & lClearFlag & ","
        strSQL = strSQL & "ClearDate='" & Format(dtClearDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ClearPersonNo='" & G_objService.SB_FormatSQLString(strClearPersonNo) & "',"
        strSQL = strSQL & "PalletFlowCode='" & G_objService.SB_FormatSQLString(strPalletFlowCode) & "',"
        strSQL = strSQL & "UseCount=" & lUseCount & ","
        strSQL = strSQL & "AddType=" & lAddType & ","
        strSQL = strSQL & "PalletPkgQty=" & cPalletPkgQty & ","
        strSQL = strSQL & "PalletPcsQty=" & cPalletPcsQty & ","
        strSQL = strSQL & "PalletCargoNos='" & G_objService.SB_FormatSQLString(strPalletCargoNos) & "',"
        strSQL = strSQL & "OverFlag=" & lOverFlag & ","
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "PalletCargoNames='" & G_objService.SB_FormatSQLString(strPalletCargoNames) & "',"
        strSQL = strSQL & "OutPcsQty=" & cOutPcsQty & ","
        strSQL = strSQL & "OutPkgQty=" & cOutPkgQty & ","
        strSQL = strSQL & "PltLockType=" & lPltLockType & ","
        strSQL = strSQL & "PltLockDate='" & Format(dtPltLockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ChangeDate='" & Format(dtChangeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PltLockPersonNo='" & G_objService.SB_FormatSQLString(strPltLockPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "CheckFlag=" & lCheckFlag & ","
        strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "UpLCPersonNo='" & G_objService.SB_FormatSQLString(strUpLCPersonNo) & "',"
        strSQL = strSQL & "UpLCDate='" & Format(dtUpLCDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PalletWTQty=" & cPalletWTQty & ","
        strSQL = strSQL & "PalletVolQty=" & cPalletVolQty & ","
        strSQL = strSQL & "PalletOwnWTQty=" & cPalletOwnWTQty & ","
        strSQL = strSQL & "PltFreezeFlag=" & lPltFreezeFlag & ","
        strSQL = strSQL & "InPreMainID=" & lInPreMainID & ""
        ' The WHERE key is lPalletID. An object whose ID is -1 builds an UPDATE that matches no
        ' row.
        strSQL = strSQL & " Where PalletID=" & lPalletID

        GetUpdateSQL = strSQL
    End Function

    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the value list must stay in the same order. PalletID appears in
        ' neither, so the database assigns it and SaveToDB reads it back through DB_GetInsertID.
        strSQL = "Insert Into WMSPallet ("
        strSQL = strSQL & "PalletCode,"
        strSQL = strSQL & "PalletBarCode,"
        strSQL = strSQL & "LocationNo,"
        strSQL = strSQL & "InMainID,"
        strSQL = strSQL & "ClearFlag,"
        strSQL = strSQL & "ClearDate,"
        strSQL = strSQL & "ClearPersonNo,"
        strSQL = strSQL & "PalletFlowCode,"
        strSQL = strSQL & "UseCount,"
        strSQL = strSQL & "AddType,"
        strSQL = strSQL & "PalletPkgQty,"
        strSQL = strSQL & "PalletPcsQty,"
        strSQL = strSQL & "PalletCargoNos,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "PalletCargoNames,"
        strSQL = strSQL & "OutPcsQty,"
        strSQL = strSQL & "OutPkgQty,"
        strSQL = strSQL & "PltLockType,"
        strSQL = strSQL & "PltLockDate,"
        strSQL = strSQL & "ChangeDate,"
        strSQL = strSQL & "PltLockPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "CheckFlag,"
        strSQL = strSQL & "CheckPersonNo,"
        strSQL = strSQL & "CheckDate,"
        strSQL = strSQL & "UpLCPersonNo,"
        strSQL = strSQL & "UpLCDate,"
        strSQL = strSQL & "PalletWTQty,"
        strSQL = strSQL & "PalletVolQty,"
        strSQL = strSQL & "PalletOwnWTQty,"
        strSQL = strSQL & "PltFreezeFlag,"
        strSQL = strSQL & "InPreMainID"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & lInMainID & ","
        strSQL = strSQL & lClearFlag & ","
        strSQL = strSQL & "'" & Format(dtClearDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClearPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletFlowCode) & "',"
        strSQL = strSQL & lUseCount & ","
        strSQL = strSQL & lAddType & ","
        strSQL = strSQL & cPalletPkgQty & ","
        strSQL = strSQL & cPalletPcsQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletCargoNos) & "',"
        strSQL = strSQL & lOverFlag & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletCargoNames) & "',"
        strSQL = strSQL & cOutPcsQty & ","
        strSQL = strSQL & cOutPkgQty & ","
        strSQL = strSQL & lPltLockType & ","
        strSQL = strSQL & "'" & Format(dtPltLockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtChangeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPltLockPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & lCheckFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUpLCPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtUpLCDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cPalletWTQty & ","
        strSQL = strSQL & cPalletVolQty & ","
        strSQL = strSQL & cPalletOwnWTQty & ","
        strSQL = strSQL & lPltFreezeFlag & ","
        strSQL = strSQL & lInPreMainID & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' IDs reset to -1 and dates to 1900-01-01, the value used throughout for "no date".
    ''' PalletDtlID is not reset.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
        lPalletID = -1
        strPalletCode = ""
        strPalletBarCode = ""
        strLocationNo = ""
        ' -1 marks "no inbound", as it does for InPreMainID further down. Flags and quantities
        ' reset to 0 and strings to empty.
        lInMainID = -1
        lClearFlag = 0
        dtClearDate = CDate("1900-01-01")
        strClearPersonNo = ""
        strPalletFlowCode = ""
        lUseCount = 0
        lAddType = 0
        cPalletPkgQty = 0
        cPalletPcsQty = 0
        strPalletCargoNos = ""
        lOverFlag = 0
        dtOverDate = CDate("1900-01-01")
        strOverPersonNo = ""
        strPalletCargoNames = ""
        cOutPcsQty = 0
        cOutPkgQty = 0
        lPltLockType = 0
        dtPltLockDate = CDate("1900-01-01")
        dtChangeDate = CDate("1900-01-01")
        strPltLockPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        lCheckFlag = 0
        strCheckPersonNo = ""
        dtCheckDate = CDate("1900-01-01")
        strUpLCPersonNo = ""
        dtUpLCDate = CDate("1900-01-01")
        cPalletWTQty = 0
        cPalletVolQty = 0
        cPalletOwnWTQty = 0
        lPltFreezeFlag = 0
        lInPreMainID = -1
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only an EXIST object becomes MODIFY. A NEW object stays NEW, so it is still inserted.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.OBJ_NEW
            Case SysConst.SysObjStatusConstants.OBJ_MODIFY
            Case SysConst.SysObjStatusConstants.OBJ_EXIST
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_MODIFY
            ' A DELETE object stays DELETE, and SaveToDB then refuses it in Case Else.
            Case SysConst.SysObjStatusConstants.OBJ_DELETE
        End Select
    End Sub

    ''' <summary>
    ''' A flow code is generated only when none is set, so a preset code is kept.
    ''' </summary>
    Private Sub SubSetFlowNo()
        ' Only SaveToDB's NEW branch calls this, so an updated pallet keeps the code it was
        ' inserted with. 1005 is passed through to FL_GenerateFlowNo unchanged.
        If strPalletFlowCode.Length = 0 Then
            strPalletFlowCode = G_objService.FL_GenerateFlowNo(1005, "")
        End If
    End Sub

    ''' <summary>
    ''' Decides whether strNo can take another pallet at insert time according to the location's
    ''' three mix flags. It returns False with a message on the first rule that fails. The counts
    ''' cover only open pallets (OverFlag 0) already at the location.
    ''' </summary>
    Public Function SubCheckLocationNoInsert(ByVal strNo As String) As Boolean
        Dim _MTLoc As New MTLocation
        Dim _Rec As ADODB.Recordset, _RecItemNo As ADODB.Recordset, _RecOrder As ADODB.Recordset
        _MTLoc.SetService(G_objService)
        '库位是否可混托
        If _MTLoc.LoadFromDB(strNo) Then
            If _MTLoc.MixPalletFlag = 0 Then '不可混托
                ' This insert-time check treats any pallet with OverFlag 0 at the location as
                ' occupying it, whatever quantity is left. SubCheckLocation filters by remaining
                ' quantity instead.
                _Rec = G_objService.DB_ExecSelectSQL("Select  distinct  WMSPallet.LocationNo,InMainID from WMSPallet Where WMSPallet.OverFlag=0 and WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strNo) & "' ", False)
                If Not _Rec.EOF Then
                    strErrorMsg = "所填库位不允许重复装托"
                    Return False
                End If
            End If
            If _MTLoc.MixCargoFlag = 0 Then
                ' Only goods already at the location are examined, not the goods about to be
                ' added. A location holding one cargo/code/style combination passes here whatever
                ' is being added.
                _RecItemNo = G_objService.DB_ExecSelectSQL("Select distinct InItemCargoNo,InItemCodeNo,InItemStyleNo  from WMSPalletDtl,WMSPallet,WMSInItem Where WMSPallet.PalletID=WMSPalletDtl.PalletID and WMSInItem.InItemID=WMSPalletDtl.InItemID  and  WMSPallet.OverFlag=0   and  WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strNo) & "' ", False)
                If Not _RecItemNo.EOF Then
                    ' More than one distinct cargo/code/style combination means the location
                    ' already holds mixed goods.
                    If _RecItemNo.RecordCount > 1 Then
                        strErrorMsg = "所填库位不允许混储"
                        Return False
                    End If
                End If
            End If
            If _MTLoc.MixOrderFlag = 0 Then '不可混批
                ' The same rule for customers: the check fails only when more than one distinct
                ' CustomerCode is already on open pallets at the location.
                _RecOrder = G_objService.DB_ExecSelectSQL("Select distinct CustomerCode  from WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain Where WMSPallet.PalletID=WMSPalletDtl.PalletID and WMSInItem.InItemID=WMSPalletDtl.InItemID and WMSInItem.InMainID=WMSInMain.InMainID   and  WMSPallet.OverFlag=0   and  WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strNo) & "' ", False)
                If Not _RecOrder.EOF Then
                    If _RecOrder.RecordCount > 1 Then
                        strErrorMsg = "所填库位不允许混批"
                        Return False
                    End If
                End If
            End If
        End If
        ' Reached when MTLocation cannot load strNo, in which case no rule applies, or when every
        ' enabled check passes.
        Return True
    End Function

    ''' <summary>
    ''' The ByRef strErrorMsg parameter shadows the field. Messages set here reach the caller's
    ''' argument, not ErrorMessage.
    ''' </summary>
    Public Function SubCheckLocation(ByVal strNo As String, Optional ByRef strErrorMsg As String = "") As Boolean
        ' A separate WMSPallet loads this object's own PalletID, so the pallet's current location
        ' can be compared without touching this object's fields.
        Dim _MTLoc As New MTLocation, _WMSPallet As New WMSPallet
        Dim _Rec As ADODB.Recordset, _RecItemNo As ADODB.Recordset, _RecOrder As ADODB.Recordset

        _MTLoc.SetService(G_objService)
        _WMSPallet.SetService(G_objService)
        '库位是否可混托
        If _WMSPallet.LoadFromDB(lPalletID) Then
            If _MTLoc.LoadFromDB(strNo) Then
                If _MTLoc.MixPalletFlag = 0 Then '不可混托
                    If _WMSPallet.LocationNo <> strNo Then
                        ' Only stock still on hand counts here (PalletInCount minus OutPcsQty
                        ' above 0). Any such row at the target location blocks the move, unless
                        ' the pallet already sits at that location.
                        _Rec = G_objService.DB_ExecSelectSQL("Select  distinct  WMSPallet.LocationNo,InMainID from WMSPallet,WMSPalletDtl Where wmspallet.PalletID=wmspalletdtl.PalletID and PalletInCount-wmspalletdtl.OutPcsQty>0 and WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strNo) & "' ", False)
                        If Not _Rec.EOF Then
                            If _Rec.RecordCount >= 1 Then
                                strErrorMsg = "所填库位不允许重复装托"
                                Return False
                            End If
                        End If
                    End If
                End If
                If _MTLoc.MixCargoFlag = 0 Then
                    If _WMSPallet.LocationNo <> strNo Then
                        _RecItemNo = G_objService.DB_ExecSelectSQL("Select distinct InItemCargoNo,InItemCodeNo,InItemStyleNo from WMSPalletDtl,WMSPallet,WMSInItem Where WMSPallet.PalletID=WMSPalletDtl.PalletID and WMSInItem.InItemID=WMSPalletDtl.InItemID  and  PalletInCount-WMSPalletDtl.OutPcsQty>0  and  WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strNo) & "' ", False)
                        If Not _RecItemNo.EOF Then
                            ' Unlike SubCheckLocationNoInsert, a single existing combination
                            ' already fails here. A non-mixing location must hold no remaining
                            ' stock at all for a different pallet to move in.
                            If _RecItemNo.RecordCount >= 1 Then
                                strErrorMsg = "所填库位不允许混储"
                                Return False
                            End If
                        End If
                    End If
                End If

                If _MTLoc.MixOrderFlag = 0 Then '不可混批
                    If _WMSPallet.LocationNo <> strNo Then
                        ' Likewise, any customer with remaining stock at a non-batch-mixing
                        ' location blocks the move, even when it is the same customer as the
                        ' moving goods.
                        _RecOrder = G_objService.DB_ExecSelectSQL("Select distinct CustomerCode  from WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain Where WMSPallet.PalletID=WMSPalletDtl.PalletID and WMSInItem.InItemID=WMSPalletDtl.InItemID and WMSInItem.InMainID=WMSInMain.InMainID and PalletInCount-WMSPalletDtl.OutPcsQty>0 and  WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strNo) & "' ", False)
                        If Not _RecOrder.EOF Then
                            If _RecOrder.RecordCount >= 1 Then
                                strErrorMsg = "所填库位不允许混批"
                                Return False
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Also reached when this object's PalletID does not load or the location is unknown. In
        ' those cases no rule is checked and the move is allowed.
        Return True
    End Function

    ''' <summary>
    ''' Moves pallet lMyPalletID to strNewLocationNo along one of four paths. Which path is taken
    ''' depends on whether strNewPalletBarCode names an existing confirmed pallet and whether any
    ''' detail has shipped: relabel in place, split onto a new pallet, merge by repointing rows, or
    ''' split onto the existing pallet. Every path ends with location occupancy, release and a log
    ''' entry.
    ''' </summary>
    Public Function MakeMovePallet(ByVal lMyPalletID As Integer, ByVal strNewLocationNo As String, _
                                    ByVal strNewPalletBarCode As String, ByVal strLogNote As String, _
                                    Optional ByVal strMakingPersonNo As String = "") As Boolean
        Dim strOldLocationNo As String

        ' The target location is checked before anything is loaded or changed.
        If Not SubIsCanMoveToLocation(G_objService, strNewLocationNo, strErrorMsg, lMyPalletID) Then
            Return False
        End If

        ' Parameter 110 supplies the person for the log when none is given. The new pallet's
        ' MakingPersonNo below comes from parameter 101 instead.
        If strMakingPersonNo = "" Then strMakingPersonNo = G_objService.LG_GetParaStr(110)

        Dim _WMSPallet As New WMSPallet
        _WMSPallet.SetService(G_objService)
        ' The pallet is loaded into a separate instance, so this object's own fields are not
        ' changed by the move. Only PalletDtlID is set on it by the split paths.
        If Not _WMSPallet.LoadFromDB(lMyPalletID) Then
            strErrorMsg = _WMSPallet.ErrorMessage
            Return False
        End If

        Dim _RecConfirmFlag As ADODB.Recordset
        ' Moves are refused while the pallet's inbound is unconfirmed (ConfirmFlag below 1). With
        ' no matching inbound row, the check passes.
        _RecConfirmFlag = G_objService.DB_ExecSelectSQL("Select WMSInMain.ConfirmFlag From WMSInMain Where WMSInMain.InMainID=" & _WMSPallet.InMainID, False)
        If Not _RecConfirmFlag.EOF Then
            If G_objService.SB_MyVal(_RecConfirmFlag.Fields("ConfirmFlag").Value) < 1 Then
                strErrorMsg = "入库未完成，不可操作！"
                Return False
            End If
        End If

        strOldLocationNo = _WMSPallet.LocationNo


        If _WMSPallet.LocationNo = strNewLocationNo Then
            strErrorMsg = "目标库位和当前库位不能相同，不可移位!"
            Return False
        End If

        ' Allocation and freeze are checked across the whole pallet here. MakeMovePalletDtl checks
        ' only the single detail being moved.
        If SubIsAllocatePallet(G_objService, lMyPalletID) Then
            strErrorMsg = "此托盘下有已配货未出库货物，不可移位!"
            Return False
        End If

        If SubIsFreezePallet(G_objService, lMyPalletID) Then
            strErrorMsg = "此托盘下有已冻结货物，不可移位!"
            Return False
        End If

        Dim _Loc As New MTLocation
        _Loc.SetService(G_objService)

        Dim _Rec As ADODB.Recordset, strSQL As String
        ' Only details with stock left (PalletInCount minus OutPcsQty above 0) are selected. In
        ' the split paths, fully shipped details therefore stay on the old pallet.
        strSQL = "Select PalletDtlID,PalletInCount,WMSPalletDtl.OutPcsQty,WMSInItem.InItemBarCodeQty " _
                  & "From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And (WMSPalletDtl.PalletID=" & lMyPalletID _
                  & ") And ((WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0)"
        _Rec = New ADODB.Recordset
        ' A static, read-only cursor is needed because the rows are walked twice: once to detect
        ' outbound history, then again after MoveFirst to split each detail.
        G_objService.DB_GetRecordSet(_Rec, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        ' A pallet with no details, or with every detail fully shipped, has nothing to move and
        ' fails here.
        If _Rec.EOF Then
            strErrorMsg = "此托盘下没可移货物，请检查!"
            Return False
        End If

        '----判断是否有出过货
        Dim bHasOut As Boolean, lNewPalletID As Integer
        bHasOut = False
        Do While Not _Rec.EOF
            ' One detail with any shipped quantity is enough to choose a split path. For example,
            ' details with OutPcsQty 0 and 3 give bHasOut True.
            If G_objService.SB_MyVal(_Rec.Fields("OutPcsQty").Value) > 0 Then
                bHasOut = True
            End If
            _Rec.MoveNext()
        Loop

        ' -1 means "no existing target pallet". It stays -1 when no barcode is given or when the
        ' barcode matches no pallet joined to an inbound.
        lNewPalletID = -1
        Dim _RecNewPallet As New ADODB.Recordset
        If strNewPalletBarCode.Length > 0 Then
            ' The join with WMSInMain means a target pallet without an inbound row is not found. A
            ' new pallet is then used instead.
            _RecNewPallet = G_objService.DB_ExecSelectSQL("Select PalletID,WMSInMain.ConfirmFlag From WMSPallet,WMSInMain Where WMSPallet.InMainID=WMSInMain.InMainID And PalletBarCode='" & G_objService.SB_FormatSQLString(strNewPalletBarCode) & "'", False)
            If Not _RecNewPallet.EOF Then
                ' Only the first matching pallet is used when several share the barcode.
                lNewPalletID = CInt(G_objService.SB_MyVal(_RecNewPallet.Fields("PalletID").Value))
                If G_objService.SB_MyVal(_RecNewPallet.Fields("ConfirmFlag").Value) < 1 Then
                    strErrorMsg = "目标托盘对应入库未完成，不可操作！"
                    Return False
                End If
            End If
        End If

        If lNewPalletID < 1 Then
            ' A pallet with no outbound history is simply relabelled to the new location. Once
            ' goods have gone out, the remaining stock is split onto a new pallet instead, so the
            ' old pallet keeps its outbound records.
            If Not bHasOut Then
                ' The pallet row keeps its ID, details and serial rows. Only its location,
                ' ChangeDate and PltFreezeFlag change, and GetDate() is evaluated by the SQL
                ' Server database.
                strSQL = "Update WMSPallet Set ChangeDate=GetDate(),PltFreezeFlag=" & 12 & ",LocationNo='" & G_objService.SB_FormatSQLString(strNewLocationNo) & "' Where PalletID=" & lMyPalletID
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    ' The new location is occupied before the old one is released.
                    _Loc.MakeLocationOccupy(strNewLocationNo, 10, lMyPalletID)
                    _Loc.MakeLocationRelease(_WMSPallet.LocationNo, 10)

                    Dim strLog As String
                    strLog = "整托移位(直接更改为目标库位)，原因：" & strLogNote & "　　新库位：" & strNewLocationNo & "  原库位：" & strOldLocationNo & "  PalletID：" & lMyPalletID
                    ' The old and new locations go to the log both inside the text and as separate
                    ' arguments.
                    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_MovePallet, strLog, -1, -1, _WMSPallet.InMainID, -1, -1, lMyPalletID, -1, -1, -1, -1, -1, strOldLocationNo, strNewLocationNo, strMakingPersonNo)
                    Return True
                End If
            Else
                ' The new pallet receives only its location, inbound, dates, flag and barcode
                ' here. Its quantities and cargo lists are filled by CheckTotal after the details
                ' have been split onto it.
                Dim _NewPallet As New WMSPallet
                Dim strLog As String, lNewPalletDtlID As Integer
                _NewPallet.SetService(G_objService)
                If strNewPalletBarCode.Length = 0 Then
                    _NewPallet.PalletBarCode = _WMSPallet.PalletBarCode
                Else
                    _NewPallet.PalletBarCode = strNewPalletBarCode
                End If
                _NewPallet.LocationNo = strNewLocationNo
                _NewPallet.InMainID = _WMSPallet.InMainID
                _NewPallet.ChangeDate = Now()
                _NewPallet.PltFreezeFlag = 12
                _NewPallet.MakingDate = Now()
                _NewPallet.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ' Inserting first gives _NewPallet its PalletID, which each split call below needs
                ' as the target. If the insert fails, control reaches the final Return False.
                If _NewPallet.SaveToDB(-1) Then
                    If strNewPalletBarCode.Length = 0 Then
                        ' With no new barcode given, the new pallet took the old barcode. The old
                        ' pallet gets "-X" appended so that a barcode lookup no longer matches it.
                        strSQL = "Update WMSPallet Set ChangeDate=GetDate(),PltFreezeFlag=" & 12 & ",PalletBarCode=RTrim(PalletBarCode)+'-X' Where PalletID=" & _WMSPallet.PalletID
                    Else
                        strSQL = "Update WMSPallet Set ChangeDate=GetDate(),PltFreezeFlag=" & 12 & " Where PalletID=" & _WMSPallet.PalletID
                    End If
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                    ' The bHasOut loop left the cursor at EOF, so it must be rewound before
                    ' splitting.
                    _Rec.MoveFirst()
                    Do While Not _Rec.EOF
                        ' A quantity of -1 makes the split take everything still on the detail
                        ' (PalletInCount minus OutPcsQty).
                        lNewPalletDtlID = SubPalletDtlSeperateWithoutItemDtl(_NewPallet.PalletID, _Rec.Fields("PalletDtlID").Value, -1)
                        ' Each pass overwrites PalletDtlID, so after the loop it holds the detail
                        ' created for the last source row.
                        Me.lPalletDtlID = lNewPalletDtlID
                        ' A failed split returns at once. Details split in earlier passes stay on
                        ' the new pallet, and the location and total updates below do not run.
                        If lNewPalletDtlID < 1 Then
                            Return False
                        End If
                        ' Serial rows are moved only for items with barcodes, and only those still
                        ' holding stock on that source detail.
                        If G_objService.SB_MyVal(_Rec.Fields("InItemBarCodeQty").Value) > 0 Then
                            Call SubMoveItemDtl(G_objService, lNewPalletDtlID, _NewPallet.PalletID, " And (DtlQty-DtlOutQty)>0 And WMSInItemDtl.PalletDtlID=" & _Rec.Fields("PalletDtlID").Value)
                        End If
                        _Rec.MoveNext()
                    Loop
                    ' Occupancy goes to the new pallet. The old location is released even though
                    ' the old pallet row still holds it in LocationNo, because the split paths do
                    ' not change that column.
                    _Loc.MakeLocationOccupy(strNewLocationNo, 10, _NewPallet.PalletID)
                    _Loc.MakeLocationRelease(_WMSPallet.LocationNo, 10)
                    ' Both pallets' totals are recomputed. The old pallet gets OverFlag 1 when
                    ' nothing is left on it.
                    _WMSPallet.CheckTotal(lMyPalletID)
                    _WMSPallet.CheckTotal(_NewPallet.PalletID)

                    strLog = "整托移位(拆分托盘)，原因：" & strLogNote & "　　新库位：" & strNewLocationNo & "  原库位：" & strOldLocationNo & "  PalletID：" & lMyPalletID
                    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_MovePallet, strLog, -1, -1, _WMSPallet.InMainID, -1, -1, lMyPalletID, -1, -1, -1, -1, -1, strOldLocationNo, strNewLocationNo, strMakingPersonNo)
                    Return True
                End If
            End If
        Else
            ' The target pallet exists and nothing has shipped, so no split is needed. All detail
            ' and serial rows move to lNewPalletID, and the moving pallet row is relocated in the
            ' same batch.
            If Not bHasOut Then
                ' These four statements go to the database as one batch separated by line breaks.
                ' The details and serial rows of the moving pallet are repointed to the target
                ' pallet.
                strSQL = "Update WMSPallet Set ChangeDate=GetDate(),PltFreezeFlag=" & 12 & ",LocationNo='" & G_objService.SB_FormatSQLString(strNewLocationNo) & "' Where PalletID=" & lMyPalletID & vbCrLf
                strSQL += "Update WMSPallet Set ChangeDate=GetDate(),PltFreezeFlag=" & 12 & " Where PalletID=" & lNewPalletID & vbCrLf
                strSQL += "Update WMSPalletDtl Set PalletID=" & lNewPalletID & " Where PalletID=" & lMyPalletID & vbCrLf
                strSQL += "Update WMSInItemDtl Set PalletID=" & lNewPalletID & " Where PalletID=" & lMyPalletID & vbCrLf

                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    _Loc.MakeLocationOccupy(strNewLocationNo, 10, lMyPalletID)
                    _Loc.MakeLocationRelease(_WMSPallet.LocationNo, 10)
                    ' The emptied source pallet has no details left, so CheckTotal sets its sums
                    ' to 0 and its OverFlag to 1. The target's totals grow by the repointed rows.
                    _WMSPallet.CheckTotal(lMyPalletID)
                    _WMSPallet.CheckTotal(lNewPalletID)

                    Dim strLog As String
                    strLog = "整托合并移位(未有出库过)，原因：" & strLogNote & "　　新库位：" & strNewLocationNo & "  原库位：" & strOldLocationNo & "  PalletID：" & lMyPalletID
                    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_MovePallet, strLog, -1, -1, _WMSPallet.InMainID, -1, -1, lMyPalletID, -1, -1, -1, -1, -1, strOldLocationNo, strNewLocationNo, strMakingPersonNo)
                    Return True
                End If
            Else
                ' Both pallets are stamped first. The remaining stock is then split detail by
                ' detail onto the existing target pallet.
                strSQL = "Update WMSPallet Set ChangeDate=GetDate(),PltFreezeFlag=" & 12 & " Where PalletID=" & lMyPalletID & vbCrLf
                strSQL += "Update WMSPallet Set ChangeDate=GetDate(),PltFreezeFlag=" & 12 & " Where PalletID=" & lNewPalletID & vbCrLf
                G_objService.DB_ExecUpdateSQL(strSQL, False)

                _Rec.MoveFirst()
                Dim lNewPalletDtlID As Integer
                Do While Not _Rec.EOF
                    ' The same per-detail split as the new-pallet path, but the target is the
                    ' existing pallet found by barcode. A failure returns at once, leaving earlier
                    ' splits in place.
                    lNewPalletDtlID = SubPalletDtlSeperateWithoutItemDtl(lNewPalletID, _Rec.Fields("PalletDtlID").Value, -1)
                    Me.lPalletDtlID = lNewPalletDtlID
                    If lNewPalletDtlID < 1 Then
                        Return False
                    End If
                    If G_objService.SB_MyVal(_Rec.Fields("InItemBarCodeQty").Value) > 0 Then
                        Call SubMoveItemDtl(G_objService, lNewPalletDtlID, lNewPalletID, " And (DtlQty-DtlOutQty)>0 And WMSInItemDtl.PalletDtlID=" & _Rec.Fields("PalletDtlID").Value)
                    End If
                    _Rec.MoveNext()
                Loop

                _Loc.MakeLocationOccupy(strNewLocationNo, 10, lNewPalletID)
                _Loc.MakeLocationRelease(_WMSPallet.LocationNo, 10)
                _WMSPallet.CheckTotal(lMyPalletID)
                _WMSPallet.CheckTotal(lNewPalletID)

                Dim strLog As String
                strLog = "整托移位(拆分托盘)，原因：" & strLogNote & "　　新库位：" & strNewLocationNo & "  原库位：" & strOldLocationNo & "  PalletID：" & lMyPalletID
                ' This path logs with Log_WMS_Pallet, while the other three paths use
                ' Log_WMS_MovePallet.
                G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLog, -1, -1, _WMSPallet.InMainID, -1, -1, lMyPalletID, -1, -1, -1, -1, -1, strOldLocationNo, strNewLocationNo, strMakingPersonNo)
                Return True
            End If

        End If

        ' Reached only when the relabel update, the new pallet's insert or the merge batch fails.
        ' The split-onto-existing path returns from inside its branch.
        Return False
    End Function

    ''' <summary>
    ''' The quantity is split off this detail, the split detail is discarded, and the InItem is
    ''' split into a new InItem with the new attributes. MakePallet then puts that quantity back on
    ''' the same pallet under the new InItem.
    ''' </summary>
    Public Function MakePalletDtlChange(ByVal lMyPalletDtlID As Integer, ByVal dQty As Single, ByVal strLogNote As String, _
                                        ByVal strNewCargoNo As String, ByVal strNewCodeNo As String, ByVal strNewStyleNo As String, _
                                        Optional ByVal strNewMathch1No As String = "", Optional ByVal strNewHSCode As String = "", _
                                        Optional ByVal lNewMathch1Type As Integer = 0) As Boolean

        Dim _WMSPalletDtl As WMSPalletDtl, _WMSPalletDtlTo As WMSPalletDtl, strSQL As String, lNewInItemID As Integer
        Dim _WMSPallet As WMSPallet, _WMSInItem As WMSInItem

        ' The quantity is checked first, before any object is loaded. Zero and negative values are
        ' both refused.
        If dQty <= 0 Then
            strErrorMsg = "更改件数错误!"
            Return False
        End If

        _WMSPalletDtl = New WMSPalletDtl
        _WMSPalletDtl.SetService(G_objService)
        _WMSInItem = New WMSInItem
        _WMSInItem.SetService(G_objService)

        If _WMSPalletDtl.LoadFromDB(lMyPalletDtlID) Then
            ' Any difference between allocated and shipped quantity blocks the change. For
            ' example, AllocateQty 10 with OutPcsQty 10 passes, and 10 with 4 fails.
            If _WMSPalletDtl.AllocateQty - _WMSPalletDtl.OutPcsQty <> 0 Then
                strErrorMsg = "此货物有已配货未出库货物，不可进行操作!"
                Return False
            End If

            If _WMSPalletDtl.FreezeFlag <> 0 Then
                strErrorMsg = "此货物已冻结，不可操作!"
                Return False
            End If

            If strNewCargoNo.Length = 0 Then
                strErrorMsg = "货物名称不能为空!"
                Return False
            End If

            ' Stock here is PalletInCount minus OutPcsQty. For example, 50 in and 20 out allow at
            ' most 30 to be changed.
            If _WMSPalletDtl.PalletInCount - _WMSPalletDtl.OutPcsQty < dQty Then
                strErrorMsg = "更改数量不能大于库存数量，不可操作!"
                Return False
            End If

            If Not _WMSInItem.LoadFromDB(_WMSPalletDtl.InItemID) Then
                strErrorMsg = "装载对应InItem错误，不可操作!"
                Return False
            End If

            ' An empty style number keeps the current style.
            If strNewStyleNo.Length = 0 Then strNewStyleNo = _WMSInItem.InItemStyleNo

            ' A request that changes none of the compared attributes is refused.
            If _WMSInItem.InItemCargoNo = strNewCargoNo And _WMSInItem.InItemCodeNo = strNewCodeNo _
                And _WMSInItem.InItemStyleNo = strNewStyleNo And _WMSInItem.InItemMatch1No = strNewMathch1No _
                And _WMSInItem.InItemMatch5No = strNewHSCode And _WMSInItem.InItemMatch1Type = lNewMathch1Type Then

                strErrorMsg = "没有发现更改内容，不可操作!"
                Return False

            End If

            _WMSPalletDtlTo = New WMSPalletDtl
            _WMSPalletDtlTo.SetService(G_objService)

            ' The final True is passed to MakePalletDtlSeperate in the same position that
            ' SubPalletDtlSeperate uses for bCheckItemDtl.
            If _WMSPalletDtl.MakePalletDtlSeperate(_WMSPalletDtl, _WMSPalletDtlTo, dQty, True) Then
                '---删除拆分生成的PalletDtl
                Call _WMSPalletDtlTo.Delete(_WMSPalletDtlTo.PalletDtlID)

                _WMSPallet = New WMSPallet
                _WMSPallet.SetService(G_objService)
                ' The new InItem gets the requested cargo, code, style, match and HS values, the
                ' source detail's status and the source InItem's production date. Between the
                ' delete above and the MakePallet call below, dQty sits on no detail, so a failure
                ' here leaves the source detail reduced.
                lNewInItemID = _WMSInItem.MakeInItemSeperate(0, _WMSPalletDtl.InItemID, dQty, _
                    strNewCargoNo, strNewCodeNo, strNewStyleNo, _WMSPalletDtl.PalletDtlStatus, _
                    _WMSInItem.ProductionDate, strNewMathch1No, strNewHSCode, lNewMathch1Type)
                ' MakePallet is called with the existing pallet ID, so it takes its add-to-pallet
                ' branch. It checks the new InItem's unpalletised quantity, creates or extends
                ' that InItem's detail on the same pallet, and runs CheckTotal on it.
                If lNewInItemID > 0 Then
                    ' AddType 1 lets MakePallet accept an empty pallet barcode.
                    If _WMSPallet.MakePallet(_WMSPalletDtl.PalletID, lNewInItemID, "", dQty, 1, "", 0, "", "", 0, "") Then
                        ' Both InItems' totals are recomputed only after the quantity is back on
                        ' the pallet under the new InItem.
                        Call _WMSInItem.CheckTotal(_WMSPalletDtl.InItemID)
                        Call _WMSInItem.CheckTotal(lNewInItemID)

                        ' strSQL is reused to hold the log text. Each attribute that differs from
                        ' the values held in _WMSInItem appends its field caption with "old -->
                        ' new".
                        strSQL = "商品更改，更改数量：" & dQty & "　　更改内容："

                        If _WMSInItem.InItemCargoNo <> strNewCargoNo Then strSQL += G_objService.DB_GetFieldCaption(130008) & "  " & _WMSInItem.InItemCargoNo & " --> " & strNewCargoNo
                        If _WMSInItem.InItemCodeNo <> strNewCodeNo Then strSQL += G_objService.DB_GetFieldCaption(130012) & "  " & _WMSInItem.InItemCodeNo & " --> " & strNewCodeNo
                        If _WMSInItem.InItemStyleNo <> strNewStyleNo Then strSQL += G_objService.DB_GetFieldCaption(130011) & "  " & _WMSInItem.InItemStyleNo & " --> " & strNewStyleNo
                        If _WMSInItem.InItemMatch1No <> strNewMathch1No Then strSQL += G_objService.DB_GetFieldCaption(130013) & "  " & _WMSInItem.InItemMatch1No & " --> " & strNewMathch1No
                        If _WMSInItem.InItemMatch5No <> strNewHSCode Then strSQL += G_objService.DB_GetFieldCaption(130024) & "  " & _WMSInItem.InItemMatch5No & " --> " & strNewHSCode
                        If _WMSInItem.InItemMatch1Type <> lNewMathch1Type Then strSQL += G_objService.DB_GetFieldCaption(130016) & "  " & _WMSInItem.InItemMatch1Type & " --> " & lNewMathch1Type
                        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strSQL, -1, -1, _WMSInItem.InMainID, -1, -1, _WMSPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
                        Return True

                    Else
                        strErrorMsg = "拆分InItem后上架错误，请检查!" & _WMSPallet.ErrorMessage
                        Return False
                    End If
                Else
                    strErrorMsg = "拆分InItem错误，请检查!" & _WMSInItem.ErrorMessage
                    Return False
                End If

            Else
                strErrorMsg = _WMSPalletDtl.ErrorMessage
                Return False
            End If

        End If

        Return False
    End Function

    ''' <summary>
    ''' There are three paths. The quantity can return to the detail it was split from, when that
    ''' detail has the target status on the same pallet, item, mortgage and freeze state. The whole
    ''' detail can be flipped when it is moved in full with nothing gone out. Otherwise dQty is
    ''' split onto a new detail carrying the new status.
    ''' </summary>
    Public Function MakePalletDtlStatus(ByVal lMyPalletDtlID As Integer, ByVal dQty As Single, _
                                        ByVal strLogNote As String, ByVal bBad As Boolean) As Boolean

        Dim _WMSPalletDtl As WMSPalletDtl, strSQL As String, bIsItem As Boolean
        If lMyPalletDtlID <= 0 Then
            strErrorMsg = "ID参数错误!"
            Return False
        End If
        strSQL = ""
        _WMSPalletDtl = New WMSPalletDtl
        _WMSPalletDtl.SetService(G_objService)
        ' Totals are refreshed before loading so that the checks below use current counts.
        _WMSPalletDtl.CheckTotal(lMyPalletDtlID)
        If _WMSPalletDtl.LoadFromDB(lMyPalletDtlID) Then
            Dim strLog As String
            ' The log opens with the available stock before the change, computed as PalletInCount
            ' minus AllocateQty, followed by dQty.
            strLog = "商品状态更改，初始库存数量：" & _WMSPalletDtl.PalletInCount - _WMSPalletDtl.AllocateQty & " 更改数量：" & dQty & "　　更改内容："
            ' Available stock is PalletInCount minus AllocateQty. For example, 100 in with 30
            ' allocated allows at most 70.
            If dQty > _WMSPalletDtl.PalletInCount - _WMSPalletDtl.AllocateQty Then
                strErrorMsg = "拆分数量" & dQty & "不能大于库存数量-已配未出数量" & _WMSPalletDtl.PalletInCount - _WMSPalletDtl.AllocateQty
                Return False
            End If
            If dQty <= 0 Then
                strErrorMsg = "拆分数量不能为空！"
                Return False
            End If

            ' A frozen detail cannot change status. It has to be unfrozen through
            ' MakePalletDtlFreeze first.
            If _WMSPalletDtl.FreezeFlag = 1 Then
                strErrorMsg = "当前货物状态为冻结，不可操作!"
                Return False
            End If

            ' This is stricter than the bound above. Any allocated-but-unshipped quantity blocks
            ' the change; for example, AllocateQty 30 with OutPcsQty 20 fails even when dQty fits.
            If _WMSPalletDtl.AllocateQty - _WMSPalletDtl.OutPcsQty > 0 Then
                strErrorMsg = "当前货物有已配未出，不可操作!"
                Return False
            End If
            ' bBad True asks for status 1 and False for status 0, so the detail must currently be
            ' in the other state.
            If bBad = True Then
                If _WMSPalletDtl.PalletDtlStatus = 1 Then
                    strErrorMsg = "当前货物状态为不良品，不可操作!"
                    Return False
                End If
            Else
                If _WMSPalletDtl.PalletDtlStatus = 0 Then
                    strErrorMsg = "当前货物状态为良品，不可操作!"
                    Return False
                End If
            End If
            bIsItem = False
            Dim _RecCount As ADODB.Recordset
            ' Any serial row on this detail makes it serial-tracked for the full-quantity rule
            ' below.
            _RecCount = G_objService.DB_ExecSelectSQL("Select ItemDtlID From WMSInItemDtl Where PalletDtlID=" & lMyPalletDtlID, False)
            If Not _RecCount.EOF Then
                bIsItem = True
            End If

            ' A detail with serial rows can only change status for its entire remaining quantity.
            If bIsItem Then
                If _WMSPalletDtl.PalletInCount - _WMSPalletDtl.OutPcsQty <> dQty Then
                    strErrorMsg = "带序列号，不可部分操作!"
                    Return False
                End If
            End If

            Dim _WMSPlt As New WMSPalletDtl, _PltDtl As New WMSPalletDtl, bSeperate As Boolean

            _WMSPlt.SetService(G_objService)
            _PltDtl.SetService(G_objService)

            bSeperate = False

            ' When PalletDtlFromID is 0 or below, or its detail does not load or no longer
            ' matches, bSeperate stays False and one of the other two paths is used.
            If _WMSPalletDtl.PalletDtlFromID > 0 Then
                If _WMSPlt.LoadFromDB(_WMSPalletDtl.PalletDtlFromID) Then
                    If _WMSPlt.PalletID = _WMSPalletDtl.PalletID And _
                    _WMSPlt.InItemID = _WMSPalletDtl.InItemID And _
                    _WMSPlt.MortgageID = _WMSPalletDtl.MortgageID And _
                    _WMSPlt.FreezeFlag = _WMSPalletDtl.FreezeFlag Then
                        If bBad Then
                            If _WMSPlt.PalletDtlStatus = 1 Then
                                bSeperate = True
                            End If
                        Else
                            If _WMSPlt.PalletDtlStatus = 0 Then
                                bSeperate = True
                            End If
                        End If
                    End If
                End If
            End If

            If Not bSeperate Then
                ' The detail's own flag changes only when dQty is its entire PalletInCount and
                ' nothing has gone out. Otherwise the quantity is split off.
                If (_WMSPalletDtl.PalletInCount = dQty And _WMSPalletDtl.OutPcsQty = 0) Then
                    If bBad Then
                        _WMSPalletDtl.PalletDtlStatus = 1
                        _WMSPalletDtl.LatestDate = Now()
                        _WMSPalletDtl.SaveToDB(-1)
                        strLog += "变更货物，良品-->不良品    原因：" & strLogNote
                        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLog, -1, -1, -1, -1, -1, _WMSPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
                        Return True
                    Else
                        _WMSPalletDtl.PalletDtlStatus = 0
                        _WMSPalletDtl.LatestDate = Now()
                        _WMSPalletDtl.SaveToDB(-1)
                        strLog += "变更货物，不良品-->良品    原因：" & strLogNote
                        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLog, -1, -1, -1, -1, -1, _WMSPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
                        Return True
                    End If
                Else
                    ' MakePalletDtlSeperate fills _PltDtl with dQty taken from the source detail.
                    ' The pallet is then set explicitly so the split part stays on the same pallet
                    ' before its status is set and saved.
                    If _WMSPalletDtl.MakePalletDtlSeperate(_WMSPalletDtl, _PltDtl, dQty, True) Then
                        _PltDtl.PalletID = _WMSPalletDtl.PalletID
                        If bBad Then
                            _PltDtl.PalletDtlStatus = 1
                            _PltDtl.LatestDate = Now()
                            _PltDtl.SaveToDB(-1)
                            strLog += "变更货物，良品-->不良品    原因：" & strLogNote
                            G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLog, -1, -1, -1, -1, -1, _WMSPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
                            Dim _WMSInItem As New WMSInItem
                            _WMSInItem.SetService(G_objService)
                            ' Only the split paths refresh the InItem totals. The in-place flip
                            ' and the merge back leave them as they are.
                            Call _WMSInItem.CheckTotal(_WMSPalletDtl.InItemID)
                            Return True
                        Else
                            _PltDtl.PalletDtlStatus = 0
                            _PltDtl.LatestDate = Now()
                            _PltDtl.SaveToDB(-1)
                            strLog += "变更货物，不良品-->良品    原因：" & strLogNote
                            G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLog, -1, -1, -1, -1, -1, _WMSPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
                            Dim _WMSInItem As New WMSInItem
                            _WMSInItem.SetService(G_objService)
                            Call _WMSInItem.CheckTotal(_WMSPalletDtl.InItemID)
                            Return True
                        End If
                    Else
                        strErrorMsg = _WMSPalletDtl.ErrorMessage
                        Return False
                    End If
                End If
            Else
                ' Merging back moves dQty onto the source detail. Package counts on both are
                ' recomputed from their remaining pieces.
                _WMSPalletDtl.PalletInCount -= dQty
                _WMSPalletDtl.PackageQty = SubCvtPcsToPkg(G_objService, _WMSPalletDtl.PalletInCount - _WMSPalletDtl.OutPcsQty, 0, _
                                    _WMSPalletDtl.InItemID)
                _WMSPalletDtl.SaveToDB(-1)

                ' Example: a detail of 10 merging all 10 back onto a source of 30 leaves 0 and 40.
                ' The emptied detail keeps its row with PalletInCount 0.
                _WMSPlt.PalletInCount += dQty
                _WMSPlt.PackageQty = SubCvtPcsToPkg(G_objService, _WMSPlt.PalletInCount - _WMSPlt.OutPcsQty, 0, _
                                                    _WMSPalletDtl.InItemID)
                _WMSPlt.SaveToDB(-1)

                If bIsItem Then
                    ' Serial rows follow the quantity back to the source detail. With serial rows
                    ' present, the rule above only lets the full remaining quantity reach this
                    ' path.
                    strSQL = "Update WMSInItemDtl Set PalletDtlID=" & _WMSPlt.PalletDtlID & " Where PalletDtlID=" & _WMSPalletDtl.PalletDtlID
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                End If

                If bBad Then
                    strLog += "变更货物，良品-->不良品    原因：" & strLogNote
                    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLog, -1, -1, -1, -1, -1, _WMSPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
                Else
                    strLog += "变更货物，不良品-->良品    原因：" & strLogNote
                    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLog, -1, -1, -1, -1, -1, _WMSPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
                End If
                Return True
            End If
        Else
            strErrorMsg = "数据装载错误!" & _WMSPalletDtl.ErrorMessage
            Return False
        End If

        Return False

    End Function

    ''' <summary>
    ''' Same three paths as MakePalletDtlStatus, keyed on FreezeFlag instead of PalletDtlStatus.
    ''' Only freezing checks for allocated-but-not-shipped quantity.
    ''' </summary>
    Public Function MakePalletDtlFreeze(ByVal lMyPalletDtlID As Integer, ByVal dQty As Single, _
                                        ByVal strLogNote As String, ByVal bFreeze As Boolean) As Boolean

        Dim _WMSPalletDtl As WMSPalletDtl, strSQL As String, bIsItem As Boolean
        Dim strUpdateSQL As String
        If lMyPalletDtlID <= 0 Then
            strErrorMsg = "ID参数错误!"
            Return False
        End If

        strUpdateSQL = ""
        strSQL = ""

        _WMSPalletDtl = New WMSPalletDtl
        _WMSPalletDtl.SetService(G_objService)
        _WMSPalletDtl.CheckTotal(lMyPalletDtlID)

        If _WMSPalletDtl.LoadFromDB(lMyPalletDtlID) Then
            Dim strLog As String
            ' The same opening as MakePalletDtlStatus: available stock is PalletInCount minus
            ' AllocateQty, followed by the requested dQty.
            strLog = "商品冻结更改，初始库存数量：" & _WMSPalletDtl.PalletInCount - _WMSPalletDtl.AllocateQty & " 更改数量：" & dQty & "　　更改内容："
            If dQty > _WMSPalletDtl.PalletInCount - _WMSPalletDtl.AllocateQty Then
                strErrorMsg = "拆分数量" & dQty & "不能大于库存数量-已配未出数量(" & _WMSPalletDtl.PalletInCount - _WMSPalletDtl.AllocateQty & ")"
                Return False
            End If
            If dQty <= 0 Then
                strErrorMsg = "拆分数量不能为空！"
                Return False
            End If

            If bFreeze = True Then
                If _WMSPalletDtl.FreezeFlag = 1 Then
                    strErrorMsg = "当前货物状态为冻结，不可操作!"
                    Return False
                End If
                If _WMSPalletDtl.AllocateQty - _WMSPalletDtl.OutPcsQty > 0 Then
                    strErrorMsg = "当前货物有已配未出，不可操作!"
                    Return False
                End If
            Else
                ' Writes a debug line on every unfreeze request before the state check.
                G_objService.Sys_WriteDebug("False", "非冻结")
                If _WMSPalletDtl.FreezeFlag = 0 Then
                    strErrorMsg = "当前货物状态为非冻结，不可操作!"
                    Return False
                End If
            End If

            bIsItem = False
            Dim _RecCount As ADODB.Recordset
            _RecCount = G_objService.DB_ExecSelectSQL("Select ItemDtlID From WMSInItemDtl Where PalletDtlID=" & lMyPalletDtlID, False)
            If Not _RecCount.EOF Then
                bIsItem = True
            End If

            If bIsItem Then
                If _WMSPalletDtl.PalletInCount - _WMSPalletDtl.OutPcsQty <> dQty Then
                    strErrorMsg = "带序列号，不可部分操作!"
                    Return False
                End If
            End If

            Dim _WMSPlt As New WMSPalletDtl, _PltDtl As New WMSPalletDtl, bSeperate As Boolean

            _WMSPlt.SetService(G_objService)
            _PltDtl.SetService(G_objService)

            bSeperate = False

            ' Merging back here requires the same PalletDtlStatus, while MakePalletDtlStatus
            ' requires the same FreezeFlag. Each compares the attribute it is not changing.
            If _WMSPalletDtl.PalletDtlFromID > 0 Then
                If _WMSPlt.LoadFromDB(_WMSPalletDtl.PalletDtlFromID) Then
                    If _WMSPlt.PalletID = _WMSPalletDtl.PalletID And _
                    _WMSPlt.InItemID = _WMSPalletDtl.InItemID And _
                    _WMSPlt.MortgageID = _WMSPalletDtl.MortgageID And _
                    _WMSPlt.PalletDtlStatus = _WMSPalletDtl.PalletDtlStatus Then
                        If bFreeze Then
                            If _WMSPlt.FreezeFlag = 1 Then
                                bSeperate = True
                            End If
                        Else
                            If _WMSPlt.FreezeFlag = 0 Then
                                bSeperate = True
                            End If
                        End If
                    End If
                End If
            End If

            If Not bSeperate Then
                ' Example: PalletInCount 40, OutPcsQty 0 and dQty 40 change the flag on the detail
                ' itself. dQty 15 splits 15 onto a new detail carrying the new flag.
                If (_WMSPalletDtl.PalletInCount = dQty And _WMSPalletDtl.OutPcsQty = 0) Then
                    If bFreeze Then
                        ' Freezing stamps the date and the user from parameter 101. Unfreezing
                        ' resets the date to 1900-01-01 and clears the person.
                        _WMSPalletDtl.FreezeFlag = 1
                        _WMSPalletDtl.FreezeDate = Now()
                        _WMSPalletDtl.FreezePersonNo = G_objService.LG_GetParaStr(101)
                        _WMSPalletDtl.LatestDate = Now()
                        _WMSPalletDtl.SaveToDB(-1)
                        strLog += "变更货物，非冻结-->冻结    原因：" & strLogNote
                        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLog, -1, -1, -1, -1, -1, _WMSPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")

                        Return True
                    Else
                        _WMSPalletDtl.FreezeFlag = 0
                        _WMSPalletDtl.FreezeDate = CDate("1900-01-01")
                        _WMSPalletDtl.FreezePersonNo = ""
                        _WMSPalletDtl.LatestDate = Now()
                        _WMSPalletDtl.SaveToDB(-1)
                        strLog += "变更货物，冻结-->非冻结    原因：" & strLogNote
                        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLog, -1, -1, -1, -1, -1, _WMSPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")

                        Return True
                    End If
                Else
                    If _WMSPalletDtl.MakePalletDtlSeperate(_WMSPalletDtl, _PltDtl, dQty, True) Then
                        _PltDtl.PalletID = _WMSPalletDtl.PalletID
                        If bFreeze Then
                            _PltDtl.FreezeFlag = 1
                            _PltDtl.FreezeDate = Now()
                            _PltDtl.FreezePersonNo = G_objService.LG_GetParaStr(101)
                            _PltDtl.LatestDate = Now()
                            _PltDtl.SaveToDB(-1)
                            strLog += "变更货物，非冻结-->冻结    原因：" & strLogNote
                            G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLog, -1, -1, -1, -1, -1, _WMSPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
                            Dim _WMSInItem As New WMSInItem
                            _WMSInItem.SetService(G_objService)
                            Call _WMSInItem.CheckTotal(_WMSPalletDtl.InItemID)
                            Return True
                        Else
                            _PltDtl.FreezeFlag = 0
                            _PltDtl.FreezeDate = CDate("1900-01-01")
                            _PltDtl.FreezePersonNo = ""
                            _PltDtl.LatestDate = Now()
                            _PltDtl.SaveToDB(-1)
                            strLog += "变更货物，冻结-->非冻结    原因：" & strLogNote
                            G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLog, -1, -1, -1, -1, -1, _WMSPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
                            Dim _WMSInItem As New WMSInItem
                            _WMSInItem.SetService(G_objService)
                            Call _WMSInItem.CheckTotal(_WMSPalletDtl.InItemID)
                            Return True
                        End If
                    Else
                        strErrorMsg = _WMSPalletDtl.ErrorMessage
                        Return False
                    End If
                End If
            Else
                ' On the merge path, FreezeDate and FreezePersonNo are not touched. The receiving
                ' detail keeps its own freeze stamps.
                _WMSPalletDtl.PalletInCount -= dQty
                _WMSPalletDtl.PackageQty = SubCvtPcsToPkg(G_objService, _WMSPalletDtl.PalletInCount - _WMSPalletDtl.OutPcsQty, 0, _
                                    _WMSPalletDtl.InItemID)
                _WMSPalletDtl.SaveToDB(-1)

                _WMSPlt.PalletInCount += dQty
                _WMSPlt.PackageQty = SubCvtPcsToPkg(G_objService, _WMSPlt.PalletInCount - _WMSPlt.OutPcsQty, 0, _
                                                    _WMSPalletDtl.InItemID)
                _WMSPlt.SaveToDB(-1)
                If bIsItem Then
                    strUpdateSQL = "Update WMSInItemDtl Set PalletDtlID=" & _WMSPlt.PalletDtlID & " Where PalletDtlID=" & _WMSPalletDtl.PalletDtlID
                    G_objService.DB_ExecUpdateSQL(strUpdateSQL, False)
                End If

                If bFreeze Then
                    strLog += "变更货物，非冻结-->冻结    原因：" & strLogNote
                    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLog, -1, -1, -1, -1, -1, _WMSPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
                Else
                    strLog += "变更货物，冻结-->非冻结    原因：" & strLogNote
                    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLog, -1, -1, -1, -1, -1, _WMSPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
                End If

                Return True
            End If

        Else
            strErrorMsg = "数据装载错误!" & _WMSPalletDtl.ErrorMessage
            Return False
        End If

        Return False

    End Function

    ''' <summary>
    ''' Moves dQty pieces of detail lKeyID to strNewLocationNo, onto the pallet named by
    ''' strNewPalletBarCode or onto a new pallet. A move of exactly the pallet's whole stock is
    ''' handed to MakeMovePallet.
    ''' </summary>
    Public Function MakeMovePalletDtl(ByVal lKeyID As Integer, ByVal dQty As Single, _
                                      ByVal strNewLocationNo As String, ByVal strNewPalletBarCode As String, _
                                      ByVal strLogNote As String, ByVal bMoveItemDtl As Boolean, _
                                      Optional ByVal strMakingPersonNo As String = "") As Boolean

        Dim _WMSPalletDtl As WMSPalletDtl

        ' The target location is checked before anything loads, as in MakeMovePallet, with -1 in
        ' place of a pallet ID.
        If Not SubIsCanMoveToLocation(G_objService, strNewLocationNo, strErrorMsg, -1) Then
            Return False
        End If
        ' With no person given, parameter 110 supplies the name for the log.
        If strMakingPersonNo = "" Then strMakingPersonNo = G_objService.LG_GetParaStr(110)

        _WMSPalletDtl = New WMSPalletDtl

        _WMSPalletDtl.SetService(G_objService)

        If _WMSPalletDtl.LoadFromDB(lKeyID) Then
            ' A negative quantity means "move everything still on this detail".
            If dQty < 0 Then dQty = _WMSPalletDtl.PalletInCount - _WMSPalletDtl.OutPcsQty

            If dQty = 0 Then
                strErrorMsg = "移位件数不能为0，请检查!"
                Return False
            End If

            Dim dStockQty As Single

            ' This compares against the stock of the whole pallet, not just this detail, so that
            ' the equality test above can detect a full-pallet move.
            dStockQty = SubGetPalletInStockQty(_WMSPalletDtl.PalletID)

            ' Example: with pallet stock 100, dQty 120 fails, dQty 100 becomes a whole-pallet
            ' move, and dQty 40 continues as a partial move.
            If dStockQty - dQty < 0 Then
                strErrorMsg = "移位件数不能大于库位件数，请检查!"
                Return False
            ElseIf (Math.Abs(dStockQty - dQty) < 0.0001) Then
                ' Moving exactly the pallet's whole stock is handled as a whole-pallet move. The
                ' 0.0001 tolerance absorbs Single rounding.
                Return MakeMovePallet(_WMSPalletDtl.PalletID, strNewLocationNo, strNewPalletBarCode, strLogNote, strMakingPersonNo)
            End If

            ' These checks come after the hand-off above, so a whole-pallet move relies on
            ' MakeMovePallet's pallet-wide checks instead.
            If SubIsAllocatePalletDtl(G_objService, lKeyID) Then
                strErrorMsg = "此货物有已配货未出库货物，不可移位!"
                Return False
            End If

            If SubIsFreezePalletDtl(G_objService, lKeyID) Then
                strErrorMsg = "此货物有已冻结货物，不可移位!"
                Return False
            End If

            Dim _Rec As ADODB.Recordset, strSQL As String, lBarCodeQty As Integer
            Dim dRestQty As Single

            lBarCodeQty = 0
            strSQL = "Select InItemBarCodeQty,(PalletInCount-WMSPalletDtl.OutPcsQty) As RestQty " _
                        & "From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And (WMSPalletDtl.PalletDtlID=" _
                        & _WMSPalletDtl.PalletDtlID & ")"
            _Rec = G_objService.DB_ExecSelectSQL(strSQL, False)

            If Not _Rec.EOF Then
                dRestQty = G_objService.SB_MyVal(_Rec.Fields("RestQty").Value)
                ' dRestQty is this detail's own remainder. With pallet stock 100 spread over
                ' details of 60 and 40, moving 50 from the 40-piece detail passes the pallet check
                ' but fails here.
                If dRestQty - dQty < 0 Then
                    strErrorMsg = "移位件数不能大于剩余件数，请检查!"
                    Return False
                End If

                If bMoveItemDtl Then
                    lBarCodeQty = G_objService.SB_MyVal(_Rec.Fields("InItemBarCodeQty").Value)
                    If lBarCodeQty > 0 Then
                        ' With bMoveItemDtl set, serial-tracked goods may only move with their
                        ' full remaining quantity. Partial moves must go through MakeMoveInItemDtl
                        ' by barcode.
                        If dRestQty <> dQty Then
                            strErrorMsg = "带序列号商品部分移位请按条码移位!"
                            Return False
                        End If
                    End If
                End If
            Else
                strErrorMsg = "数据错误，请检查!"
                Return False
            End If

            '---生成新托盘，或者并到老托盘
            Dim strOldLocationNo As String
            strOldLocationNo = ""

            Dim _WMSPallet As New WMSPallet, lNewPalletID As Integer, lNewPalletDtlID As Integer
            _WMSPallet.SetService(G_objService)

            If _WMSPallet.LoadFromDB(_WMSPalletDtl.PalletID) Then
                strOldLocationNo = _WMSPallet.LocationNo
                lNewPalletID = -1
                If strNewPalletBarCode.Length > 0 Then
                    ' Unlike MakeMovePallet, the target pallet is found by barcode alone, with no
                    ' WMSInMain join and no confirmation check. The first matching row is used.
                    _Rec = G_objService.DB_ExecSelectSQL("Select PalletID From WMSPallet Where PalletBarCode='" & G_objService.SB_FormatSQLString(strNewPalletBarCode) & "'", False)
                    If Not _Rec.EOF Then
                        lNewPalletID = G_objService.SB_MyVal(_Rec.Fields("PalletID").Value)
                    End If
                End If

                ' With no existing target, the source pallet is stamped and a new pallet is
                ' created. It carries strNewPalletBarCode, which may be empty.
                If lNewPalletID < 1 Then
                    strSQL = "Update WMSPallet Set ChangeDate=GetDate(),PltFreezeFlag=" & 12 & " Where PalletID=" & _WMSPalletDtl.PalletID
                    G_objService.DB_ExecUpdateSQL(strSQL, False)

                    Dim _WMSPallet2 As New WMSPallet
                    _WMSPallet2.SetService(G_objService)
                    _WMSPallet2.LocationNo = strNewLocationNo
                    _WMSPallet2.InMainID = _WMSPallet.InMainID
                    _WMSPallet2.ChangeDate = Now()
                    _WMSPallet2.PltFreezeFlag = 12
                    _WMSPallet2.MakingDate = Now()
                    _WMSPallet2.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    _WMSPallet2.PalletBarCode = strNewPalletBarCode
                    ' The pallet created by a partial move starts with ClearFlag 1 and a ClearDate
                    ' of now.
                    _WMSPallet2.ClearFlag = 1
                    _WMSPallet2.ClearDate = Now()

                    If _WMSPallet2.SaveToDB(-1) Then
                        lNewPalletID = _WMSPallet2.PalletID
                        Me.lPalletID = _WMSPallet2.PalletID
                    Else
                        strErrorMsg = "生成新的托盘错误!" & _WMSPallet2.ErrorMessage
                        Return False
                    End If
                End If

                '---生成新托盘明细
                lNewPalletDtlID = SubPalletDtlSeperate(lNewPalletID, lKeyID, dQty, bMoveItemDtl)
                ' The split got bMoveItemDtl as its serial-row flag. Its new detail ID is recorded
                ' on this object before the failure check.
                Me.lPalletDtlID = lNewPalletDtlID
                If lNewPalletDtlID < 1 Then
                    Return False
                End If

                '---更改ItemDtl归属于新托盘
                If bMoveItemDtl Then
                    If lBarCodeQty > 0 Then
                        ' Only serial rows still holding stock on lKeyID move with it, and only
                        ' when serial rows were requested and the item has barcodes.
                        Call SubMoveItemDtl(G_objService, lNewPalletDtlID, lNewPalletID, " And (DtlQty-DtlOutQty)>0 And WMSInItemDtl.PalletDtlID=" & lKeyID)
                    End If
                End If

                '---老托盘上是否还有货物
                _WMSPallet.CheckTotal(_WMSPalletDtl.PalletID)

                Dim _Allocate As New MTLocation
                _Allocate.SetService(G_objService)

                ' Only the new location is occupied here. The old pallet may still hold goods, so
                ' its location is not released.
                _Allocate.MakeLocationOccupy(strNewLocationNo, 10, lNewPalletID)

                '----生成Log
                Dim strLog As String
                strLog = "托盘货物移位，原因：" & strLogNote & "　　新库位：" & strNewLocationNo & "  原库位：" & strOldLocationNo & "  数量：" & dQty & "  PalletDtlID：" & lKeyID
                G_MakeLogWMS(G_objService, SysLogType.Log_WMS_MovePallet, strLog, -1, -1, _WMSPallet.InMainID, -1, -1, _WMSPalletDtl.PalletID, -1, -1, -1, -1, -1, strOldLocationNo, strNewLocationNo, strMakingPersonNo)

                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' strItemDtlIDs is a comma-separated list of ItemDtlIDs. Each entry is read with Val, so a
    ''' non-numeric entry becomes 0.
    ''' </summary>
    Public Function MakeMoveInItemDtl(ByVal strItemDtlIDs As String, ByVal strNewLocationNo As String, ByVal strNewPalletBarCode As String, ByVal strLogNote As String) As Boolean
        Dim Arr(,) As Decimal
        Dim strSQL As String
        Dim strWhere As String
        If strItemDtlIDs.Length = 0 Then
            strErrorMsg = "序列号条码不能为空!"
            Return False
        End If

        Dim i As Integer
        strWhere = ""

        ' Items are read by 1-based index from SB_SeperateGetItem, from 1 up to
        ' SB_SeperateGetCount.
        For i = 1 To G_objService.SB_SeperateGetCount(strItemDtlIDs, ",")
            ' Each ID becomes an OR term. For example, "12,15" builds " Or
            ' WMSInItemDtl.ItemDtlID=12 Or WMSInItemDtl.ItemDtlID=15".
            strWhere = strWhere & " Or WMSInItemDtl.ItemDtlID=" & Val(G_objService.SB_SeperateGetItem(strItemDtlIDs, i, ","))
        Next

        If strWhere.Length > 0 Then
            ' Three characters are dropped to remove the leading " Or". For example, " Or X=1 Or
            ' X=2" becomes " X=1 Or X=2" inside the brackets.
            strWhere = " And (" & Right(strWhere, strWhere.Length - 3) & ")"
        Else
            strErrorMsg = "序列号条码不能为空!"
            Return False
        End If
        Dim strBCs As String, _Rec As ADODB.Recordset
        strBCs = ""
        ' Follows each outbound-preparation barcode row through its detail, item and main row to
        ' the listed serials.
        strSQL = "Select WMSOutPreItemDtlBC.*,DtlBarCode from WMSOutPreItemDtlBC,WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain,WMSInItemDtl"
        strSQL = strSQL & " Where WMSOutPreItemDtlBC.OutPreItemDtlID = WMSOutPreItemDtl.OutPreItemDtlID And WMSOutPreItemDtl.OutPreItemID = WMSOutPreItem.OutPreItemID"
        strSQL = strSQL & " And WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID And WMSOutPreItemDtlBC.InItemDtlID=WMSInItemDtl.ItemDtlID"
        ' Serials allocated on an outbound preparation not yet linked to an outbound (OutMainID
        ' below 1) block the move.
        strSQL = strSQL & " And WMSOutPreMain.OutMainID<1"
        strSQL = G_objService.SB_AddSQLString(strSQL, strWhere)
        _Rec = New ADODB.Recordset
        G_objService.DB_GetRecordSet(_Rec, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        ' Every blocked barcode is gathered before failing, so the message lists all of them at
        ' once.
        If Not _Rec.EOF Then
            Do While Not _Rec.EOF
                strBCs = strBCs & G_objService.SB_MyTrim(_Rec.Fields("DtlBarCode").Value) & ","
                _Rec.MoveNext()
            Loop
            ' The trailing comma is dropped before the list goes into the message.
            strBCs = Left(strBCs, strBCs.Length - 1)
            strErrorMsg = "条码" & strBCs & "有已配未出，不可移位!"
            Return False
        End If
        strBCs = ""
        _Rec = New ADODB.Recordset
        ' Ordering by PalletDtlID keeps serials of the same detail together. The grouping below
        ' does not depend on this order, because it searches the array.
        strSQL = "Select ItemDtlID,PalletDtlID,DtlBarCode,DtlQty,DtlOutQty,DtlAllocateQty From WMSInItemDtl"
        strSQL = G_objService.SB_AddSQLString(strSQL, strWhere)
        strSQL = strSQL & "  Order By PalletDtlID"
        G_objService.DB_GetRecordSet(_Rec, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        If _Rec.EOF Then
            strErrorMsg = "未找到对应的序列号条码!"
            Return False
        End If
        Do While Not _Rec.EOF
            ' A PalletDtlID below 1 means the serial is on no pallet.
            If G_objService.SB_MyVal(_Rec.Fields("PalletDtlID").Value) < 1 Then
                strErrorMsg = "条码" & G_objService.SB_MyTrim(_Rec.Fields("DtlBarCode").Value) & "未装托，不可操作!"
                Return False
            End If
            ' Every listed serial must be on a pallet, still have unallocated quantity, and have
            ' shipped exactly what was allocated. Otherwise the whole request is refused before
            ' anything moves.
            If G_objService.SB_MyVal(_Rec.Fields("DtlQty").Value) - G_objService.SB_MyVal(_Rec.Fields("DtlAllocateQty").Value) <= 0 Then
                strErrorMsg = "条码" & G_objService.SB_MyTrim(_Rec.Fields("DtlBarCode").Value) & "已无库存，不可操作!"
                Return False
            End If
            If G_objService.SB_MyVal(_Rec.Fields("DtlOutQty").Value) <> G_objService.SB_MyVal(_Rec.Fields("DtlAllocateQty").Value) Then
                strErrorMsg = "条码" & G_objService.SB_MyTrim(_Rec.Fields("DtlBarCode").Value) & "有已配未出，不可操作!"
                Return False
            End If
            _Rec.MoveNext()
        Loop
        ' The array is sized from RecordCount, which the static cursor opened above can report.
        ' Column 0 holds a PalletDtlID and column 1 the quantity still free on it.
        ReDim Arr(_Rec.RecordCount - 1, 1)
        Dim j As Integer = 0

        Dim iLot As Integer
        _Rec.MoveFirst()
        Do While Not _Rec.EOF
            ' Serial rows are grouped by the detail they sit on, so each source detail is moved
            ' once with the summed quantity. For example, three serials of quantity 1 on detail 55
            ' become one entry (55, 3).
            If G_objService.SB_MyVal(_Rec.Fields("DtlQty").Value) - G_objService.SB_MyVal(_Rec.Fields("DtlAllocateQty").Value) > 0 Then
                ' SubPalletDtlExist looks through rows 0 to j − 1 of Arr for this serial's detail.
                iLot = SubPalletDtlExist(CInt(G_objService.SB_MyVal(_Rec.Fields("PalletDtlID").Value)), Arr, j)
                If iLot >= 0 Then
                    Arr(iLot, 1) = G_objService.SB_MyTrim(Arr(iLot, 1)) + G_objService.SB_MyVal(_Rec.Fields("DtlQty").Value) - G_objService.SB_MyVal(_Rec.Fields("DtlAllocateQty").Value)
                    j += 1
                Else
                    Arr(j, 0) = G_objService.SB_MyTrim(_Rec.Fields("PalletDtlID").Value)
                    Arr(j, 1) = G_objService.SB_MyVal(_Rec.Fields("DtlQty").Value) - G_objService.SB_MyVal(_Rec.Fields("DtlAllocateQty").Value)
                    j += 1
                End If
            End If

            _Rec.MoveNext()
        Loop
        Dim _Pallet As New WMSPallet, _ItemDtl As New WMSInItemDtl, iPalletDtlID As Integer, iPalletID As Integer
        Dim intNewPalletId As Integer
        Dim intNewPalletDtlId As Integer
        Dim _NewPalletDtl As New WMSPalletDtl
        _Pallet.SetService(G_objService)
        _ItemDtl.SetService(G_objService)
        _NewPalletDtl.SetService(G_objService)
        intNewPalletId = -1
        intNewPalletDtlId = -1
        iPalletID = -1

        ' The loop walks rows 0 to j − 1 of Arr. Only rows holding a positive detail ID are moved.
        For iPalletDtlID = 0 To j - 1
            ' Column 0 holds a PalletDtlID, not a pallet ID. It goes to MakeMovePalletDtl as
            ' lKeyID.
            intNewPalletId = CInt(G_objService.SB_MyVal(Arr(iPalletDtlID, 0)))
            If intNewPalletId > 0 Then
                ' The final False means MakeMovePalletDtl does not move serial rows itself. Its
                ' partial-move barcode check is also skipped, because this loop moves the listed
                ' serials below.
                _Pallet.PalletDtlID = -1
                ' The move uses the group's summed free quantity, for example 3 for three
                ' single-piece serials. When that equals the whole pallet's stock,
                ' MakeMovePalletDtl hands the move to MakeMovePallet.
                If _Pallet.MakeMovePalletDtl(intNewPalletId, G_objService.SB_MyVal(Arr(iPalletDtlID, 1)), strNewLocationNo, strNewPalletBarCode, strLogNote, False, "") Then
                    ' MakeMovePalletDtl records on the object it runs on the detail it created. It
                    ' records the pallet ID only when it had to create a new pallet, so the pallet
                    ' is read from the created detail here.
                    intNewPalletDtlId = _Pallet.PalletDtlID
                    _NewPalletDtl.LoadFromDB(intNewPalletDtlId)
                    iPalletID = _NewPalletDtl.PalletID
                    ' Serials are moved only when both the created detail and its pallet came back
                    ' with positive IDs.
                    If intNewPalletDtlId > 0 And iPalletID > 0 Then
                        _Rec.MoveFirst()
                        Do While Not _Rec.EOF
                            ' The recordset holds only the listed serials. Each one on this
                            ' group's source detail goes to MakeMoveItemDtl with the new detail
                            ' and its pallet.
                            If G_objService.SB_MyVal(_Rec.Fields("PalletDtlID").Value) = intNewPalletId Then
                                '---移动所有条码
                                Call _ItemDtl.MakeMoveItemDtl(_Rec.Fields("ItemDtlID").Value, intNewPalletDtlId, iPalletID)
                            End If
                            _Rec.MoveNext()
                        Loop
                    End If
                    ' This resets the read-back PalletID before the next group. It does not reset
                    ' PalletDtlID, which ClearData leaves untouched.
                    _Pallet.ClearData(False)
                Else
                    strErrorMsg = _Pallet.ErrorMessage
                    Return False
                End If
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Linear search over the first lCount rows. Returns the row index, or -1 when the detail ID is
    ''' not there yet.
    ''' </summary>
    Private Function SubPalletDtlExist(ByVal lMyPalletDtlID As Integer, ByVal Arr(,) As Decimal, ByVal lCount As Integer) As Integer
        Dim i As Integer
        For i = 0 To lCount - 1
            If lMyPalletDtlID = Int(Arr(i, 0)) Then
                Return i
            End If
        Next
        Return -1

    End Function

    ''' <summary>
    ''' A negative lMyPalletID creates a new pallet and a positive one adds to an existing pallet. 0
    ''' matches neither branch and returns False with no message.
    ''' </summary>
    Public Function MakePallet(ByRef lMyPalletID As Integer, ByVal lInItemID As Integer, _
                            ByVal strPltBarCode As String, ByVal lQty As Decimal, _
                            ByVal lAddType As Integer, ByVal strLocationNo As String, _
                            Optional ByVal dOwnWT As Decimal = 0, Optional ByVal strMakingPersonNo As String = "", _
                            Optional ByVal strPalletDtlNote As String = "", Optional ByVal lPltFreezeFlag As Integer = 0, _
                            Optional ByVal strPltDtlSubCode As String = "") As Boolean

        ' The quantity of this InItem that is already on any pallet. The limit check below
        ' compares against it.
        Dim lPltDtlPalletInCount As Decimal
        Dim _InMain As WMSInMain, _InItem As WMSInItem, _Pallet As WMSPallet
        Dim _PalletDtl As WMSPalletDtl, _Rec As ADODB.Recordset, strSQL As String

        ' The object is cleared so that afterwards PalletID and PalletDtlID refer only to what
        ' this call created.
        Call ClearData(False)

        ' A pallet barcode is required only when lAddType is 0.
        If strPltBarCode.Length = 0 And lAddType = 0 Then
            strErrorMsg = "条码不能为空!"
            Return False
        End If
        ' Parameter 101 supplies the maker when none is given.
        If strMakingPersonNo = "" Then strMakingPersonNo = G_objService.LG_GetParaStr(101)

        If lQty <= 0 Then
            strErrorMsg = "件数不能为0!"
            Return False
        End If

        '----装载InItem
        _InItem = New WMSInItem
        _InItem.SetService(G_objService)
        If Not _InItem.LoadFromDB(lInItemID) Then
            strErrorMsg = "货物InItemID=" & lInItemID & "未找到!"
            Return False
        End If

        '----装载InMain
        _InMain = New WMSInMain
        _InMain.SetService(G_objService)
        If Not _InMain.LoadFromDB(_InItem.InMainID) Then
            strErrorMsg = "InMainID=" & _InItem.InMainID & "未找到!"
            Return False
        End If

        '----生成PalletDtl
        lPltDtlPalletInCount = SubWMSGetQtyPalletDtl(G_objService, " And InItemID=" & lInItemID.ToString)
        ' Only quantity not yet on any pallet may be placed. For example, InItemQty 100 with 60
        ' already palletised allows at most 40.
        If _InItem.InItemQty - lPltDtlPalletInCount < lQty Then
            strErrorMsg = "装托件数不能大于此货物未装托件数!(InQty=" & _InItem.InItemQty & " PalletQty=" & lPltDtlPalletInCount & _
                            " Qty=" & lQty & ")"
            Return False
        End If

        '----装载Pallet
        _Pallet = New WMSPallet
        _Pallet.SetService(G_objService)
        _PalletDtl = New WMSPalletDtl
        _PalletDtl.SetService(G_objService)

        If lMyPalletID < 0 Then
            '----生成新Pallet
            _Pallet.ClearData(False)
            _Pallet.InMainID = _InItem.InMainID
            ' A new pallet starts with UseCount 1. Its cargo lists hold only this InItem's cargo
            ' number and name until a later CheckTotal rebuilds them.
            _Pallet.UseCount = 1
            _Pallet.AddType = lAddType
            _Pallet.PalletCargoNos = _InItem.InItemCargoNo
            _Pallet.PalletCargoNames = _InItem.InItemCargoName
            _Pallet.PalletBarCode = strPltBarCode
            _Pallet.PltLockType = lPltFreezeFlag
            _Pallet.ChangeDate = Now()
            _Pallet.LocationNo = strLocationNo
            _Pallet.PalletOwnWTQty = dOwnWT

            If _InItem.InQtyPerPackage > 0 Then
                ' Packages are rounded up, so 25 pieces at 12 per package give 3.
                _Pallet.PalletPkgQty = System.Math.Ceiling(lQty / _InItem.InQtyPerPackage)
            End If

            _Pallet.MakingDate = Now()
            _Pallet.MakingPersonNo = strMakingPersonNo

            ' After the insert, this object's PalletID and InMainID take the new pallet's values.
            ' That is how callers read the created pallet.
            If _Pallet.SaveToDB(-1) Then
                lPalletID = _Pallet.PalletID
                Me.lInMainID = _InItem.InMainID

                ' Always true at this point, because a quantity of 0 or below has already
                ' returned.
                If lQty > 0 Then
                    _PalletDtl.ClearData(False)
                    _PalletDtl.InItemID = lInItemID
                    _PalletDtl.PalletID = _Pallet.PalletID
                    _PalletDtl.PalletInCount = lQty
                    ' The detail takes the InItem's status. Its note falls back to the InItem's
                    ' note when none is given.
                    _PalletDtl.PalletDtlStatus = _InItem.InItemStatus
                    ' Details for inbounds of InMainType 15 start frozen, stamped with the current
                    ' user from parameter 101.
                    If _InMain.InMainType = 15 Then
                        _PalletDtl.FreezeFlag = 1
                        _PalletDtl.FreezeDate = Now()
                        _PalletDtl.FreezePersonNo = G_objService.LG_GetParaStr(101)
                    End If
                    If strPalletDtlNote.Length = 0 Then
                        _PalletDtl.PalletDtlNote = _InItem.InItemNote
                    Else
                        _PalletDtl.PalletDtlNote = strPalletDtlNote
                    End If
                    _PalletDtl.PalletDtlSubCode = strPltDtlSubCode
                    ' PackageQty is still 0 after ClearData, so this rounds up as for the pallet.
                    ' For example, 10 pieces at 4 per package give 3.
                    If _PalletDtl.PackageQty = 0 And _InItem.InQtyPerPackage > 0 Then
                        _PalletDtl.PackageQty = System.Math.Ceiling(lQty / _InItem.InQtyPerPackage)
                    End If

                    If Not _PalletDtl.SaveToDB(-1) Then
                        strErrorMsg = _PalletDtl.ErrorMessage
                        Return False
                    Else
                        Me.lPalletDtlID = _PalletDtl.PalletDtlID
                    End If
                End If

                Return True
            Else
                strErrorMsg = "生成托盘信息错误!" & _Pallet.ErrorMessage
                Return False

            End If

        ElseIf lMyPalletID > 0 Then
            If _Pallet.LoadFromDB(lMyPalletID) Then
                '----装载或生成PalletDtl
                strSQL = "Select PalletDtlID From WMSPalletDtl Where PalletID=" & lMyPalletID & " And InItemID=" & lInItemID

                ' Each pallet holds at most one detail per InItem on this path. An existing detail
                ' is extended, otherwise one is created.
                _Rec = G_objService.DB_ExecSelectSQL(strSQL, False)
                If _Rec.EOF Then
                    _PalletDtl.ClearData(False)
                    _PalletDtl.InItemID = _InItem.InItemID
                    _PalletDtl.PalletID = lMyPalletID
                    _PalletDtl.PalletInCount = lQty
                    ' Unlike the new-pallet branch, this new detail takes no status, note or
                    ' subcode from its arguments or the InItem.
                    If _InMain.InMainType = 15 Then
                        _PalletDtl.FreezeFlag = 1
                        _PalletDtl.FreezeDate = Now()
                        _PalletDtl.FreezePersonNo = G_objService.LG_GetParaStr(101)
                    End If
                    If _InItem.InQtyPerPackage > 0 Then
                        _PalletDtl.PackageQty = System.Math.Ceiling(lQty / _InItem.InQtyPerPackage)
                    End If
                    If Not _PalletDtl.SaveToDB(-1) Then
                        strErrorMsg = _PalletDtl.ErrorMessage
                        Return False
                    Else
                        Me.lPalletDtlID = _PalletDtl.PalletDtlID
                    End If
                Else
                    If _PalletDtl.LoadFromDB(_Rec.Fields("PalletDtlID").Value) Then
                        ' Extending replaces the detail's status and note with the InItem's and
                        ' its subcode with strPltDtlSubCode.
                        _PalletDtl.PalletInCount += lQty
                        _PalletDtl.LatestDate = Now()
                        _PalletDtl.PalletDtlStatus = _InItem.InItemStatus
                        _PalletDtl.PalletDtlNote = _InItem.InItemNote
                        _PalletDtl.PalletDtlSubCode = strPltDtlSubCode
                        If _InItem.InQtyPerPackage > 0 Then
                            ' Packages are rounded up per call, not over the new total. For
                            ' example, with 12 per package, adding 5 and then 5 gives 2 packages,
                            ' not 1.
                            _PalletDtl.PackageQty += System.Math.Ceiling(lQty / _InItem.InQtyPerPackage)
                        End If
                        If Not _PalletDtl.SaveToDB(-1) Then
                            strErrorMsg = _PalletDtl.ErrorMessage
                            Return False
                        Else
                            Me.lPalletDtlID = _PalletDtl.PalletDtlID
                        End If
                    End If
                End If

                ' Only the existing-pallet branch recomputes totals from the details. A new pallet
                ' keeps the values set before its insert.
                Call _Pallet.CheckTotal(lMyPalletID)

                Return True

            Else
                strErrorMsg = "装载托盘信息错误!" & _Pallet.ErrorMessage
                Return False

            End If
        End If
    End Function

    ''' <summary>
    ''' Puts lInItemID on a pallet through MakePallet, then creates one serial row per barcode in
    ''' oArrBarCode. Each row carries lQtyPerBarCode on the resulting pallet detail.
    ''' </summary>
    Friend Function MakePalletBarCode(ByVal lMyPalletID As Integer, ByVal lInItemID As Integer, ByVal strPltBarCode As String, _
                            ByVal oArrBarCode() As String, ByVal lQtyPerBarCode As Decimal, _
                            Optional ByVal strMakingPerson As String = "") As Boolean
        Dim lCount As Integer, _Rec As ADODB.Recordset, i As Integer, lMyPalletDtlID As Integer, bMakePalletOK As Boolean
        Dim lMyInMainID As Integer, _NewItemDtl As WMSInItemDtl
        ' A non-positive quantity per barcode is treated as 1.
        If lQtyPerBarCode <= 0 Then
            lQtyPerBarCode = 1
        End If
        ' oArrBarCode must not be Nothing. An empty array gives a total of 0, which MakePallet
        ' refuses.
        lCount = oArrBarCode.Length
        ' Total quantity is the per-barcode quantity times the number of barcodes, for example 4 ×
        ' 2.5 = 10. AddType 0 means a pallet barcode is required.
        bMakePalletOK = MakePallet(lMyPalletID, lInItemID, strPltBarCode, lQtyPerBarCode * lCount, 0, "", 0, strMakingPerson, "", 0, "")
        If bMakePalletOK Then
            ' MakePallet does not write a newly created pallet's ID back through lMyPalletID, so
            ' it is taken from this object's PalletID.
            If lMyPalletID < 1 Then lMyPalletID = lPalletID
            ' The detail is found by pallet and InItem, the pair that MakePallet keeps to one
            ' detail on existing pallets. When no row comes back, the empty Else ends the function
            ' without a Return, so it yields the default False.
            _Rec = G_objService.DB_ExecSelectSQL("Select PalletDtlID,WMSInItem.InMainID From WMSPalletDtl,WMSInItem Where  WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InItemID=" & lInItemID & " And WMSPalletDtl.PalletID=" & lMyPalletID, False)
            If Not _Rec.EOF Then
                lMyPalletDtlID = G_objService.SB_MyVal(_Rec.Fields("PalletDtlID").Value)
                lMyInMainID = G_objService.SB_MyVal(_Rec.Fields("InMainID").Value)
                _NewItemDtl = New WMSInItemDtl
                _NewItemDtl.SetService(G_objService)
                For i = 0 To lCount - 1
                    ' The one WMSInItemDtl instance is cleared before each barcode, so values from
                    ' the previous serial are not carried into the next row.
                    _NewItemDtl.ClearData(False)
                    _NewItemDtl.DtlBarCode = oArrBarCode(i)
                    _NewItemDtl.InMainID = lMyInMainID
                    _NewItemDtl.InItemID = lInItemID
                    _NewItemDtl.PalletID = lMyPalletID
                    _NewItemDtl.PalletDtlID = lMyPalletDtlID
                    _NewItemDtl.DtlMKDate = Now()
                    _NewItemDtl.MakingDate = Now()
                    _NewItemDtl.DtlQty = lQtyPerBarCode
                    ' A failed serial save is written to the debug log and the function returns
                    ' False.
                    If _NewItemDtl.SaveToDB() Then

                    Else
                        strErrorMsg = "oInItemDtl保存错误! BarCode=" & _NewItemDtl.DtlBarCode & " InMainID=" & lMyInMainID & " InItemID=" & lInItemID & " PalletID=" & lMyPalletID & " PalletDtlID=" & lMyPalletDtlID & _NewItemDtl.ErrorMessage
                        G_objService.Sys_WriteDebug("序列号条码保存错误", strErrorMsg)
                        Return False
                    End If
                Next
                ' Reached only when every barcode saved.
                Return True
            Else

            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The pallet must exist with an ID above 0 and must not already have a location. The location
    ''' is marked occupied only after the pallet saves.
    ''' </summary>
    Public Function MakeShelve(ByVal lMyPalletID As Integer, ByVal strLocationNo As String) As Boolean
        ' This object ends up holding no pallet data. The shelving is done on a separate instance.
        Call ClearData(False)
        Dim _MTLoc As MTLocation
        Dim _Pallet As WMSPallet

        If strLocationNo.Length = 0 Then
            strErrorMsg = "库位号不能为空!"
            Return False
        End If
        If lMyPalletID <= 0 Then
            strErrorMsg = "PalletID不能为空!"
            Return False
        End If

        _MTLoc = New MTLocation
        _MTLoc.SetService(G_objService)

        If _MTLoc.LoadFromDB(strLocationNo) Then
            If _MTLoc.LocationType = 0 Then
                '正常库位
            End If

            _Pallet = New WMSPallet
            _Pallet.SetService(G_objService)

            If _Pallet.LoadFromDB(lMyPalletID) Then
                If _Pallet.LocationNo.Length > 0 Then
                    strErrorMsg = "此托盘已经上架! 库位为" & _Pallet.LocationNo
                    Return False
                End If
                _Pallet.LocationNo = strLocationNo
                ' Shelving sets ClearFlag 1 with its date and person, and stamps the shelving
                ' person and date. Both persons come from parameter 101.
                _Pallet.ClearFlag = 1
                _Pallet.ClearDate = Now()
                _Pallet.ClearPersonNo = G_objService.LG_GetParaStr(101)
                _Pallet.UpLCPersonNo = G_objService.LG_GetParaStr(101)
                _Pallet.UpLCDate = Now()

                _Pallet.ChangeDate = Now()
                ' Shelving stores 10, while the move methods store 12.
                _Pallet.PltFreezeFlag = 10

                If _Pallet.SaveToDB(-1) Then
                    ' Occupancy is recorded with mode 0, where the move methods pass 10.
                    _MTLoc.MakeLocationOccupy(strLocationNo, 0, lMyPalletID)
                Else
                    strErrorMsg = "保存托盘数据错误!" & _Pallet.ErrorMessage
                    Return False
                End If

                Return True

            Else
                strErrorMsg = "装载托盘数据错误!" & _Pallet.ErrorMessage
                Return False
            End If

        Else
            strErrorMsg = "装载库位数据错误!" & _MTLoc.ErrorMessage
            Return False
        End If

    End Function

    ''' <summary>
    ''' Recomputes pallet lKeyID's stored aggregates from its details in the database: piece,
    ''' package and outbound sums, the cargo number and name lists, and OverFlag. Callers run it
    ''' after changing a pallet's details.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)

        Dim _Pallet As New WMSPallet, _Rec As ADODB.Recordset, strSQL As String, strCargoNos As String, strCargoNames As String
        _Pallet.SetService(G_objService)
        ' The pallet is loaded only to confirm the row exists. Nothing is updated for an unknown
        ' ID.
        If _Pallet.LoadFromDB(lKeyID) Then
            ' Totals come only from details joined to an existing WMSInItem row.
            strSQL = "Update WMSPallet Set PalletPcsQty=(Select ISNULL(SUM(PalletInCount),0) From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSPalletDtl.PalletID=WMSPallet.PalletID),"
            strSQL = strSQL & "PalletPkgQty=(Select ISNULL(SUM(PackageQty),0) From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSPalletDtl.PalletID=WMSPallet.PalletID),"
            strSQL = strSQL & "OutPcsQty=(Select ISNULL(SUM(OutPcsQty),0) From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSPalletDtl.PalletID=WMSPallet.PalletID),"
            strSQL = strSQL & "OutPkgQty=(Select ISNULL(SUM(OutPkgQty),0) From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSPalletDtl.PalletID=WMSPallet.PalletID)"
            strSQL = strSQL & " Where WMSPallet.PalletID=" & lKeyID
            ' Example: details of 30 and 20 pieces with 5 shipped give PalletPcsQty 50 and
            ' OutPcsQty 5.
            G_objService.DB_ExecUpdateSQL(strSQL, False)

            strCargoNos = ""
            strCargoNames = ""
            ' The LEFT JOIN keeps cargo numbers that have no MTMaterial row. For those,
            ' MaterialNameC comes back as Null.
            strSQL = "Select DISTINCT WMSInItem.InItemCargoNo,MaterialNameC From WMSPalletDtl,WMSInItem LEFT JOIN MTMaterial ON WMSInItem.InItemCargoNo=MTMaterial.MaterialNo Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSPalletDtl.PalletID=" & lKeyID
            _Rec = G_objService.DB_ExecSelectSQL(strSQL, False)
            Do While Not _Rec.EOF
                ' Example: cargo A1 and B2 give "  A1  B2". The names list is built in the same
                ' row order.
                strCargoNos = strCargoNos & "  " & G_objService.SB_MyTrim(_Rec.Fields("InItemCargoNo").Value)
                strCargoNames = strCargoNames & "  " & G_objService.SB_MyTrim(_Rec.Fields("MaterialNameC").Value)
                _Rec.MoveNext()
            Loop

            ' Each entry is prefixed with two spaces, so the lists start with spaces. They are cut
            ' to 128 and 512 characters.
            strCargoNos = Left(strCargoNos, 128)
            strCargoNames = Left(strCargoNames, 512)
            ' The cargo lists and the OverFlag update are joined with ";" and sent in one call.
            strSQL = "Update WMSPallet Set PalletCargoNos='" & G_objService.SB_FormatSQLString(strCargoNos) _
                & "',PalletCargoNames='" & G_objService.SB_FormatSQLString(strCargoNames) & "' Where PalletID=" & lKeyID

            ' OverFlag becomes 1 when remaining pieces sum to 0, including when the pallet has no
            ' details (ISNULL turns the empty sum into 0). Otherwise it becomes 0.
            strSQL = strSQL & ";Update WMSPallet Set OverFlag=(CASE ISNULL((Select SUM(PalletInCount-WMSPalletDtl.OutPcsQty)  From WMSPalletDtl Where PalletID=WMSPallet.PalletID),0) WHEN 0 then 1 ELSE 0 END) Where PalletID=" & lKeyID
            G_objService.DB_ExecUpdateSQL(strSQL, False)

        End If

    End Sub

    ''' <summary>
    ''' A non-positive quantity splits off everything still on the source detail. Returns the new
    ''' detail's ID, or -1 on failure; a failed load sets no message.
    ''' </summary>
    Private Function SubPalletDtlSeperate(ByVal lNewPalletID As Integer, ByVal lPltDtlID As Integer, ByVal lQty As Decimal, Optional ByVal bCheckItemDtl As Boolean = True) As Integer
        Dim _SourcePltDtl As New WMSPalletDtl, _NewPltDtl As New WMSPalletDtl
        _SourcePltDtl.SetService(G_objService)
        _NewPltDtl.SetService(G_objService)
        If _SourcePltDtl.LoadFromDB(lPltDtlID) Then
            If lQty <= 0 Then lQty = _SourcePltDtl.PalletInCount - _SourcePltDtl.OutPcsQty
            ' The target pallet is set on the new detail before the split. MakePalletDtlSeperate
            ' fills in the quantity and the rest.
            _NewPltDtl.PalletID = lNewPalletID
            If _SourcePltDtl.MakePalletDtlSeperate(_SourcePltDtl, _NewPltDtl, lQty, bCheckItemDtl) Then
                _NewPltDtl.SaveToDB(-1)
                Return _NewPltDtl.PalletDtlID
            Else
                strErrorMsg = _SourcePltDtl.ErrorMessage
                Return -1
            End If
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Works like SubPalletDtlSeperate but splits through MakePalletDtlSeperateWithoutItemDtl, with
    ''' no serial-row flag. Its callers move serial rows themselves with SubMoveItemDtl.
    ''' </summary>
    Private Function SubPalletDtlSeperateWithoutItemDtl(ByVal lNewPalletID As Integer, ByVal lPltDtlID As Integer, ByVal lQty As Decimal) As Integer
        Dim _SourcePltDtl As New WMSPalletDtl, _NewPltDtl As New WMSPalletDtl
        _SourcePltDtl.SetService(G_objService)
        _NewPltDtl.SetService(G_objService)
        If _SourcePltDtl.LoadFromDB(lPltDtlID) Then
            If lQty <= 0 Then lQty = _SourcePltDtl.PalletInCount - _SourcePltDtl.OutPcsQty
            _NewPltDtl.PalletID = lNewPalletID
            If _SourcePltDtl.MakePalletDtlSeperateWithoutItemDtl(_SourcePltDtl, _NewPltDtl, lQty) Then
                _NewPltDtl.SaveToDB(-1)
                Return _NewPltDtl.PalletDtlID
            Else
                strErrorMsg = _SourcePltDtl.ErrorMessage
                Return -1
            End If
        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' Returns the pallet's remaining pieces (PalletInCount minus OutPcsQty over its details), or 0
    ''' when the query returns no row.
    ''' </summary>
    Private Function SubGetPalletInStockQty(ByVal lPalletID As Integer) As Decimal
        Dim strSQL As String
        Dim _Rec As ADODB.Recordset
        ' Without GROUP BY, the aggregate returns one row even for a pallet with no details,
        ' holding Null, which then goes through SB_MyVal.
        strSQL = "Select Sum(PalletInCount-OutPcsQty) As RestQty From WMSPalletDtl Where (PalletID=" & lPalletID & ")"

        _Rec = G_objService.DB_ExecSelectSQL(strSQL, False)

        If Not _Rec.EOF Then
            Return G_objService.SB_MyVal(_Rec.Fields("RestQty").Value)
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' The same remaining-pieces sum as SubGetPalletInStockQty, restricted to one detail.
    ''' </summary>
    Private Function SubGetPalletDtlInStockQty(ByVal lPalletDtlID As Integer) As Decimal
        Dim strSQL As String
        Dim _Rec As ADODB.Recordset
        strSQL = "Select Sum(PalletInCount-OutPcsQty) As RestQty From WMSPalletDtl Where (PalletDtlID=" & lPalletDtlID & ")"

        _Rec = G_objService.DB_ExecSelectSQL(strSQL, False)

        If Not _Rec.EOF Then
            Return G_objService.SB_MyVal(_Rec.Fields("RestQty").Value)
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' A pallet is deletable only when no detail belongs to a confirmed inbound and none has
    ''' shipped or allocated quantity. A pallet with no details always passes.
    ''' </summary>
    Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean
        Dim strSQL As String
        Dim _Rec As ADODB.Recordset

        ' Inner joins mean that details whose InItem or inbound row does not exist are not
        ' examined.
        strSQL = "Select WMSInMain.ConfirmFlag,WMSPalletDtl.OutPcsQty,WMSPalletDtl.AllocateQty From WMSPalletDtl,WMSInItem,WMSInMain" _
                & " Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID And WMSPalletDtl.PalletID=" & lKey

        _Rec = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not _Rec.EOF
            ' Example: one detail of an inbound with ConfirmFlag 1 blocks the delete whatever its
            ' quantities are.
            If G_objService.SB_MyVal(_Rec.Fields("ConfirmFlag").Value) > 0 Then
                ' The recordset is closed on each exit, including the three refusals.
                _Rec.Close()
                strErrorMsg = "此托盘货物已入库完成，不可删除!"
                Return False
            End If

            If G_objService.SB_MyVal(_Rec.Fields("OutPcsQty").Value) > 0 Then
                _Rec.Close()
                strErrorMsg = "此托盘货物已有出库，不可删除!"
                Return False
            End If

            If G_objService.SB_MyVal(_Rec.Fields("AllocateQty").Value) > 0 Then
                _Rec.Close()
                strErrorMsg = "此托盘货物已有配货，不可删除!"
                Return False
            End If

            _Rec.MoveNext()
        Loop

        _Rec.Close()
        Return True

    End Function

    ''' <summary>
    ''' Builds a "|"-separated summary of the loaded pallet and logs it against its inbound and
    ''' pallet IDs. Delete calls it after the row is gone, relying on the fields still in memory.
    ''' </summary>
    Private Sub SubMakeLogDelete()
        Dim strLogString As String

        '----生成日志
        strLogString = "删除托盘信息(Pallet) ID=" & Trim(lPalletID) & "| InMainID=" & lInMainID

        ' Fields that CheckTotal maintains, such as the cargo lists and counts, appear as last
        ' loaded, not recomputed.
        strLogString = strLogString & " 托盘条码=" & strPalletBarCode & "| 托盘流水=" & strPalletFlowCode & "| 库位编号=" & strLocationNo & "|"
        strLogString += " 货物编号=" & strPalletCargoNos & "| 货物名称=" & Trim(strPalletCargoNames) & "|"

        strLogString += " 件数=" & cPalletPcsQty & "| OutQty=" & Trim(cOutPcsQty) & "|"

        strLogString += " 最后操作日期=" & dtChangeDate & "| 来源=" & Trim(lAddType) & "|"
        strLogString += " 制单日期=" & dtMakingDate & "| 制单人=" & Trim(strMakingPersonNo) & "|"

        strLogString = strLogString & " OverDate=" & dtOverDate & "| OverPerson=" & Trim(strOverPersonNo) & "|"

        strLogString = strLogString & " CheckDate=" & dtCheckDate & "| CheckPerson=" & Trim(strCheckPersonNo) & "|"

        '----生成Log
        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogString, -1, -1, lInMainID, -1, -1, lPalletID, -1, -1, -1, -1, -1, "", "", "")

    End Sub

    ''' <summary>
    ''' Weight and volume are split off into a new InItem copied from the source, with a new pallet
    ''' detail pointing at it. The source InItem totals are reduced by the split amounts. For
    ''' example, TolWt 500 split by 120 leaves 380.
    ''' </summary>
    Public Function MakePalletDtlSepWT(ByVal lMyPalletDtlID As Integer, ByVal dNewQty As Single, ByVal dNewWT As Single, ByVal dNewVol As Single, ByVal strLogNote As String) As Boolean
        Dim _WMSPalletDtl As WMSPalletDtl, strSQL As String
        Dim _WMSInItem As WMSInItem, _WMSPalletDtl2 As WMSPalletDtl, lOldInQty As Decimal
        ' At least one of weight and volume must be positive. The other may be 0.
        If dNewWT <= 0 And dNewVol <= 0 Then
            strErrorMsg = "更改重量/体积错误!"
            Return False
        End If

        ' A non-positive piece count for the split-off part is treated as 1.
        If dNewQty <= 0 Then dNewQty = 1

        _WMSPalletDtl = New WMSPalletDtl
        _WMSPalletDtl.SetService(G_objService)
        _WMSInItem = New WMSInItem
        _WMSInItem.SetService(G_objService)

        If _WMSPalletDtl.LoadFromDB(lMyPalletDtlID) Then
            If _WMSPalletDtl.AllocateQty - _WMSPalletDtl.OutPcsQty <> 0 Then
                strErrorMsg = "此货物有已配货未出库货物，不可进行操作!"
                Return False
            End If

            If _WMSPalletDtl.FreezeFlag <> 0 Then
                strErrorMsg = "此货物已冻结，不可操作!"
                Return False
            End If

            If Not _WMSInItem.LoadFromDB(_WMSPalletDtl.InItemID) Then
                strErrorMsg = "装载对应InItem错误，不可操作!"
                Return False
            End If

            ' Serial-tracked items cannot be split by weight and volume.
            If _WMSInItem.InItemBarCodeQty > 0 Then
                strErrorMsg = "带序列号条码，不可拆分!"
                Return False
            End If
            ' Limits are the InItem totals. For example, TolWt 500 allows dNewWT up to 500, and an
            ' equal value leaves 0.
            If _WMSInItem.InItemTolWt < dNewWT Then
                strErrorMsg = "拆分重量不可大于入库重量!"
                Return False
            End If

            If _WMSInItem.InItemTolVol < dNewVol Then
                strErrorMsg = "拆分体积不可大于入库体积!"
                Return False
            End If


            _WMSPalletDtl2 = New WMSPalletDtl
            _WMSPalletDtl2.SetService(G_objService)
            lOldInQty = _WMSInItem.InItemQty
            ' The loaded InItem is reused with status NEW so that SaveToDB stores it as a further
            ' row. Fields not reset below keep the source values.
            _WMSInItem.ObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
            ' The new InItem's package count equals its piece count. For example, dNewQty 4 gives
            ' InPackageQty 4.
            _WMSInItem.InItemQty = dNewQty
            _WMSInItem.InItemOutQty = 0
            ' Amount is price times the new quantity, for example 2.5 × 4 = 10.
            _WMSInItem.InItemAmount = _WMSInItem.InItemPri * _WMSInItem.InItemQty

            _WMSInItem.InItemStatus = 0
            _WMSInItem.InItemVolumn = dNewVol
            _WMSInItem.InItemWeight = dNewWT
            _WMSInItem.InItemTolWt = dNewWT
            _WMSInItem.InItemTolVol = dNewVol
            _WMSInItem.InPackageQty = dNewQty

            _WMSInItem.MakingDate = Now()
            _WMSInItem.MakingPersonNo = G_objService.LG_GetParaStr(101)
            _WMSInItem.InItemOutPkgQty = 0

            _WMSInItem.FromInItemID = _WMSPalletDtl.InItemID
            _WMSInItem.InItemAllocateQty = 0
            _WMSInItem.InItemBarCodeQty = 0
            strSQL = ""
            ' When the source holds a single piece, the per-unit weight and volume are reduced
            ' too, because they equal the totals.
            If lOldInQty = 1 Then
                ' Example: a single piece of 500 split by 120 leaves both its TolWt and its unit
                ' weight at 380.
                strSQL = "Update WMSInItem Set InItemTolWt=InItemTolWt-" & dNewWT & ",InItemWeight=InItemWeight-" & dNewWT _
                            & ",InItemTolVol=InItemTolVol-" & dNewVol & ",InItemVolumn=InItemVolumn-" & dNewVol _
                            & " Where InItemID=" & _WMSPalletDtl.InItemID & ";"
                _WMSInItem.InItemWeight = dNewWT
                _WMSInItem.InItemVolumn = dNewVol
            Else
                strSQL = "Update WMSInItem Set InItemTolWt=InItemTolWt-" & dNewWT _
                            & ",InItemTolVol=InItemTolVol-" & dNewVol _
                            & " Where InItemID=" & _WMSPalletDtl.InItemID & ";"
            End If
            ' The source InItem is reduced before the new InItem is saved. If the save fails, the
            ' reduction stays in place.
            G_objService.DB_ExecUpdateSQL(strSQL, False)

            If _WMSInItem.SaveToDB() Then
                ' The loaded detail is reused with status NEW and repointed to the new InItem.
                ' PalletDtlFromID records the detail it came from.
                _WMSPalletDtl.ObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
                _WMSPalletDtl.InItemID = _WMSInItem.InItemID
                ' Only weight and volume leave the source. The source detail's PalletInCount and
                ' the source InItem's InItemQty are not reduced, while the new pair carries
                ' dNewQty pieces of its own.
                _WMSPalletDtl.PalletInCount = dNewQty
                _WMSPalletDtl.PackageQty = dNewQty
                _WMSPalletDtl.OutPcsQty = 0
                _WMSPalletDtl.OutPkgQty = 0
                _WMSPalletDtl.AllocateQty = 0
                _WMSPalletDtl.MakingDate = Now()
                _WMSPalletDtl.LatestDate = Now()
                _WMSPalletDtl.MortgageID = -1
                _WMSPalletDtl.PalletDtlFromID = lMyPalletDtlID
                _WMSPalletDtl.PalletDtlNote = "体积重量拆分（新InItem）"
                ' The loaded detail keeps its PalletID, so the new detail is inserted on the same
                ' pallet. Its SaveToDB result is the function's result.
                Return _WMSPalletDtl.SaveToDB(-1)
            Else
                Return False
            End If

        Else
            strErrorMsg = _WMSPalletDtl.ErrorMessage
            Return False
        End If
    End Function

End Class
