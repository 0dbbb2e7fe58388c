''' <summary>
''' Holds one row of the SvcConDetail table in memory and keeps it in step with the database through
''' a small status machine. A new or cleared object is New, LoadFromDB marks it Loaded, and any data
''' setter that really changes a value moves Loaded to Modified through ChangeObjStatus. SaveToDB
''' then inserts a New row, updates a Modified one or does nothing for Loaded, and after a write
''' asks SvcConBill to recompute the totals of the parent ConBillID. Delete removes the row and,
''' when it has an HBill, lowers ConQtyCount on the linked SvcOrderQuantity row, while LoadDefault
''' copies quantities and texts from that HBill's order data. SetService must run first, since every
''' database step goes through G_objService.
''' </summary>
Public Class SvcConDetail
    Inherits CalvoBex.SysBaseCargo


    '* 对象管理
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text for the caller, read through ErrorMessage. The Error_Handle blocks append the
    ''' ErrorToString text to it rather than replace it, so a message set just before a GoTo comes
    ''' first in the result.
    ''' </summary>
    Private strErrorMsg As String


    '* 定义数据表中所有字段
    Private lConDetailID As Integer
    ''' <summary>
    ''' These fields mirror the table columns one to one; LoadDataFromDB, GetInsertSQL, GetUpdateSQL
    ''' and ClearData each list them, and a new column has to be added in all four.
    ''' </summary>
    Dim lConBillID As Integer
    Dim strConBLCode As String
    Dim lConQty As Integer
    Dim cConWt As Decimal
    Dim cConVol As Decimal
    Dim strConPackage As String
    Dim strCargoNameC As String
    Dim strMark As String
    Dim strConDetailNote As String
    ''' <summary>
    ''' strCustomerNo has no public property: it is filled only from the stored row or by
    ''' LoadDefault, and CheckCustomerName uses it to look up a missing customer name before a save.
    ''' </summary>
    Dim strCustomerNo As String
    Dim strCustomerName As String
    Dim strSubDRCode As String
    Dim lHBillID As Integer
    Dim cConRealWt As Decimal
    Dim strPackageNo As String
    Dim lOrderBillID As Integer
    Dim strConStockCode As String
    Dim cItemLength As Decimal
    Dim cItemWidth As Decimal
    Dim cItemHeight As Decimal
    Dim strOrderCode As String
    Dim strHSCode As String

    ''' <summary>
    ''' Starting from ClearData makes a fresh object New with ID -1, so a first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the shared service only when it reports a live connection; on False G_objService is
    ''' left as it was. The load, save and delete methods all call G_objService, so this has to be
    ''' called first.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' The setter writes the status directly, without the change tracking of the data setters, so a
    ''' caller can force an object to Modified or New and thereby change what SaveToDB does.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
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
    ''' Unlike the other data setters this one never calls ChangeObjStatus. The ID is the key in the
    ''' Where clause of GetUpdateSQL, so changing it on a Loaded object affects a later save only
    ''' once some other field marks the object Modified.
    ''' </summary>
    Public Property ConDetailID() As Integer
        Get
            ConDetailID = lConDetailID
        End Get
        Set(ByVal Value As Integer)
            lConDetailID = Value
        End Set
    End Property

    ''' <summary>
    ''' Each data setter follows this pattern: assigning an equal value does nothing, a different
    ''' value is stored and ChangeObjStatus turns Loaded into Modified. For example, setting
    ''' ConBillID from 12 to 12 leaves a Loaded object Loaded, while 12 to 15 makes the next
    ''' SaveToDB run an update.
    ''' </summary>
    Public Property ConBillID() As Integer
        Get
            ConBillID = lConBillID
        End Get
        Set(ByVal Value As Integer)
            If lConBillID <> Value Then
                lConBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConBLCode() As String
        Get
            ConBLCode = strConBLCode
        End Get
        Set(ByVal Value As String)
            ' With the Visual Basic string operator, Nothing and an empty string compare equal, so
            ' replacing one with the other does not mark the object modified.
            If strConBLCode <> Value Then
                strConBLCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConQty() As Integer
        Get
            ConQty = lConQty
        End Get
        Set(ByVal Value As Integer)
            If lConQty <> Value Then
                lConQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConWt() As Decimal
        Get
            ConWt = cConWt
        End Get
        Set(ByVal Value As Decimal)
            If cConWt <> Value Then
                cConWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConVol() As Decimal
        Get
            ConVol = cConVol
        End Get
        Set(ByVal Value As Decimal)
            If cConVol <> Value Then
                cConVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConPackage() As String
        Get
            ConPackage = strConPackage
        End Get
        Set(ByVal Value As String)
            If strConPackage <> Value Then
                strConPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoNameC() As String
        Get
            CargoNameC = strCargoNameC
        End Get
        Set(ByVal Value As String)
            If strCargoNameC <> Value Then
                strCargoNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mark() As String
        Get
            Mark = strMark
        End Get
        Set(ByVal Value As String)
            If strMark <> Value Then
                strMark = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConDetailNote() As String
        Get
            ConDetailNote = strConDetailNote
        End Get
        Set(ByVal Value As String)
            If strConDetailNote <> Value Then
                strConDetailNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerName() As String
        Get
            CustomerName = strCustomerName
        End Get
        Set(ByVal Value As String)
            If strCustomerName <> Value Then
                strCustomerName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubDRCode() As String
        Get
            SubDRCode = strSubDRCode
        End Get
        Set(ByVal Value As String)
            If strSubDRCode <> Value Then
                strSubDRCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConRealWt() As Decimal
        Get
            ConRealWt = cConRealWt
        End Get
        Set(ByVal Value As Decimal)
            If cConRealWt <> Value Then
                cConRealWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageNo() As String
        Get
            PackageNo = strPackageNo
        End Get
        Set(ByVal Value As String)
            If strPackageNo <> Value Then
                strPackageNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConStockCode() As String
        Get
            ConStockCode = strConStockCode
        End Get
        Set(ByVal Value As String)
            If strConStockCode <> Value Then
                strConStockCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemLength() As Decimal
        Get
            ItemLength = cItemLength
        End Get
        Set(ByVal Value As Decimal)
            If cItemLength <> Value Then
                cItemLength = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemWidth() As Decimal
        Get
            ItemWidth = cItemWidth
        End Get
        Set(ByVal Value As Decimal)
            If cItemWidth <> Value Then
                cItemWidth = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemHeight() As Decimal
        Get
            ItemHeight = cItemHeight
        End Get
        Set(ByVal Value As Decimal)
            If cItemHeight <> Value Then
                cItemHeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderCode() As String
        Get
            OrderCode = strOrderCode
        End Get
        Set(ByVal Value As String)
            If strOrderCode <> Value Then
                strOrderCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HSCode() As String
        Get
            HSCode = strHSCode
        End Get
        Set(ByVal Value As String)
            If strHSCode <> Value Then
                strHSCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loads the row with key lKey, or with the current ConDetailID when lKey is omitted or
    ''' negative. A cleared object has ID -1, so calling this without a key on it returns False at
    ''' once without touching strErrorMsg.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo Error_Handle

        If lKey < 0 Then
            lKey = lConDetailID
        End If

        If lKey < 0 Then
            LoadFromDB = False

            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the fields but not the ID or the status; both are set here only
            ' after the row was found.
            If LoadDataFromDB(lKey) Then
                lConDetailID = lKey
                LoadFromDB = True
            Else

                ' A missing row also lands in Error_Handle, which clears the object, so a failed
                ' load never leaves the previous row's values in the fields.
                GoTo Error_Handle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Error_Handle
        End If

        ' Only a successful load reaches this line; from here on a changing setter switches the
        ' object to Modified.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusLoaded
        Exit Function

