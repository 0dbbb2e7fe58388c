' Keeps one row of the WMSInItemCustom table in memory and moves it to and from the database
' through the shared G_objService connection. Each setter except the key's marks a loaded record
' as changed. SaveToDB then uses that status to choose between an INSERT, an UPDATE or no write at
' all. LoadFromDB, CopyFromDB and Delete all take an optional key and fall back to the current
' InItemCustomID. Failures are reported as a False return plus text appended to ErrorMessage.
' DoJudge, DoEntry, GetCustomType, Getkc and SetInItemCus run direct SQL against WMSInItem and
' MTMaterial to check and adjust an inbound item's quantities.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class WMSInItemCustom
    Inherits SysBaseCargo


    ''' <summary>
    ''' Lifecycle status that drives SaveToDB: Initial means the next save inserts, Changed means it
    ''' updates, Loaded means it does nothing, and any other value makes the save fail.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error text is only ever appended to, never reset after construction, so messages from
    ''' several failed calls build up in one string until a new object is made.
    ''' </summary>
    Dim strErrorMsg As String
    ''' <summary>
    ''' Set to True only by the CustomNo and CustomCode setters, and cleared only by the
    ''' constructor.
    ''' </summary>
    Dim bContentChange As Boolean

    ''' <summary>
    ''' G_objService must be set before any database method is called. When the connection is down,
    ''' the previous service is kept and the caller gets False.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Assigning this directly overrides the tracked status. For example, setting Initial on a
    ''' loaded record makes the next SaveToDB insert a new row instead of updating the old one.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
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
    Dim lInItemCustomID As Integer
    ''' <summary>
    ''' Unlike every other setter, this one does not call ChangeObjStatus. Changing the key of a
    ''' Loaded object leaves it Loaded, so SaveToDB writes nothing. On a Changed object, the next
    ''' UPDATE targets the new key.
    ''' </summary>
    Public Property InItemCustomID() As Integer
        Get
            Return lInItemCustomID
        End Get
        Set(ByVal Value As Integer)
            lInItemCustomID = Value
        End Set
    End Property
    Dim lInItemID As Integer
    Public Property InItemID() As Integer
        Get
            Return lInItemID
        End Get
        Set(ByVal Value As Integer)
            ' Setters assign and mark the object only when the value really differs, so writing
            ' back the value already held keeps a Loaded record Loaded and avoids a needless
            ' UPDATE.
            If lInItemID <> Value Then
                lInItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim cCustomQty As Decimal
    Public Property CustomQty() As Decimal
        Get
            Return cCustomQty
        End Get
        Set(ByVal Value As Decimal)
            If cCustomQty <> Value Then
                cCustomQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim strCustomNo As String
    Public Property CustomNo() As String
        Get
            Return strCustomNo
        End Get
        Set(ByVal Value As String)
            ' Besides marking the object changed, this records that a content field (CustomNo or
            ' CustomCode) was edited, through the shared bContentChange flag.
            If strCustomNo <> Value Then
                strCustomNo = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Dim strCustomCode As String
    Public Property CustomCode() As String
        Get
            Return strCustomCode
        End Get
        Set(ByVal Value As String)
            If strCustomCode <> Value Then
                strCustomCode = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Dim lCustomType As Integer
    Public Property CustomType() As Integer
        Get
            Return lCustomType
        End Get
        Set(ByVal Value As Integer)
            If lCustomType <> Value Then
                lCustomType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lCustomFlag As Integer
    Public Property CustomFlag() As Integer
        Get
            Return lCustomFlag
        End Get
        Set(ByVal Value As Integer)
            If lCustomFlag <> Value Then
                lCustomFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim strCustomPsn As String
    Public Property CustomPsn() As String
        Get
            Return strCustomPsn
        End Get
        Set(ByVal Value As String)
            If strCustomPsn <> Value Then
                strCustomPsn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim dtCustomDate As Date
    Public Property CustomDate() As Date
        Get
            Return dtCustomDate
        End Get
        Set(ByVal Value As Date)
            If dtCustomDate <> Value Then
                dtCustomDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim strCustomNote As String
    Public Property CustomNote() As String
        Get
            Return strCustomNote
        End Get
        Set(ByVal Value As String)
            If strCustomNote <> Value Then
                strCustomNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim strClearanceNo As String
    Public Property ClearanceNo() As String
        Get
            Return strClearanceNo
        End Get
        Set(ByVal Value As String)
            If strClearanceNo <> Value Then
                strClearanceNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim strClearanceCode As String
    Public Property ClearanceCode() As String
        Get
            Return strClearanceCode
        End Get
        Set(ByVal Value As String)
            If strClearanceCode <> Value Then
                strClearanceCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lClearanceLow As Integer
    Public Property ClearanceLow() As Integer
        Get
            Return lClearanceLow
        End Get
        Set(ByVal Value As Integer)
            If lClearanceLow <> Value Then
                lClearanceLow = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lClearanceType As Integer
    Public Property ClearanceType() As Integer
        Get
            Return lClearanceType
        End Get
        Set(ByVal Value As Integer)
            If lClearanceType <> Value Then
                lClearanceType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lClearanceFlag As Integer
    Public Property ClearanceFlag() As Integer
        Get
            Return lClearanceFlag
        End Get
        Set(ByVal Value As Integer)
            If lClearanceFlag <> Value Then
                lClearanceFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim strClearancePsn As String
    Public Property ClearancePsn() As String
        Get
            Return strClearancePsn
        End Get
        Set(ByVal Value As String)
            If strClearancePsn <> Value Then
                strClearancePsn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim dtClearanceDate As Date
    Public Property ClearanceDate() As Date
        Get
            Return dtClearanceDate
        End Get
        Set(ByVal Value As Date)
            If dtClearanceDate <> Value Then
                dtClearanceDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim strClearanceNote As String
    Public Property ClearanceNote() As String
        Get
            Return strClearanceNote
        End Get
        Set(ByVal Value As String)
            If strClearanceNote <> Value Then
                strClearanceNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lInPreItemID As Integer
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
    Dim lOutPreItemID As Integer
    Public Property OutPreItemID() As Integer
        Get
            Return lOutPreItemID
        End Get
        Set(ByVal Value As Integer)
            If lOutPreItemID <> Value Then
                lOutPreItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lPalletDtlID As Integer
    Public Property PalletDtlID() As Integer
        Get
            Return lPalletDtlID
        End Get
        Set(ByVal Value As Integer)
            If lPalletDtlID <> Value Then
                lPalletDtlID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lOrderBillID As Integer
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lCusOut1ID As Integer
    Public Property CusOut1ID() As Integer
        Get
            Return lCusOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lCusOut1ID <> Value Then
                lCusOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lCusOut2ID As Integer
    Public Property CusOut2ID() As Integer
        Get
            Return lCusOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lCusOut2ID <> Value Then
                lCusOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lCusOut3ID As Integer
    Public Property CusOut3ID() As Integer
        Get
            Return lCusOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lCusOut3ID <> Value Then
                lCusOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lMortgageID As Integer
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
    Dim lMortReleaseID As Integer
    Public Property MortReleaseID() As Integer
        Get
            Return lMortReleaseID
        End Get
        Set(ByVal Value As Integer)
            If lMortReleaseID <> Value Then
                lMortReleaseID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim cCustomWeight As Decimal
    Public Property CustomWeight() As Decimal
        Get
            Return cCustomWeight
        End Get
        Set(ByVal Value As Decimal)
            If cCustomWeight <> Value Then
                cCustomWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim cCustomUnitPrice As Decimal
    Public Property CustomUnitPrice() As Decimal
        Get
            Return cCustomUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cCustomUnitPrice <> Value Then
                cCustomUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Dim cCustomAmount As Decimal
    Public Property CustomAmount() As Decimal
        Get
            Return cCustomAmount
        End Get
        Set(ByVal Value As Decimal)
            If cCustomAmount <> Value Then
                cCustomAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the row whose key is lKey, or the current InItemCustomID when none is passed. On
    ''' success the key is stored and the status becomes Loaded. Any failure wipes every field
    ''' through ClearData and returns False.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lInItemCustomID
            ' A fresh or cleared object has key -1, so calling this with no argument returns False
            ' at once, without an error message and without clearing data.
            If lKey < 0 Then Return False
        End If

        LoadFromDB = False

        ' LoadDataFromDB fills the private fields directly rather than through the setters, so
        ' loading never trips ChangeObjStatus.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lInItemCustomID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1

        End If

        ' The status is only set to Loaded after the data arrived. Calling ClearData on the
        ' failure path leaves it Initial instead.
        lObjStatus = SysObjStatusConstants.Loaded

        Exit Function
