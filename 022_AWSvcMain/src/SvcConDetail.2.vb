' Represents one row of the SvcConDetail table as an object with a change-tracking status, and
' moves it between memory and the database through the G_objService object. The property setters
' mark a loaded object as updated only when a value really changes. LoadFromDB reads a row and
' resets the status to normal. SaveToDB chooses insert or update from that status and then has
' SvcConBill recompute the parent bill's totals. LoadDefault fills fields from a house bill and
' its order tables, and Delete removes the row and lowers the consumed quantity on the linked
' order quantity record.
Imports CalvoBex
Imports ADODB
Imports Fennoza.AWSysScript


Public Class SvcConDetail
    Inherits SysBaseCargo


    ''' <summary>
    ''' Lifecycle state that drives SaveToDB: New means insert, Updated means update, Normal means
    ''' nothing to write. ChangeObjStatus moves Normal to Updated.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Accumulates error text, and failing paths append ErrorToString() to it. ClearData does not
    ''' reset it, so text from earlier failures stays in front of newer messages.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key, where -1 means no stored row. The insert in SaveToDB assigns it, and LoadFromDB,
    ''' CopyFromDB and Delete take it as their default key.
    ''' </summary>
    Private lConDetailID As Integer
    ''' <summary>
    ''' Parent bill key. After each successful insert or update, SaveToDB passes it to UpdateOther
    ''' so the bill's totals are recomputed.
    ''' </summary>
    Private lConBillID As Integer
    Private strConBLCode As String
    Private lConQty As Integer
    Private cConWt As Decimal
    Private cConVol As Decimal
    Private strConPackage As String
    Private strCargoNameC As String
    Private strMark As String
    Private strConDetailNote As String
    ''' <summary>
    ''' Has no public property. Only the database row or LoadDefault fills it, and CheckCustomerName
    ''' uses it to look up a missing customer name.
    ''' </summary>
    Private strCustomerNo As String
    Private strCustomerName As String
    Private strSubDRCode As String

    ''' <summary>
    ''' House bill key, -1 after ClearData. When it is above zero, deleting this row returns its
    ''' ConQty to the house bill's order quantity record.
    ''' </summary>
    Private lHBillID As Integer
    Private cConRealWt As Decimal
    Private strPackageNo As String
    Private lOrderBillID As Integer
    Private strConStockCode As String
    Private cItemLength As Decimal
    Private cItemWidth As Decimal
    Private cItemHeight As Decimal

    ''' <summary>
    ''' The object starts blank with status New, so the first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

#Region "  --- Tables ---"


#End Region

#Region "  --- Form ---"