Error_Handle:
        ' ClearData also sets the status to New and every ID to -1.
        Me.ClearData()

        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function


    ''' <summary>
    ''' Turns the object into a copy of an existing row that SaveToDB will insert as a new record:
    ''' fields come from row lKey, the ID becomes -1 and the status New.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lConDetailID
        End If

        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' The object already holds this line unedited, so the reload is skipped. lConDetailID
        ' becomes -1 as after a reload, and SaveToDB sets the new insert ID.
        If (lKey = lConDetailID) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusLoaded) Then
            lConDetailID = -1
            ' 同一记录,直接改变状态即可
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusNew
            CopyFromDB = True
            Exit Function
        End If

        ' Any other case goes through a full load; on failure LoadFromDB has already cleared the
        ' object and written strErrorMsg.
        If LoadFromDB(lKey) Then
            lConDetailID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    '****************************************************
    '*功能:存储类对象到数据库
    '*出口参数: True-成功,False-失败(strErrorMsg记录)
    '****************************************************
    Public Function SaveToDB() As Boolean
        On Error GoTo Error_Handle
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            ' The status picks the action: New inserts, Modified updates, Loaded is already in
            ' step and counts as success, and any other status, such as Deleted, fails with a
            ' message.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusNew

                    ' Runs before the SQL is built so that a customer name looked up from
                    ' strCustomerNo is written in the same statement.
                    CheckCustomerName()

                    strSQL = GetInsertSQL()
                    ' The returned value becomes the row's key; only a value above 0 counts as a
                    ' successful insert, and a later update then targets this row.
                    lConDetailID = G_objService.DB_GetInsertID(strSQL)
                    If lConDetailID > 0 Then
                        ' After the insert the parent bill's totals are recomputed through
                        ' UpdateOther; when ConBillID is 0 or less that step is skipped, and its
                        ' result does not affect the value SaveToDB returns.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusLoaded
                        SaveToDB = True

                        ' 回写数据
                        UpdateOther(lConBillID)
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo Error_Handle
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusModified

                    CheckCustomerName()

                    strSQL = GetUpdateSQL()
                    ' The Boolean result of DB_ExecUpdateSQL decides success; the Where clause
                    ' uses lConDetailID, so the object has to hold the key of the row it was
                    ' loaded from.
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusLoaded
                        SaveToDB = True
                        ' 回写数据
                        UpdateOther(lConBillID)
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo Error_Handle
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusLoaded
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo Error_Handle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Error_Handle
        End If
        Exit Function

Error_Handle:
        ' Both the explicit failures above and runtime errors end here; the ErrorToString text is
        ' appended after any message already set.
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the row with key lKey, or with the current ConDetailID when lKey is omitted or
    ''' negative. The work is done by VanDelConDetail, and on success the object is cleared, so it
    ''' ends New with ID -1 whatever it held before.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo Error_Handle

        If lKey < 0 Then
            lKey = lConDetailID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' VanDelConDetail reloads row lKey into this object first, so unsaved edits are
            ' replaced by the stored values even when the delete itself fails.
            Delete = VanDelConDetail(lKey)

            If Delete Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusNew
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Error_Handle
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Error_Handle
        End If

        ClearData()
        Exit Function

Error_Handle:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads one row by key with a Select *; when no row is found it returns False before any field
    ''' is assigned. The recordset is closed on each path, and the error path checks it for Nothing
    ''' first, since the error may occur before it was assigned.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        '*功能:从数据库中装载
        '*入口参数:lKey-编号
        On Error GoTo Error_Handle
        Dim strSQL As String
        Dim adrTemp As ADODB.Recordset

        strSQL = "Select * From SvcConDetail Where ConDetailID = " + CStr(lKey)
        adrTemp = G_objService.DB_ExecSelectSQL(strSQL)

        If adrTemp.EOF Then
            LoadDataFromDB = False
            adrTemp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' The column names read here must match those in GetInsertSQL and GetUpdateSQL;
        ' ConDetailID itself is not read back, because LoadFromDB sets it from the key.
        lConBillID = G_objService.SB_MyVal((adrTemp.Fields("ConBillID").Value))
        strConBLCode = G_objService.SB_MyTrim((adrTemp.Fields("ConBLCode").Value))
        lConQty = G_objService.SB_MyVal((adrTemp.Fields("ConQty").Value))
        cConWt = G_objService.SB_MyVal((adrTemp.Fields("ConWt").Value))
        cConVol = G_objService.SB_MyVal((adrTemp.Fields("ConVol").Value))
        strConPackage = G_objService.SB_MyTrim((adrTemp.Fields("ConPackage").Value))
        strCargoNameC = G_objService.SB_MyTrim((adrTemp.Fields("CargoNameC").Value))
        strMark = G_objService.SB_MyTrim((adrTemp.Fields("Mark").Value))
        strConDetailNote = G_objService.SB_MyTrim((adrTemp.Fields("ConDetailNote").Value))
        strCustomerNo = G_objService.SB_MyTrim((adrTemp.Fields("CustomerNo").Value))
        strCustomerName = G_objService.SB_MyTrim((adrTemp.Fields("CustomerName").Value))
        strSubDRCode = G_objService.SB_MyTrim((adrTemp.Fields("SubDRCode").Value))
        lHBillID = G_objService.SB_MyVal((adrTemp.Fields("HBillID").Value))
        cConRealWt = G_objService.SB_MyVal((adrTemp.Fields("ConRealWt").Value))
        strPackageNo = G_objService.SB_MyTrim((adrTemp.Fields("PackageNo").Value))
        lOrderBillID = G_objService.SB_MyVal((adrTemp.Fields("OrderBillID").Value))
        strConStockCode = G_objService.SB_MyTrim((adrTemp.Fields("ConStockCode").Value))
        cItemLength = G_objService.SB_MyVal((adrTemp.Fields("ItemLength").Value))
        cItemWidth = G_objService.SB_MyVal((adrTemp.Fields("ItemWidth").Value))
        cItemHeight = G_objService.SB_MyVal((adrTemp.Fields("ItemHeight").Value))
        strOrderCode = G_objService.SB_MyTrim((adrTemp.Fields("OrderCode").Value))
        strHSCode = G_objService.SB_MyTrim((adrTemp.Fields("HSCode").Value))
        adrTemp.Close()

        Exit Function

Error_Handle:
        strErrorMsg = strErrorMsg + ErrorToString()
        If Not adrTemp Is Nothing AndAlso adrTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then adrTemp.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds one Update statement for every column except the key. Text values pass through
    ''' SB_FormatSQLString and are wrapped in single quotes, numbers are written with CStr and no
    ''' quotes. For example, with ConDetailID 7 and ConQty 3 the text contains ConQty=3 and ends
    ''' with Where ConDetailID=7.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcConDetail Set "
        strSQL = strSQL + "ConBillID=" + CStr(lConBillID) + ","
        strSQL = strSQL + "ConBLCode='" + G_objService.SB_FormatSQLString(strConBLCode) + "',"
        strSQL = strSQL + "ConQty=" + CStr(lConQty) + ","
        strSQL = strSQL + "ConWt=" + CStr(cConWt) + ","
        strSQL = strSQL + "ConVol=" + CStr(cConVol) + ","
        strSQL = strSQL + "ConPackage='" + G_objService.SB_FormatSQLString(strConPackage) + "',"
        strSQL = strSQL + "CargoNameC='" + G_objService.SB_FormatSQLString(strCargoNameC) + "',"
        strSQL = strSQL + "Mark='" + G_objService.SB_FormatSQLString(strMark) + "',"
        strSQL = strSQL + "ConDetailNote='" + G_objService.SB_FormatSQLString(strConDetailNote) + "',"
        strSQL = strSQL + "CustomerNo='" + G_objService.SB_FormatSQLString(strCustomerNo) + "',"
        strSQL = strSQL + "CustomerName='" + G_objService.SB_FormatSQLString(strCustomerName) + "',"
        strSQL = strSQL + "SubDRCode='" + G_objService.SB_FormatSQLString(strSubDRCode) + "',"
        strSQL = strSQL + "HBillID=" + CStr(lHBillID) + ","
        strSQL = strSQL + "ConRealWt=" + CStr(cConRealWt) + ","
        strSQL = strSQL + "PackageNo='" + G_objService.SB_FormatSQLString(strPackageNo) + "',"
        strSQL = strSQL + "OrderBillID=" + CStr(lOrderBillID) + ","
        strSQL = strSQL + "ConStockCode='" + G_objService.SB_FormatSQLString(strConStockCode) + "',"
        strSQL = strSQL + "ItemLength=" + CStr(cItemLength) + ","
        strSQL = strSQL + "ItemWidth=" + CStr(cItemWidth) + ","
        strSQL = strSQL + "ItemHeight=" + CStr(cItemHeight) + ","
        strSQL = strSQL + "OrderCode='" + G_objService.SB_FormatSQLString(strOrderCode) + "',"
        strSQL = strSQL + "HSCode='" + G_objService.SB_FormatSQLString(strHSCode) + "'"

        strSQL = strSQL + " Where ConDetailID=" + CStr(lConDetailID)

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds the Insert with the same columns and order as GetUpdateSQL, leaving ConDetailID out
    ''' so the database assigns it; the Values list has one item per column and must stay in the
    ''' same order as the column list.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcConDetail ("
        strSQL = strSQL + "ConBillID,"
        strSQL = strSQL + "ConBLCode,"
        strSQL = strSQL + "ConQty,"
        strSQL = strSQL + "ConWt,"
        strSQL = strSQL + "ConVol,"
        strSQL = strSQL + "ConPackage,"
        strSQL = strSQL + "CargoNameC,"
        strSQL = strSQL + "Mark,"
        strSQL = strSQL + "ConDetailNote,"
        strSQL = strSQL + "CustomerNo,"
        strSQL = strSQL + "CustomerName,"
        strSQL = strSQL + "SubDRCode,"
        strSQL = strSQL + "HBillID,"
        strSQL = strSQL + "ConRealWt,"
        strSQL = strSQL + "PackageNo,"
        strSQL = strSQL + "OrderBillID,"
        strSQL = strSQL + "ConStockCode,"
        strSQL = strSQL + "ItemLength,"
        strSQL = strSQL + "ItemWidth,"
        strSQL = strSQL + "ItemHeight,"
        strSQL = strSQL + "OrderCode,"
        strSQL = strSQL + "HSCode"
        strSQL = strSQL + ") Values("
        strSQL = strSQL + CStr(lConBillID) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strConBLCode) + "',"
        strSQL = strSQL + CStr(lConQty) + ","
        strSQL = strSQL + CStr(cConWt) + ","
        strSQL = strSQL + CStr(cConVol) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strConPackage) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strCargoNameC) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMark) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strConDetailNote) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strCustomerNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strCustomerName) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strSubDRCode) + "',"
        strSQL = strSQL + CStr(lHBillID) + ","
        strSQL = strSQL + CStr(cConRealWt) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strPackageNo) + "',"
        strSQL = strSQL + CStr(lOrderBillID) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strConStockCode) + "',"
        strSQL = strSQL + CStr(cItemLength) + ","
        strSQL = strSQL + CStr(cItemWidth) + ","
        strSQL = strSQL + CStr(cItemHeight) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strOrderCode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strHSCode) + "'"

        strSQL = strSQL + ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty value: IDs to -1, counts and measures to 0, texts to empty,
    ''' and the status to New. The -1 IDs are what LoadFromDB and Delete detect with their lKey &lt;
    ''' 0 test as an object without a key.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusNew

        lConDetailID = -1
        lConBillID = -1
        strConBLCode = ""
        lConQty = 0
        cConWt = 0
        cConVol = 0
        strConPackage = ""
        strCargoNameC = ""
        strMark = ""
        strConDetailNote = ""
        strCustomerNo = ""
        strCustomerName = ""
        strSubDRCode = ""
        lHBillID = -1
        cConRealWt = 0
        strPackageNo = ""
        lOrderBillID = -1
        strConStockCode = ""
        cItemLength = 0
        cItemWidth = 0
        cItemHeight = 0
        strOrderCode = ""
        strHSCode = ""

    End Sub

    Private Sub SetDefaultNew()
        Me.ClearData()
    End Sub

    ''' <summary>
    ''' Only Loaded changes, to Modified; New stays New so that SaveToDB still inserts, Modified
    ''' stays Modified, and Deleted is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusNew
                ' 没有需要改变的
            Case CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusLoaded
                ' 已经被装载,改变为已修改
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusModified
            Case CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusModified
                ' 没有需要改变的
            Case CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusDeleted
                ' 已删除
        End Select
    End Sub
    ''' <summary>
    ''' Prepares the detail from an HBill: it first makes sure row lConDtlID is loaded, then, when
    ''' lHBLID is above 0, overwrites quantities and texts with values from that HBill's order
    ''' records. It returns False only when the load fails; an HBill with no matching rows leaves
    ''' the loaded values and still returns True.
    ''' </summary>
    Public Function LoadDefault(ByVal lConDtlID As Integer, ByVal lHBLID As Integer, Optional ByVal lIndex As Integer = -1) As Boolean

        ' A reload is skipped only when the object already holds this ID in Loaded status; a
        ' Modified object is reloaded, which drops its unsaved edits.
        If ((lConDetailID <> lConDtlID) Or (lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatusLoaded)) Then
            If Not LoadFromDB(lConDtlID) Then
                strErrorMsg = "装载数据错误!"
                LoadDefault = False
                Exit Function
            End If
        End If

        If lHBLID > 0 Then

            Dim adrTemp As ADODB.Recordset
            Dim strSQL As String

            ' 装载订舱单数据
            strSQL = "Select MBLCode,DRCode,CustomerNo,CargoNameC,BLCode,QuantityCount,WeightCount,VolumnCount,Package,PackageNo,CargoName,Mark,Consignee,HBLNote From SvcHBill,SvcOrderBill,SvcOrderCustomer,SvcOrderQuantity,SvcOrderCargoName,SvcOrderShipper "
            ' The inner joins through OrderBillID, OrderCustomerID, OrderShipperID,
            ' OrderQuantityID and OrderCargoNameID mean an HBill missing any of these links yields
            ' no row, and the fields below then stay unchanged.
            strSQL = strSQL + " Where SvcHBill.OrderBillID=SvcOrderBill.OrderBillID And SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcHBill.OrderShipperID = SvcOrderShipper.OrderShipperID"
            strSQL = strSQL + " And SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And SvcHBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID And SvcHBill.HBillID=" + CStr(lHBLID)

            adrTemp = G_objService.DB_ExecSelectSQL(strSQL)

            If Not adrTemp.EOF Then

                ' Every value below marks the object modified, but only when it differs.
                ConBLCode = G_objService.SB_MyTrim(adrTemp.Fields("DRCode").Value)
                ' The BLCode column is stored as SubDRCode, while the line before stores DRCode as
                ' ConBLCode.
                SubDRCode = G_objService.SB_MyTrim(adrTemp.Fields("BLCode").Value)
                ConQty = G_objService.SB_MyVal(adrTemp.Fields("QuantityCount").Value)
                ConWt = G_objService.SB_MyVal(adrTemp.Fields("WeightCount").Value)
                ' WeightCount fills both ConWt and ConRealWt, so the two are equal right after
                ' this call.
                ConRealWt = G_objService.SB_MyVal(adrTemp.Fields("WeightCount").Value)
                ConVol = G_objService.SB_MyVal(adrTemp.Fields("VolumnCount").Value)
                ConPackage = G_objService.SB_MyTrim(adrTemp.Fields("Package").Value)
                PackageNo = G_objService.SB_MyTrim(adrTemp.Fields("PackageNo").Value)
                CargoNameC = G_objService.SB_MyTrim(adrTemp.Fields("CargoName").Value)
                Mark = G_objService.SB_MyTrim(adrTemp.Fields("Mark").Value)
                ' CustomerNo has no property setter, so the compare-then-mark step of the setters
                ' is done by hand here.
                If strCustomerNo <> G_objService.SB_MyTrim(adrTemp.Fields("CustomerNo").Value) Then
                    strCustomerNo = G_objService.SB_MyTrim(adrTemp.Fields("CustomerNo").Value)
                    ChangeObjStatus()
                End If
                CustomerName = G_objService.SB_MyTrim(adrTemp.Fields("Consignee").Value)
                ' Setting HBillID links the detail to the HBill whose order quantity
                ' VanDelConDetail later lowers on delete.
                HBillID = lHBLID

            End If

        End If
        LoadDefault = True

    End Function
    ''' <summary>
    ''' Recomputes the parent bill's totals through SvcConBill.SetConBillTotal using the field
    ''' lConBillID; lKey only decides whether to run, and a value of 0 or less skips it. It returns
    ''' True in every case.
    ''' </summary>
    Private Function UpdateOther(ByVal lKey As Integer) As Boolean
        Dim objDetail As New SvcConBill

        If lKey > 0 Then
            objDetail.SetService(G_objService)

            ' 排舱单量
            objDetail.SetConBillTotal(lConBillID)

        End If

        UpdateOther = True

    End Function
    ''' <summary>
    ''' Fills an empty customer name from MT_GetFieldContent with the customer number; a name
    ''' already set is kept, and an empty number leaves the name empty.
    ''' </summary>
    Private Sub CheckCustomerName()
        If strCustomerName = "" And strCustomerNo <> "" Then
            strCustomerName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.enuMTCustomer, strCustomerNo)
        End If
    End Sub
    ' 根据订舱更新排舱量
    Private Function VanDelConDetail(ByVal lConDetailID As Integer) As Boolean
        Dim strSql As String
        Dim adrTemp As ADODB.Recordset
        Dim lAvailVol As Integer

        VanDelConDetail = False

        If LoadFromDB(lConDetailID) Then

            strSql = "Delete SvcConDetail Where ConDetailID= " + CStr(lConDetailID)
            G_objService.DB_ExecSelectSQL(strSql)

            '更新订舱量
            VanDelConDetail = True

            ' Returning the quantity needs an HBill; without one, or when the HBill has no order
            ' quantity row, the delete is not undone and strErrorMsg holds a note.
            If lHBillID > 0 Then

                adrTemp = G_objService.DB_ExecSelectSQL("Select SvcHBill.OrderQuantityID,QuantityCount,ConQtyCount From SvcHBill,SvcOrderQuantity Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And (SvcHBill.HBillID=" + CStr(lHBillID) + ")")

                If Not adrTemp.EOF Then
                    ' Worked example: ConQtyCount 10 and a deleted line of 4 leave 6; ConQtyCount
                    ' 3 and a line of 5 would give -2, which is clamped to 0 and logged through
                    ' Sys_WriteDebug.
                    lAvailVol = G_objService.SB_MyVal(adrTemp.Fields("ConQtyCount").Value) - lConQty

                    If lAvailVol < 0 Then
                        lAvailVol = 0
                        G_objService.Sys_WriteDebug("VanRemoveHBill", "ConQtyCount=" + CStr(G_objService.SB_MyVal(adrTemp.Fields("ConQtyCount").Value)) + " DtlCount=" + CStr(lConQty))
                    End If

                    ' The order quantity row is addressed by the OrderQuantityID read from the
                    ' same join, so only this HBill's quantity changes.
                    G_objService.DB_ExecUpdateSQL("Update SvcOrderQuantity Set ConQtyCount=" + CStr(lAvailVol) + " Where OrderQuantityID=" + CStr(G_objService.SB_MyVal(adrTemp.Fields("OrderQuantityID").Value)))

                    ' The bill totals are recomputed after the delete and the quantity update,
                    ' using lConBillID from the loaded row.
                    UpdateOther(lConDetailID)

                    VanDelConDetail = True
                Else
                    strErrorMsg = "VAN HBL Not Exist!"
                    UpdateOther(lConDetailID)
                End If
            Else
                strErrorMsg = "VAN must with HBL!"
                UpdateOther(lConDetailID)
            End If
        End If
    End Function

End Class