L1:
        ' Clearing on failure resets the key to -1 as well, so a later SaveToDB on this object
        ' would insert a new row instead of touching the one that failed to load.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString() '保存错误信息
        Return False


    End Function
    ''' <summary>
    ''' Loads a row as a template for a new record. It keeps all the field values but sets the
    ''' status to Initial, so the next SaveToDB inserts a copy. The new key returned by the insert
    ''' then replaces the copied InItemCustomID.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lInItemCustomID

        If lKey < 0 Then Return False

        ' When the requested row is already loaded and unchanged, the database read is skipped and
        ' only the status is switched. A Changed object with the same key is reloaded instead,
        ' which discards its unsaved edits.
        If lKey = lInItemCustomID And Me.lObjStatus = SysObjStatusConstants.Loaded Then
            lObjStatus = SysObjStatusConstants.Initial
            Return True
        End If


        If LoadFromDB(lKey) Then
            lObjStatus = SysObjStatusConstants.Initial
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Writes the object according to its status. Initial inserts every column and takes the key
    ''' the database assigns. Changed updates every column of the row keyed by InItemCustomID.
    ''' Loaded counts as success with nothing written.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQLLocal As String

        If G_objService.DB_IsConnect Then

            Select Case lObjStatus
                Case SysObjStatusConstants.Initial
                    strSQLLocal = GetInsertSQL() '写入所有项目

                    ' The key is taken from the return value of DB_GetInsertID. Only a positive
                    ' value counts as a successful insert.
                    lInItemCustomID = G_objService.DB_GetInsertID(strSQLLocal, False)

                    If lInItemCustomID > 0 Then
                        lObjStatus = SysObjStatusConstants.Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.Changed
                    strSQLLocal = GetUpdateSQL() '写入所有项目
                    If G_objService.DB_ExecUpdateSQL(strSQLLocal, False) Then
                        lObjStatus = SysObjStatusConstants.Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' An unchanged loaded record needs no write, so this returns True, which lets
                ' callers save without checking the status first.
                Case SysObjStatusConstants.Loaded
                    SaveToDB = True
                ' This catches Saved and any other value assigned through ObjStatus, none of which
                ' has a write path here.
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
        strErrorMsg = strErrorMsg & ErrorToString() '保存错误信息
        Return False
    End Function


    ''' <summary>
    ''' Deletes by lKey, or by the current InItemCustomID when none is passed. A key of -1 is
    ''' refused with a message and nothing is sent. After a successful delete the object is cleared,
    ''' so its key becomes -1 and a second call without an argument is refused.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        If lKey < 0 Then lKey = lInItemCustomID
        If lKey < 0 Then
            Dim functionReturnValue As Boolean
            functionReturnValue = False
            strErrorMsg = "请输入编号!"
            Delete = functionReturnValue
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then

            Dim strSQLLocal As String
            strSQLLocal = "Delete From WMSInItemCustom Where InItemCustomID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQLLocal, False) Then

                ' The status is set to Initial before clearing, and ClearData sets it to Initial
                ' again, so the object can be refilled and saved as a new row.
                lObjStatus = SysObjStatusConstants.Initial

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

        ' Only reached on success. On a failed delete the fields are left as they were, so the
        ' caller can retry.
        ClearData()

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString() '保存错误信息
        Return False
    End Function


    ''' <summary>
    ''' Copies every column of one row into the private fields. It converts numbers through
    ''' SB_MyVal, text through SB_MyTrim and dates through DB_MyDate. A missing row returns False
    ''' with no message. The recordset is closed on every exit path.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rsADO As Recordset
        rsADO = G_objService.DB_ExecSelectSQL("Select * From WMSInItemCustom Where InItemCustomID = " & lKey, False)

        ' An empty result means the key does not exist. LoadFromDB treats this as a failure and
        ' clears the object.
        If rsADO.EOF Then
            LoadDataFromDB = False
            rsADO.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        lInItemID = G_objService.SB_MyVal(rsADO.Fields("InItemID").Value)
        cCustomQty = G_objService.SB_MyVal(rsADO.Fields("CustomQty").Value)
        strCustomNo = G_objService.SB_MyTrim(rsADO.Fields("CustomNo").Value)
        strCustomCode = G_objService.SB_MyTrim(rsADO.Fields("CustomCode").Value)
        lCustomType = G_objService.SB_MyVal(rsADO.Fields("CustomType").Value)
        lCustomFlag = G_objService.SB_MyVal(rsADO.Fields("CustomFlag").Value)
        strCustomPsn = G_objService.SB_MyTrim(rsADO.Fields("CustomPsn").Value)
        dtCustomDate = G_objService.DB_MyDate(rsADO.Fields("CustomDate").Value)
        strCustomNote = G_objService.SB_MyTrim(rsADO.Fields("CustomNote").Value)
        strClearanceNo = G_objService.SB_MyTrim(rsADO.Fields("ClearanceNo").Value)
        strClearanceCode = G_objService.SB_MyTrim(rsADO.Fields("ClearanceCode").Value)
        lClearanceLow = G_objService.SB_MyVal(rsADO.Fields("ClearanceLow").Value)
        lClearanceType = G_objService.SB_MyVal(rsADO.Fields("ClearanceType").Value)
        lClearanceFlag = G_objService.SB_MyVal(rsADO.Fields("ClearanceFlag").Value)
        strClearancePsn = G_objService.SB_MyTrim(rsADO.Fields("ClearancePsn").Value)
        dtClearanceDate = G_objService.DB_MyDate(rsADO.Fields("ClearanceDate").Value)
        strClearanceNote = G_objService.SB_MyTrim(rsADO.Fields("ClearanceNote").Value)
        lInPreItemID = G_objService.SB_MyVal(rsADO.Fields("InPreItemID").Value)
        lOutPreItemID = G_objService.SB_MyVal(rsADO.Fields("OutPreItemID").Value)
        lPalletDtlID = G_objService.SB_MyVal(rsADO.Fields("PalletDtlID").Value)
        lOrderBillID = G_objService.SB_MyVal(rsADO.Fields("OrderBillID").Value)
        lCusOut1ID = G_objService.SB_MyVal(rsADO.Fields("CusOut1ID").Value)
        lCusOut2ID = G_objService.SB_MyVal(rsADO.Fields("CusOut2ID").Value)
        lCusOut3ID = G_objService.SB_MyVal(rsADO.Fields("CusOut3ID").Value)
        lMortgageID = G_objService.SB_MyVal(rsADO.Fields("MortgageID").Value)
        lMortReleaseID = G_objService.SB_MyVal(rsADO.Fields("MortReleaseID").Value)
        cCustomWeight = G_objService.SB_MyVal(rsADO.Fields("CustomWeight").Value)
        cCustomUnitPrice = G_objService.SB_MyVal(rsADO.Fields("CustomUnitPrice").Value)
        cCustomAmount = G_objService.SB_MyVal(rsADO.Fields("CustomAmount").Value)

        rsADO.Close()
        Exit Function