#End Region
#Region "  --- Properties/Functions ---"

    ''' <summary>
    ''' Stores the service only when it reports a live database connection. On False, the previously
    ''' stored G_objService stays in place for later database calls.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Assigns directly without going through ChangeObjStatus, so a caller can force a
            ' state such as New to make the next SaveToDB insert.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one leaves the status alone. GetUpdateSQL and Delete use
    ''' whatever ID is set here as their target row.
    ''' </summary>
    Public Property ConDetailID() As Integer
        Get
            ConDetailID = lConDetailID
        End Get
        Set(ByVal Value As Integer)
            lConDetailID = Value
        End Set
    End Property

    Public Property ConBillID() As Integer
        Get
            ConBillID = lConBillID
        End Get
        Set(ByVal Value As Integer)
            ' Every setter below follows this pattern: only a differing value is stored and
            ' reported to ChangeObjStatus. Assigning the same value leaves a Normal object Normal,
            ' and SaveToDB then writes nothing.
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
            ' May be left empty, because CheckCustomerName fills it from the customer number just
            ' before saving.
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

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' When lKey is omitted (-1), the current ID is used. Example: LoadFromDB() on a fresh
        ' object has lConDetailID = -1, so it returns False right away without touching fields or
        ' the message.
        If lKey < 0 Then lKey = lConDetailID
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' On success the key is kept as the object's ID. A missing row or a lost connection
            ' goes to L1.
            If LoadDataFromDB(lKey) Then
                lConDetailID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only on success. LoadDataFromDB assigned the fields directly rather than through
        ' the setters, so the status is set here.
        lObjStatus = SysConst.SysObjStatusConstants.actStatusNormal
        Exit Function
L1:
        ' Any failure, including a runtime error partway through reading, leaves a blank New
        ' object rather than a mix of old and new values.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Turns a stored row into an unsaved copy: the fields keep their values, the ID becomes -1
        ' and the status New, so the next SaveToDB inserts a second row with the same values.
        If lKey < 0 Then lKey = lConDetailID
        If lKey < 0 Then Return False

        ' When the object already holds this row unchanged, it is not reloaded. The ID becomes -1
        ' as after a reload, and the insert in SaveToDB sets the new identity.
        If lKey = lConDetailID And lObjStatus = SysConst.SysObjStatusConstants.actStatusNormal Then
            lConDetailID = -1
            lObjStatus = SysConst.SysObjStatusConstants.actStatusNew
            Return True
        End If

        ' Otherwise the row is loaded first. A failed load has already cleared the object, so the
        ' copy reports False.
        If LoadFromDB(lKey) Then
            lConDetailID = -1
            lObjStatus = SysConst.SysObjStatusConstants.actStatusNew
            Return True
        Else
            Return False
        End If

    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            ' New inserts and takes the returned identity as ConDetailID. Updated rewrites every
            ' column of the row, Normal succeeds without writing, and any other status, such as
            ' Deleted, fails.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.actStatusNew
                    ' Fills the customer name from the customer number before the SQL is built, so
                    ' the stored row carries the looked-up name.
                    CheckCustomerName()
                    Dim strSql As String
                    strSql = GetInsertSQL()
                    ' A result of zero or less counts as a failed insert. In that case the ID
                    ' holds that value and the status stays New.
                    lConDetailID = G_objService.DB_GetInsertID(strSql, False)
                    If lConDetailID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.actStatusNormal
                        SaveToDB = True
                        ' The result is set to True before UpdateOther runs, so a runtime error
                        ' raised there jumps to L1 and makes the result False even though the row
                        ' was written.
                        UpdateOther(lConBillID)
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.actStatusUpdated
                    CheckCustomerName()
                    Dim strSql As String
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.actStatusNormal
                        SaveToDB = True
                        UpdateOther(lConBillID)
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing has changed since the last load or save, so no SQL runs and the parent
                ' totals are not touched.
                Case SysConst.SysObjStatusConstants.actStatusNormal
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

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' Deletes by lKey or by the current ID. A negative key sets a message and returns before
        ' any database call.
        If lKey < 0 Then lKey = lConDetailID
        If lKey < 0 Then Delete = False : strErrorMsg = "请输入编号!" : Exit Function

        Delete = False
        If G_objService.DB_IsConnect Then
            ' VanDelConDetail reloads the row first, so the quantity adjustment uses the stored
            ' values rather than unsaved edits in memory.
            Delete = VanDelConDetail(lKey)
            If Delete Then
                lObjStatus = SysConst.SysObjStatusConstants.actStatusNew
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' After a successful delete, the object is left blank with status New.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        On Error GoTo L0

        Dim objRec As Recordset
        ' Reads every column into the fields without the setters, so the status is untouched here.
        ' Because lKey is an Integer, concatenating it puts only a number into the WHERE clause.
        objRec = G_objService.DB_ExecSelectSQL("Select * From SvcConDetail Where ConDetailID = " & lKey, False)
        ' An empty result closes the recordset here, since the normal close further down is
        ' skipped.
        If objRec.EOF Then
            LoadDataFromDB = False
            objRec.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Numeric columns go through SB_MyVal and text columns through SB_MyTrim before being
        ' stored.
        lConBillID = G_objService.SB_MyVal(objRec.Fields("ConBillID").Value)
        strConBLCode = G_objService.SB_MyTrim(objRec.Fields("ConBLCode").Value)
        lConQty = G_objService.SB_MyVal(objRec.Fields("ConQty").Value)
        cConWt = G_objService.SB_MyVal(objRec.Fields("ConWt").Value)
        cConVol = G_objService.SB_MyVal(objRec.Fields("ConVol").Value)
        strConPackage = G_objService.SB_MyTrim(objRec.Fields("ConPackage").Value)
        strCargoNameC = G_objService.SB_MyTrim(objRec.Fields("CargoNameC").Value)
        strMark = G_objService.SB_MyTrim(objRec.Fields("Mark").Value)
        strConDetailNote = G_objService.SB_MyTrim(objRec.Fields("ConDetailNote").Value)
        strCustomerNo = G_objService.SB_MyTrim(objRec.Fields("CustomerNo").Value)
        strCustomerName = G_objService.SB_MyTrim(objRec.Fields("CustomerName").Value)
        strSubDRCode = G_objService.SB_MyTrim(objRec.Fields("SubDRCode").Value)
        lHBillID = G_objService.SB_MyVal(objRec.Fields("HBillID").Value)
        cConRealWt = G_objService.SB_MyVal(objRec.Fields("ConRealWt").Value)
        strPackageNo = G_objService.SB_MyTrim(objRec.Fields("PackageNo").Value)
        lOrderBillID = G_objService.SB_MyVal(objRec.Fields("OrderBillID").Value)
        strConStockCode = G_objService.SB_MyTrim(objRec.Fields("ConStockCode").Value)
        cItemLength = G_objService.SB_MyVal(objRec.Fields("ItemLength").Value)
        cItemWidth = G_objService.SB_MyVal(objRec.Fields("ItemWidth").Value)
        cItemHeight = G_objService.SB_MyVal(objRec.Fields("ItemHeight").Value)
        objRec.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' objRec can still be Nothing if the select itself raised, so it is checked before any
        ' close.
        If Not objRec Is Nothing AndAlso objRec.State <> ObjectStateEnum.adStateClosed Then objRec.Close()
        LoadDataFromDB = False
    End Function

    Private Function GetUpdateSQL() As String
        ' Builds one UPDATE covering every column except the key and targets the row by
        ' lConDetailID. Text goes through SB_FormatSQLString inside single quotes, while numbers
        ' are concatenated with VB's default conversion. Example: ConBillID 7 and ConQty 5 give
        ' "ConBillID=7," and later "ConQty=5,".
        GetUpdateSQL = "Update SvcConDetail Set "
        GetUpdateSQL = GetUpdateSQL & "ConBillID=" & lConBillID & ","
        GetUpdateSQL = GetUpdateSQL & "ConBLCode='" & G_objService.SB_FormatSQLString(strConBLCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "ConQty=" & lConQty & ","
        GetUpdateSQL = GetUpdateSQL & "ConWt=" & cConWt & ","
        GetUpdateSQL = GetUpdateSQL & "ConVol=" & cConVol & ","
        GetUpdateSQL = GetUpdateSQL & "ConPackage='" & G_objService.SB_FormatSQLString(strConPackage) & "',"
        GetUpdateSQL = GetUpdateSQL & "CargoNameC='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        GetUpdateSQL = GetUpdateSQL & "Mark='" & G_objService.SB_FormatSQLString(strMark) & "',"
        GetUpdateSQL = GetUpdateSQL & "ConDetailNote='" & G_objService.SB_FormatSQLString(strConDetailNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "CustomerName='" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        GetUpdateSQL = GetUpdateSQL & "SubDRCode='" & G_objService.SB_FormatSQLString(strSubDRCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "HBillID=" & lHBillID & ","
        GetUpdateSQL = GetUpdateSQL & "ConRealWt=" & cConRealWt & ","
        GetUpdateSQL = GetUpdateSQL & "PackageNo='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "OrderBillID=" & lOrderBillID & ","
        GetUpdateSQL = GetUpdateSQL & "ConStockCode='" & G_objService.SB_FormatSQLString(strConStockCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "ItemLength=" & cItemLength & ","
        GetUpdateSQL = GetUpdateSQL & "ItemWidth=" & cItemWidth & ","
        ' The last column has no trailing comma, so the WHERE clause follows directly.
        GetUpdateSQL = GetUpdateSQL & "ItemHeight=" & cItemHeight & ""
        GetUpdateSQL = GetUpdateSQL & " Where ConDetailID=" & lConDetailID
    End Function

    Private Function GetInsertSQL() As String
        ' Lists the same twenty columns as GetUpdateSQL, leaving out ConDetailID, which SaveToDB
        ' takes from DB_GetInsertID. The values must stay in the same order as the column list. A
        ' new field must be added here, in GetUpdateSQL and in LoadDataFromDB.
        GetInsertSQL = "Insert Into SvcConDetail ("
        GetInsertSQL = GetInsertSQL & "ConBillID,"
        GetInsertSQL = GetInsertSQL & "ConBLCode,"
        GetInsertSQL = GetInsertSQL & "ConQty,"
        GetInsertSQL = GetInsertSQL & "ConWt,"
        GetInsertSQL = GetInsertSQL & "ConVol,"
        GetInsertSQL = GetInsertSQL & "ConPackage,"
        GetInsertSQL = GetInsertSQL & "CargoNameC,"
        GetInsertSQL = GetInsertSQL & "Mark,"
        GetInsertSQL = GetInsertSQL & "ConDetailNote,"
        GetInsertSQL = GetInsertSQL & "CustomerNo,"
        GetInsertSQL = GetInsertSQL & "CustomerName,"
        GetInsertSQL = GetInsertSQL & "SubDRCode,"
        GetInsertSQL = GetInsertSQL & "HBillID,"
        GetInsertSQL = GetInsertSQL & "ConRealWt,"
        GetInsertSQL = GetInsertSQL & "PackageNo,"
        GetInsertSQL = GetInsertSQL & "OrderBillID,"
        GetInsertSQL = GetInsertSQL & "ConStockCode,"
        GetInsertSQL = GetInsertSQL & "ItemLength,"
        GetInsertSQL = GetInsertSQL & "ItemWidth,"
        GetInsertSQL = GetInsertSQL & "ItemHeight"
        GetInsertSQL = GetInsertSQL & ") Values("
        GetInsertSQL = GetInsertSQL & lConBillID & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strConBLCode) & "',"
        GetInsertSQL = GetInsertSQL & lConQty & ","
        GetInsertSQL = GetInsertSQL & cConWt & ","
        GetInsertSQL = GetInsertSQL & cConVol & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strConPackage) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMark) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strConDetailNote) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strSubDRCode) & "',"
        GetInsertSQL = GetInsertSQL & lHBillID & ","
        GetInsertSQL = GetInsertSQL & cConRealWt & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        GetInsertSQL = GetInsertSQL & lOrderBillID & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strConStockCode) & "',"
        GetInsertSQL = GetInsertSQL & cItemLength & ","
        GetInsertSQL = GetInsertSQL & cItemWidth & ","
        GetInsertSQL = GetInsertSQL & cItemHeight & ""
        GetInsertSQL = GetInsertSQL & ")"
    End Function

    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        ' Resets the object to blank New: keys to -1, counts and measures to 0, and text to empty.
        ' The error message is kept.
        lObjStatus = SysConst.SysObjStatusConstants.actStatusNew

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
    End Sub

    Private Sub SetDefaultNew()
        ' Called only from the constructor.
        ClearData()
    End Sub

    'Change object status while key data changed
    Private Sub ChangeObjStatus()
        ' Only Normal moves to Updated, so an edited object that was never saved still inserts.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.actStatusNew
                ' When object new , don't change status
            Case SysConst.SysObjStatusConstants.actStatusUpdated
                ' When object updated , don't change status
            Case SysConst.SysObjStatusConstants.actStatusNormal
                lObjStatus = SysConst.SysObjStatusConstants.actStatusUpdated
            Case SysConst.SysObjStatusConstants.actStatusDeleted
                ' When object deleted , don't change status
        End Select
    End Sub

    '--- LoadDefault ---
    Public Function LoadDefault(ByVal lConDtlID As Integer, ByVal lHBLID As Integer, Optional ByVal lIndex As Integer = -1) As Boolean

        ' The object is reused as it is when it already holds lConDtlID unchanged. Otherwise it is
        ' reloaded, and a failed load returns False with a message.
        If lConDetailID = lConDtlID And lObjStatus = SysConst.SysObjStatusConstants.actStatusNormal Then
        Else
            If LoadFromDB(lConDtlID) = False Then
                strErrorMsg = "装载数据错误!"
                Return False
            End If
        End If

        Dim strSql As String
        Dim objRec As Recordset
        ' When lHBLID is 0 or less, the loaded row is returned unchanged with True.
        If lHBLID > 0 Then
            ' Joins the house bill to its order, customer, quantity, cargo-name and shipper rows.
            ' A house bill that lacks any of these links returns no row, and no field changes.
            strSql = "Select MBLCode,DRCode,CustomerNo,CargoNameC,BLCode,QuantityCount,WeightCount,VolumnCount,Package,PackageNo,CargoName,Mark,Consignee,HBLNote From SvcHBill,SvcOrderBill,SvcOrderCustomer,SvcOrderQuantity,SvcOrderCargoName,SvcOrderShipper "
            strSql = strSql & " Where SvcHBill.OrderBillID=SvcOrderBill.OrderBillID And SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcHBill.OrderShipperID = SvcOrderShipper.OrderShipperID"
            strSql = strSql & " And SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And SvcHBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID And SvcHBill.HBillID=" & lHBLID
            objRec = G_objService.DB_ExecSelectSQL(strSql, False)
            If objRec.EOF = False Then
                ' CustomerNo is set directly and does not mark the object changed. The status
                ' moves to Updated only when a setter below sees a different value.
                ConBLCode = G_objService.SB_MyTrim(objRec.Fields("DRCode").Value)
                ' ConBLCode takes the DRCode column and SubDRCode takes the BLCode column.
                SubDRCode = G_objService.SB_MyTrim(objRec.Fields("BLCode").Value)
                ConQty = G_objService.SB_MyVal(objRec.Fields("QuantityCount").Value)
                ConWt = G_objService.SB_MyVal(objRec.Fields("WeightCount").Value)
                ' ConRealWt starts equal to ConWt, since both come from WeightCount.
                ConRealWt = G_objService.SB_MyVal(objRec.Fields("WeightCount").Value)
                ConVol = G_objService.SB_MyVal(objRec.Fields("VolumnCount").Value)
                ConPackage = G_objService.SB_MyTrim(objRec.Fields("Package").Value)
                PackageNo = G_objService.SB_MyTrim(objRec.Fields("PackageNo").Value)
                CargoNameC = G_objService.SB_MyTrim(objRec.Fields("CargoName").Value)
                Mark = G_objService.SB_MyTrim(objRec.Fields("Mark").Value)
                strCustomerNo = G_objService.SB_MyTrim(objRec.Fields("CustomerNo").Value)
                CustomerName = G_objService.SB_MyTrim(objRec.Fields("Consignee").Value)
                ' Links the detail to this house bill, so a later Delete returns its quantity
                ' there.
                HBillID = lHBLID
            End If
        End If

        ' Returns True whenever the detail row loaded, whether or not house bill data was found.
        LoadDefault = True
    End Function

#End Region

    Private Function UpdateOther(ByVal lKey As Integer) As Boolean
        ' Only when lKey is above zero, a new SvcConBill sharing G_objService recomputes the
        ' totals for lConBillID. The function always returns True.
        Dim bill As New SvcConBill
        If lKey > 0 Then
            bill.SetService(G_objService)
            bill.SetConBillTotal(lConBillID)
        End If
        UpdateOther = True
    End Function

    Private Sub CheckCustomerName()
        ' The lookup through MT_GetFieldContent runs only for an empty name with a non-empty
        ' customer number, so a name that is already set is never overwritten.
        If strCustomerName = "" And strCustomerNo <> "" Then
            strCustomerName = G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.mtCustomer, strCustomerNo)
        End If
    End Sub

    Private Function VanDelConDetail(ByVal lConDetailID As Integer) As Boolean

        ' The parameter shadows the field of the same name, so lConDetailID here is the key passed
        ' in. Loading first makes lHBillID and lConQty describe the row being deleted, and a
        ' failed load returns False with nothing deleted.
        VanDelConDetail = False
        If LoadFromDB(lConDetailID) Then
            Dim strSql As String
            strSql = "Delete SvcConDetail Where ConDetailID= " & lConDetailID
            G_objService.DB_ExecSelectSQL(strSql, False)
            VanDelConDetail = True

            'Add HBill Quantity
            If lHBillID > 0 Then
                Dim objRec As Recordset
                objRec = G_objService.DB_ExecSelectSQL("Select SvcHBill.OrderQuantityID,QuantityCount,ConQtyCount From SvcHBill,SvcOrderQuantity Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And (SvcHBill.HBillID=" & lHBillID & ")", False)
                If objRec.EOF = False Then
                    Dim lConQtyCount As Integer
                    ' Gives this row's quantity back by subtracting it from the running total,
                    ' clamped at zero. Example: ConQtyCount 10 and ConQty 4 give 6. ConQtyCount 3
                    ' and ConQty 5 give -2, which is stored as 0, and a debug line records both
                    ' numbers.
                    lConQtyCount = G_objService.SB_MyVal(objRec.Fields("ConQtyCount").Value) - lConQty
                    If lConQtyCount < 0 Then
                        lConQtyCount = 0
                        G_objService.Sys_WriteDebug("VanRemoveHBill", "ConQtyCount=" & G_objService.SB_MyVal(objRec.Fields("ConQtyCount").Value) & " DtlCount=" & lConQty)
                    End If
                    ' Writes the new count to the SvcOrderQuantity row reached through the house
                    ' bill's OrderQuantityID.
                    G_objService.DB_ExecUpdateSQL("Update SvcOrderQuantity Set ConQtyCount=" & lConQtyCount & " Where OrderQuantityID=" & G_objService.SB_MyVal(objRec.Fields("OrderQuantityID").Value), False)
                    UpdateOther(lConDetailID)
                    VanDelConDetail = True
                Else
                    ' When no matching house bill is found, the row stays deleted and True is
                    ' still returned. Only the message records the missing house bill.
                    strErrorMsg = "VAN HBL Not Exist!"
                    UpdateOther(lConDetailID)
                End If
            Else
                ' A detail with no house bill link is also deleted and returns True, leaving a
                ' message in strErrorMsg.
                strErrorMsg = "VAN must with HBL!"
                UpdateOther(lConDetailID)
            End If
        End If

    End Function


End Class