L0:
        ' The error handler may run before or after the recordset was opened, so it closes the
        ' recordset only if it exists and is still open.
        If Not rsADO Is Nothing AndAlso rsADO.State = ADODB.ObjectStateEnum.adStateOpen Then rsADO.Close()
        strErrorMsg = strErrorMsg & ErrorToString() '保存错误信息
        Return False
    End Function
    ''' <summary>
    ''' Builds an UPDATE that rewrites all columns except the key. Text is passed through
    ''' SB_FormatSQLString before quoting, dates are written as yyyy-MM-dd HH:mm:ss, and numbers are
    ''' appended as they are.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQLReturn As String

        strSQLReturn = "Update WMSInItemCustom Set "
        strSQLReturn = strSQLReturn & "InItemID=" & lInItemID & ","
        strSQLReturn = strSQLReturn & "CustomQty=" & cCustomQty & ","
        strSQLReturn = strSQLReturn & "CustomNo='" & G_objService.SB_FormatSQLString(strCustomNo) & "',"
        strSQLReturn = strSQLReturn & "CustomCode='" & G_objService.SB_FormatSQLString(strCustomCode) & "',"
        strSQLReturn = strSQLReturn & "CustomType=" & lCustomType & ","
        strSQLReturn = strSQLReturn & "CustomFlag=" & lCustomFlag & ","
        strSQLReturn = strSQLReturn & "CustomPsn='" & G_objService.SB_FormatSQLString(strCustomPsn) & "',"
        strSQLReturn = strSQLReturn & "CustomDate='" & Format(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLReturn = strSQLReturn & "CustomNote='" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSQLReturn = strSQLReturn & "ClearanceNo='" & G_objService.SB_FormatSQLString(strClearanceNo) & "',"
        strSQLReturn = strSQLReturn & "ClearanceCode='" & G_objService.SB_FormatSQLString(strClearanceCode) & "',"
        strSQLReturn = strSQLReturn & "ClearanceLow=" & lClearanceLow & ","
        strSQLReturn = strSQLReturn & "ClearanceType=" & lClearanceType & ","
        strSQLReturn = strSQLReturn & "ClearanceFlag=" & lClearanceFlag & ","
        strSQLReturn = strSQLReturn & "ClearancePsn='" & G_objService.SB_FormatSQLString(strClearancePsn) & "',"
        strSQLReturn = strSQLReturn & "ClearanceDate='" & Format(dtClearanceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLReturn = strSQLReturn & "ClearanceNote='" & G_objService.SB_FormatSQLString(strClearanceNote) & "',"
        strSQLReturn = strSQLReturn & "InPreItemID=" & lInPreItemID & ","
        strSQLReturn = strSQLReturn & "OutPreItemID=" & lOutPreItemID & ","
        strSQLReturn = strSQLReturn & "PalletDtlID=" & lPalletDtlID & ","
        strSQLReturn = strSQLReturn & "OrderBillID=" & lOrderBillID & ","
        strSQLReturn = strSQLReturn & "CusOut1ID=" & lCusOut1ID & ","
        strSQLReturn = strSQLReturn & "CusOut2ID=" & lCusOut2ID & ","
        strSQLReturn = strSQLReturn & "CusOut3ID=" & lCusOut3ID & ","
        strSQLReturn = strSQLReturn & "MortgageID=" & lMortgageID & ","
        strSQLReturn = strSQLReturn & "MortReleaseID=" & lMortReleaseID & ","
        strSQLReturn = strSQLReturn & "CustomWeight=" & cCustomWeight & ","
        strSQLReturn = strSQLReturn & "CustomUnitPrice=" & cCustomUnitPrice & ","
        strSQLReturn = strSQLReturn & "CustomAmount=" & cCustomAmount & ""
        ' The WHERE clause uses the in-memory key, so the key must still hold the loaded row's ID
        ' when a Changed object is saved.
        strSQLReturn = strSQLReturn & " Where InItemCustomID=" & lInItemCustomID
        GetUpdateSQL = strSQLReturn
    End Function
    ''' <summary>
    ''' Builds an INSERT of every column except InItemCustomID, which the database assigns and
    ''' SaveToDB reads back. The column list and the value list must stay in the same order and have
    ''' the same count.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQLReturn As String

        strSQLReturn = "Insert Into WMSInItemCustom ("
        strSQLReturn = strSQLReturn & "InItemID,"
        strSQLReturn = strSQLReturn & "CustomQty,"
        strSQLReturn = strSQLReturn & "CustomNo,"
        strSQLReturn = strSQLReturn & "CustomCode,"
        strSQLReturn = strSQLReturn & "CustomType,"
        strSQLReturn = strSQLReturn & "CustomFlag,"
        strSQLReturn = strSQLReturn & "CustomPsn,"
        strSQLReturn = strSQLReturn & "CustomDate,"
        strSQLReturn = strSQLReturn & "CustomNote,"
        strSQLReturn = strSQLReturn & "ClearanceNo,"
        strSQLReturn = strSQLReturn & "ClearanceCode,"
        strSQLReturn = strSQLReturn & "ClearanceLow,"
        strSQLReturn = strSQLReturn & "ClearanceType,"
        strSQLReturn = strSQLReturn & "ClearanceFlag,"
        strSQLReturn = strSQLReturn & "ClearancePsn,"
        strSQLReturn = strSQLReturn & "ClearanceDate,"
        strSQLReturn = strSQLReturn & "ClearanceNote,"
        strSQLReturn = strSQLReturn & "InPreItemID,"
        strSQLReturn = strSQLReturn & "OutPreItemID,"
        strSQLReturn = strSQLReturn & "PalletDtlID,"
        strSQLReturn = strSQLReturn & "OrderBillID,"
        strSQLReturn = strSQLReturn & "CusOut1ID,"
        strSQLReturn = strSQLReturn & "CusOut2ID,"
        strSQLReturn = strSQLReturn & "CusOut3ID,"
        strSQLReturn = strSQLReturn & "MortgageID,"
        strSQLReturn = strSQLReturn & "MortReleaseID,"
        strSQLReturn = strSQLReturn & "CustomWeight,"
        strSQLReturn = strSQLReturn & "CustomUnitPrice,"
        strSQLReturn = strSQLReturn & "CustomAmount"
        ' Values follow the same sequence as the column names above. Inserting a column in one
        ' list and not the other shifts every later value into the wrong column.
        strSQLReturn = strSQLReturn & ") Values("
        strSQLReturn = strSQLReturn & lInItemID & ","
        strSQLReturn = strSQLReturn & cCustomQty & ","
        strSQLReturn = strSQLReturn & "'" & G_objService.SB_FormatSQLString(strCustomNo) & "',"
        strSQLReturn = strSQLReturn & "'" & G_objService.SB_FormatSQLString(strCustomCode) & "',"
        strSQLReturn = strSQLReturn & lCustomType & ","
        strSQLReturn = strSQLReturn & lCustomFlag & ","
        strSQLReturn = strSQLReturn & "'" & G_objService.SB_FormatSQLString(strCustomPsn) & "',"
        strSQLReturn = strSQLReturn & "'" & Format(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLReturn = strSQLReturn & "'" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSQLReturn = strSQLReturn & "'" & G_objService.SB_FormatSQLString(strClearanceNo) & "',"
        strSQLReturn = strSQLReturn & "'" & G_objService.SB_FormatSQLString(strClearanceCode) & "',"
        strSQLReturn = strSQLReturn & lClearanceLow & ","
        strSQLReturn = strSQLReturn & lClearanceType & ","
        strSQLReturn = strSQLReturn & lClearanceFlag & ","
        strSQLReturn = strSQLReturn & "'" & G_objService.SB_FormatSQLString(strClearancePsn) & "',"
        strSQLReturn = strSQLReturn & "'" & Format(dtClearanceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLReturn = strSQLReturn & "'" & G_objService.SB_FormatSQLString(strClearanceNote) & "',"
        strSQLReturn = strSQLReturn & lInPreItemID & ","
        strSQLReturn = strSQLReturn & lOutPreItemID & ","
        strSQLReturn = strSQLReturn & lPalletDtlID & ","
        strSQLReturn = strSQLReturn & lOrderBillID & ","
        strSQLReturn = strSQLReturn & lCusOut1ID & ","
        strSQLReturn = strSQLReturn & lCusOut2ID & ","
        strSQLReturn = strSQLReturn & lCusOut3ID & ","
        strSQLReturn = strSQLReturn & lMortgageID & ","
        strSQLReturn = strSQLReturn & lMortReleaseID & ","
        strSQLReturn = strSQLReturn & cCustomWeight & ","
        strSQLReturn = strSQLReturn & cCustomUnitPrice & ","
        strSQLReturn = strSQLReturn & cCustomAmount & ""
        strSQLReturn = strSQLReturn & ")"
        GetInsertSQL = strSQLReturn
    End Function

    ''' <summary>
    ''' Resets the object to an empty, unsaved record. Keys and reference IDs become -1, quantities
    ''' and amounts become 0, text becomes empty, and both dates become 1900-01-01. The bCopy
    ''' argument does not change this result.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.Initial   '清除对象状态
        ' A key of -1 is what LoadFromDB, CopyFromDB and Delete treat as no current record.
        lInItemCustomID = -1
        lInItemID = -1
        cCustomQty = 0
        strCustomNo = ""
        strCustomCode = ""
        lCustomType = 0
        lCustomFlag = 0
        strCustomPsn = ""
        ' Dates get a fixed 1900-01-01 value instead of the type's default, so an insert of an
        ' untouched record writes 1900-01-01 00:00:00 to the date columns.
        dtCustomDate = CDate("1900-01-01")
        strCustomNote = ""
        strClearanceNo = ""
        strClearanceCode = ""
        lClearanceLow = 0
        lClearanceType = 0
        lClearanceFlag = 0
        strClearancePsn = ""
        dtClearanceDate = CDate("1900-01-01")
        strClearanceNote = ""
        lInPreItemID = -1
        lOutPreItemID = -1
        lPalletDtlID = -1
        lOrderBillID = -1
        lCusOut1ID = -1
        lCusOut2ID = -1
        lCusOut3ID = -1
        lMortgageID = -1
        lMortReleaseID = -1
        cCustomWeight = 0
        cCustomUnitPrice = 0
        cCustomAmount = 0
    End Sub
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Only a Loaded record becomes Changed. An Initial record stays Initial, so edits to a new
    ''' record still end in an INSERT. Changed and Saved are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.Initial
            Case SysObjStatusConstants.Changed
            Case SysObjStatusConstants.Loaded
                lObjStatus = SysObjStatusConstants.Changed
            Case SysObjStatusConstants.Saved
        End Select
    End Sub
    ''' <summary>
    ''' lObjStatus is set to 0 first, but SetDefaultNew runs ClearData, which sets it to Initial and
    ''' fills every field with its blank value.
    ''' </summary>
    Public Sub New()
        lObjStatus = 0
        strErrorMsg = ""
        bContentChange = False
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Checks whether the custom quantities recorded for an inbound item fit within its remaining
    ''' stock. When they do not, and an existing custom record is named, it clears that record's
    ''' flag and returns False. A DoInItemCustomID below 0 returns False without any update.
    ''' </summary>
    Public Function DoJudge(ByVal DoCustomQty As Decimal, ByVal DoInItemID As Integer, ByVal DoInItemCustomID As Integer) As Boolean
        Dim iCustomType As Integer, rs As Recordset, sql, sqlt As String
        iCustomType = GetCustomType(DoInItemID)
        ' The single value is (InItemQty - InItemOutQty) minus the sum of CustomQty over the
        ' item's custom rows, with no rows counted as 0. For example, stock 100 with 30 out and
        ' rows summing 80 gives 70 - 80 = -10, which fails the check.
        sql = "select (select InItemQty-InItemOutQty from WMSInItem where InItemID=" & DoInItemID & ")-(select case when sum(CustomQty) is null then 0 else sum(CustomQty) end from WMSInItemCustom where InItemID=" & DoInItemID
        ' The custom type selects which rows count. Type 1 counts only rows with CustomFlag=1.
        ' Type 2 counts only rows with both CustomFlag=1 and ClearanceFlag=1. Any other type
        ' counts every row.
        If iCustomType = 1 Then
            sql = sql & " and CustomFlag=1)"
        ElseIf iCustomType = 2 Then
            sql = sql & " and CustomFlag=1 and ClearanceFlag=1)"
        Else
            sql = sql & ")"
        End If

        rs = G_objService.DB_ExecSelectSQL(sql, False)
        If Not rs.EOF Then
            ' Only a negative remainder fails. A remainder of exactly 0, or no row at all, lets
            ' the function return True.
            If rs.Fields(0).Value < 0 Then
                If DoInItemCustomID < 0 Then
                    Return False
                End If
                sqlt = ""
                If iCustomType = 1 Then
                    ' For type 1, CustomFlag is reset on the named record. For type 2,
                    ' ClearanceFlag is reset instead. This removes that record from the sum that
                    ' DoJudge computes the next time.
                    sqlt = "update WMSInItemCustom set CustomFlag=0 where InItemCustomID=" & DoInItemCustomID
                ElseIf iCustomType = 2 Then
                    sqlt = "update WMSInItemCustom set ClearanceFlag=0 where InItemCustomID=" & DoInItemCustomID
                End If
                G_objService.DB_ExecUpdateSQL(sqlt, False)
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Checks the item with DoJudge, then lowers WMSInItem.InItemQtyCus1 by DoCustomQty. When the
    ''' item cannot be loaded, the starting value is 0.
    ''' </summary>
    Public Function DoEntry(ByVal DoCustomQty As Decimal, ByVal DoInItemID As Integer, ByVal DoInItemCustomID As Integer) As Boolean
        Dim rs As Recordset, sql As String
        Dim objInItem As New WMSInItem, lInItemQtyCus1 As Integer
        objInItem.SetService(G_objService)
        lInItemQtyCus1 = 0
        ' The current InItemQtyCus1 is read before DoJudge runs, because DoJudge may already
        ' update WMSInItemCustom and the new value is computed from this read.
        If objInItem.LoadFromDB(DoInItemID) Then
            lInItemQtyCus1 = objInItem.InItemQtyCus1
        End If
        If Not DoJudge(DoCustomQty, DoInItemID, DoInItemCustomID) Then
            Return False
        End If
        ' The new value is computed here and written as a literal, not as a column expression. For
        ' example, InItemQtyCus1 of 100 and DoCustomQty of 30 writes 70. A failure of this UPDATE
        ' is not reported, and True is returned either way.
        sql = "update WMSInItem set InItemQtyCus1=" & lInItemQtyCus1 - DoCustomQty & " where InItemID=" & DoInItemID
        G_objService.DB_ExecUpdateSQL(sql, False)
        Return True
    End Function
    ''' <summary>
    ''' Looks up the custom type of the item's material through a subquery on InItemCargoNo. It also
    ''' copies that type onto the WMSInItem row as a side effect, so even a read changes the
    ''' database.
    ''' </summary>
    Public Function GetCustomType(ByVal DoInItemID As Integer) As Integer
        Dim rs As Recordset, sql As String, iCustomType As Integer
        sql = "select CustomType from MTMaterial where MaterialNo=(select InItemCargoNo from WMSInItem where InItemID=" & DoInItemID & ")"
        rs = G_objService.DB_ExecSelectSQL(sql, False)
        ' When no material row matches, iCustomType keeps its default of 0. That 0 is written to
        ' WMSInItem and returned, which DoJudge treats as counting all rows.
        If Not rs.EOF Then
            iCustomType = rs.Fields(0).Value
        End If
        sql = "update WMSInItem set CustomType=" & iCustomType & " where InItemID=" & DoInItemID
        G_objService.DB_ExecUpdateSQL(sql, False)
        Return iCustomType
    End Function
    ''' <summary>
    ''' Returns the item's remaining stock, InItemQty minus InItemOutQty, as an Integer. It returns
    ''' 0 when the item row does not exist.
    ''' </summary>
    Public Function Getkc(ByVal DoInItemID As Integer) As Integer
        Dim rs As Recordset, sql As String, iCustomType As Integer
        sql = "select InItemQty-InItemOutQty from WMSInItem where InItemID=" & DoInItemID
        rs = G_objService.DB_ExecSelectSQL(sql, False)
        If Not rs.EOF Then
            iCustomType = rs.Fields(0).Value
        End If
        Return iCustomType
    End Function
    ''' <summary>
    ''' Sets the first customs quantity of an inbound item to its full InItemQty, but only when that
    ''' quantity is still 0 and no WMSInItemCustom rows exist yet. This keeps the call from
    ''' overwriting quantities once custom records exist.
    ''' </summary>
    Public Sub SetInItemCus(ByVal InItemID As Integer)
        Dim objInItem As New WMSInItem, rs As Recordset, sql As String
        objInItem.SetService(G_objService)
        If objInItem.LoadFromDB(InItemID) Then
            ' A nonzero InItemQtyCus1 means the quantity was already set or adjusted, for example
            ' by DoEntry, so the item is left alone.
            If objInItem.InItemQtyCus1 = 0 Then
                sql = "select count(*) from WMSInItemCustom where InItemID=" & InItemID
                rs = G_objService.DB_ExecSelectSQL(sql, False)
                If Not rs.EOF Then
                    If rs.Fields(0).Value = 0 Then
                        objInItem.InItemQtyCus1 = objInItem.InItemQty
                        ' The save goes through WMSInItem.SaveToDB, and a failure is recorded only
                        ' in this object's ErrorMessage. The sub returns nothing, so callers must
                        ' check that message themselves.
                        If Not objInItem.SaveToDB() Then
                            strErrorMsg = "没有此货物！"
                        End If
                    End If
                End If
            End If
        End If

    End Sub
End Class
