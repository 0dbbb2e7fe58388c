' Holds one row of the SvcCusDetail table in memory and moves it to and from the database through
' G_objService, which SetService assigns and which every database method here relies on. Each
' basic-data setter marks a loaded object as modified when its value actually changes. SaveToDB
' uses that status to choose between an INSERT for a new object, an UPDATE for a modified one, and
' no work for an unchanged one. LoadFromDB, CopyFromDB and Delete take an optional key that falls
' back to the current CusDetailID, and failures leave text in ErrorMessage instead of raising. The
' two LoadDefault overloads fill some fields from the related SvcCusBill row or from SvcHBill and
' its joined tables. A typical order is SetService, then LoadFromDB or the setters, then SaveToDB.
Imports CalvoBex

Public Class SvcCusDetail
    Inherits CalvoBex.SysBaseCargo
    '===============================================================================
    '
    ' Class:  SvcCusDetail
    '
    ' Comments: SvcCusDetail class
    '
    '-------------------------------------------------------------------------------
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Collects failure text for ErrorMessage. The error paths append to it and no method here
    ''' resets it, so after several failures it holds all their messages in order.
    ''' </summary>
    Private strErrorMsg As String

    '-------------------------------------------------------------------------------
    'Root Data
    '-------------------------------------------------------------------------------
    Private lCusDetailID As Integer
    '-------------------------------------------------------------------------------
    'Basic Data
    '-------------------------------------------------------------------------------
    Private lCusBillID As Integer
    ''' <summary>
    ''' Like CusBillID and CusDetailID, this key holds -1 after ClearData, while SubQtyCount resets
    ''' to 0 instead.
    ''' </summary>
    Private lHBillID As Integer
    Private strItemCode As String
    Private strCargoNameNo As String
    Private strCargoNameC As String
    Private strCargoModel As String
    Private cUnit As Decimal
    Private strPackageNo As String
    Private strDestCountryNo As String
    Private cUnitPrice As Decimal
    Private cFeeAmount As Decimal
    Private strCurrencyTypeNo As String
    Private strDutyModeNo As String
    Private strMark As String
    Private cConRealWt As Decimal
    Private cConGlossWt As Decimal
    '2004-2-18 Add
    Private lSubQtyCount As Integer
    Private strSubPackageNo As String

    ''' <summary>
    ''' Every instance starts through ClearData, so a fresh object has status StsNew and CusDetailID
    ''' -1, and calling SaveToDB on it performs an INSERT.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    '===============================================================================
    '
    'Load Data From DB for Set Light Service
    '
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' The service is kept only when it reports a live connection. On False, whatever
        ' G_objService held before stays in place.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '===============================================================================
    '
    ' Public Property functions - Properties for the object
    '
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status here does not go through ChangeObjStatus, so a caller can force
            ' any state, for example StsModified to make SaveToDB issue an UPDATE.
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
    '-------------------------------------------------------------------------------
    'Root Data
    '-------------------------------------------------------------------------------
    Public Property CusDetailID() As Integer
        'Root
        Get
            CusDetailID = lCusDetailID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the basic-data setters below, changing the key does not touch the status.
            ' GetUpdateSQL uses this value in its WHERE clause, and Delete uses it when called
            ' without a key.
            lCusDetailID = Value
        End Set
    End Property
    '-------------------------------------------------------------------------------
    'Basic Data
    '-------------------------------------------------------------------------------
    Public Property CusBillID() As Integer
        Get
            CusBillID = lCusBillID
        End Get
        Set(ByVal Value As Integer)
            ' Each basic-data setter follows this pattern: the field is written and
            ' ChangeObjStatus is called only when the new value differs. Assigning the same value
            ' to a loaded object therefore keeps it StsLoaded, and SaveToDB then skips the UPDATE.
            If lCusBillID <> Value Then
                lCusBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemCode() As String
        Get
            ItemCode = strItemCode
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing as an empty string, so setting Nothing over an
            ' empty value counts as no change and leaves the status alone.
            If strItemCode <> Value Then
                strItemCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CargoNameNo() As String
        Get
            CargoNameNo = strCargoNameNo
        End Get
        Set(ByVal Value As String)
            If strCargoNameNo <> Value Then
                strCargoNameNo = Value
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
    Public Property CargoModel() As String
        Get
            CargoModel = strCargoModel
        End Get
        Set(ByVal Value As String)
            If strCargoModel <> Value Then
                strCargoModel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Unit() As Decimal
        Get
            Unit = cUnit
        End Get
        Set(ByVal Value As Decimal)
            If cUnit <> Value Then
                cUnit = Value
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
    Public Property DestCountryNo() As String
        Get
            DestCountryNo = strDestCountryNo
        End Get
        Set(ByVal Value As String)
            If strDestCountryNo <> Value Then
                strDestCountryNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPrice() As Decimal
        Get
            UnitPrice = cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice <> Value Then
                cUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeAmount() As Decimal
        Get
            FeeAmount = cFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeAmount <> Value Then
                cFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CurrencyTypeNo() As String
        Get
            CurrencyTypeNo = strCurrencyTypeNo
        End Get
        Set(ByVal Value As String)
            If strCurrencyTypeNo <> Value Then
                strCurrencyTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DutyModeNo() As String
        Get
            DutyModeNo = strDutyModeNo
        End Get
        Set(ByVal Value As String)
            If strDutyModeNo <> Value Then
                strDutyModeNo = Value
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
    Public Property ConGlossWt() As Decimal
        Get
            ConGlossWt = cConGlossWt
        End Get
        Set(ByVal Value As Decimal)
            If cConGlossWt <> Value Then
                cConGlossWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SubQtyCount() As Integer
        Get
            SubQtyCount = lSubQtyCount
        End Get
        Set(ByVal Value As Integer)
            If lSubQtyCount <> Value Then
                lSubQtyCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubPackageNo() As String
        Get
            SubPackageNo = strSubPackageNo
        End Get
        Set(ByVal Value As String)
            If strSubPackageNo <> Value Then
                strSubPackageNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '===============================================================================
    '
    ' Public Methods for the class
    '
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error, including a call through an unassigned G_objService, jumps to L1,
        ' which clears the object and returns False.
        On Error GoTo L1

        ' A negative key means the current CusDetailID is used. A default object has -1 there, so
        ' LoadFromDB() on a fresh instance returns False at the next check without changing any
        ' field or the message.
        If lKey < 0 Then
            lKey = lCusDetailID
        End If

        If lKey < 0 Then
            Return False
        End If


        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the fields but not the key, so the key is stored only after a
            ' row was found. For example, LoadFromDB(42) leaves CusDetailID at 42 and the status
            ' at StsLoaded.
            If LoadDataFromDB(lKey) Then
                lCusDetailID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysConst.SysObjStatusConstants.StsLoaded
        Exit Function
' ClearData also wipes any fields that LoadDataFromDB filled before failing. A failed load
' therefore leaves a blank StsNew object rather than a mix of old and new values.
L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lCusDetailID
        End If
        If lKey < 0 Then
            Return False
        End If

        ' If the object already holds that row unchanged, no read is needed. Forgetting the key
        ' and marking the object StsNew turns it into a copy that SaveToDB inserts as a new row.
        ' For example, after LoadFromDB(42), CopyFromDB(42) sets CusDetailID to -1, and the next
        ' SaveToDB inserts the row and receives a fresh key.
        If (lKey = lCusDetailID) And (lObjStatus = SysConst.SysObjStatusConstants.StsLoaded) Then
            lCusDetailID = -1
            lObjStatus = SysConst.SysObjStatusConstants.StsNew
            Return True
        End If

        ' Any other case, including a modified object with the same key, rereads the row, which
        ' discards unsaved edits before the copy is made. A failed read leaves the object cleared
        ' by LoadFromDB.
        If LoadFromDB(lKey) Then
            lCusDetailID = -1
            lObjStatus = SysConst.SysObjStatusConstants.StsNew
            Return True
        End If

        Return False
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            ' The status set by the setters and by the load methods decides which statement, if
            ' any, is sent.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.StsNew
                    'Insert Case
                    strSQL = GetInsertSQL()
                    ' The value returned by DB_GetInsertID becomes the new key, and only a
                    ' positive value counts as success. The object then becomes StsLoaded, so a
                    ' second SaveToDB does nothing.
                    lCusDetailID = G_objService.DB_GetInsertID(strSQL, False)
                    If lCusDetailID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.StsLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.StsModified
                    'Update Case
                    strSQL = GetUpdateSQL()
                    ' The UPDATE rewrites every basic-data column of the row whose key is the
                    ' current CusDetailID. On success the object is StsLoaded again.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.StsLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' An unchanged loaded object needs no statement and reports success.
                Case SysConst.SysObjStatusConstants.StsLoaded
                    SaveToDB = True
                ' Any other status, such as StsDeleted, is refused with a message.
                Case Else
                    'Select Case Error
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select

            Exit Function
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
' All failure paths share this exit. Any message set before the jump is followed by
' ErrorToString's text.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If lKey < 0 Then
            lKey = lCusDetailID
        End If

        ' This path sets its message and leaves directly, so ErrorToString is not appended.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' Rows are matched only on CusDetailID, using the key that was passed in or the
            ' current one.
            strSQL = "Delete SvcCusDetail Where CusDetailID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After success this object is blanked and set to StsNew. This happens even when
                ' lKey named a different row than the one held, so the current data is lost either
                ' way.
                lObjStatus = SysConst.SysObjStatusConstants.StsNew
                Call ClearData()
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
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '===============================================================================
    '
    ' Private Methods for the class
    '
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        On Error GoTo L0
        Dim ADOList As ADODB.Recordset
        Dim strSQL As String

        ' The column names read below must exist in this table. A missing column raises an error
        ' that is handled at L0.
        strSQL = "Select * From SvcCusDetail Where CusDetailID = " & lKey
        ADOList = G_objService.DB_ExecSelectSQL(strSQL, False)
        If ADOList.EOF Then
            LoadDataFromDB = False
            ADOList.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        'CusDetailID  
        lCusBillID = CInt(G_objService.SB_MyVal(ADOList.Fields("CusBillID").Value))
        strItemCode = G_objService.SB_MyTrim(ADOList.Fields("ItemCode").Value)
        strCargoNameNo = G_objService.SB_MyTrim(ADOList.Fields("CargoNameNo").Value)
        strCargoNameC = G_objService.SB_MyTrim(ADOList.Fields("CargoNameC").Value)
        strCargoModel = G_objService.SB_MyTrim(ADOList.Fields("CargoModel").Value)
        cUnit = CDec(G_objService.SB_MyVal(ADOList.Fields("Unit").Value))
        strPackageNo = G_objService.SB_MyTrim(ADOList.Fields("PackageNo").Value)
        strDestCountryNo = G_objService.SB_MyTrim(ADOList.Fields("DestCountryNo").Value)
        cUnitPrice = CDec(G_objService.SB_MyVal(ADOList.Fields("UnitPrice").Value))
        cFeeAmount = CDec(G_objService.SB_MyVal(ADOList.Fields("FeeAmount").Value))
        strCurrencyTypeNo = G_objService.SB_MyTrim(ADOList.Fields("CurrencyTypeNo").Value)
        strDutyModeNo = G_objService.SB_MyTrim(ADOList.Fields("DutyModeNo").Value)
        strMark = G_objService.SB_MyTrim(ADOList.Fields("Mark").Value)
        lHBillID = CInt(G_objService.SB_MyVal(ADOList.Fields("HBillID").Value))
        cConRealWt = CDec(G_objService.SB_MyVal(ADOList.Fields("ConRealWt").Value))
        cConGlossWt = CDec(G_objService.SB_MyVal(ADOList.Fields("ConGlossWt").Value))

        lSubQtyCount = CInt(G_objService.SB_MyVal(ADOList.Fields("SubQtyCount").Value))
        strSubPackageNo = G_objService.SB_MyTrim(ADOList.Fields("SubPackageNo").Value)
        ADOList.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it exists and is still open, since the error may arise
        ' before ADOList was assigned.
        If Not ADOList Is Nothing AndAlso ADOList.State <> ADODB.ObjectStateEnum.adStateClosed Then ADOList.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds the UPDATE for every basic-data column, keyed by the current CusDetailID. Text values
    ''' pass through SB_FormatSQLString and are wrapped in single quotes, and numbers are appended
    ''' as VB converts them to text. For example, with CusBillID 7 and ItemCode AB the statement
    ''' starts with Update SvcCusDetail Set CusBillID=7,ItemCode='AB',
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcCusDetail Set "
        'CusDetailID 
        strSQL = strSQL & "CusBillID=" & lCusBillID & ","
        strSQL = strSQL & "ItemCode='" & G_objService.SB_FormatSQLString(strItemCode) & "',"
        strSQL = strSQL & "CargoNameNo='" & G_objService.SB_FormatSQLString(strCargoNameNo) & "',"
        strSQL = strSQL & "CargoNameC='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "CargoModel='" & G_objService.SB_FormatSQLString(strCargoModel) & "',"
        strSQL = strSQL & "Unit=" & cUnit & ","
        strSQL = strSQL & "PackageNo='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "DestCountryNo='" & G_objService.SB_FormatSQLString(strDestCountryNo) & "',"
        strSQL = strSQL & "UnitPrice=" & cUnitPrice & ","
        strSQL = strSQL & "FeeAmount=" & cFeeAmount & ","
        strSQL = strSQL & "CurrencyTypeNo='" & G_objService.SB_FormatSQLString(strCurrencyTypeNo) & "',"
        strSQL = strSQL & "DutyModeNo='" & G_objService.SB_FormatSQLString(strDutyModeNo) & "',"
        strSQL = strSQL & "Mark='" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "ConRealWt=" & cConRealWt & ","
        strSQL = strSQL & "ConGlossWt=" & cConGlossWt & ","
        strSQL = strSQL & "SubQtyCount=" & lSubQtyCount & ","
        ' The last assignment has no trailing comma, because the WHERE clause follows directly.
        strSQL = strSQL & "SubPackageNo='" & G_objService.SB_FormatSQLString(strSubPackageNo) & "'"

        strSQL = strSQL & " Where CusDetailID=" & lCusDetailID
        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order, with 18 entries each.
    ''' CusDetailID is left out because SaveToDB takes the new key from DB_GetInsertID. Adding a
    ''' column means adding it to both lists at the same position and quoting it the same way
    ''' GetUpdateSQL does.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcCusDetail ("
        'CusDetailID 
        strSQL = strSQL & "CusBillID,"
        strSQL = strSQL & "ItemCode,"
        strSQL = strSQL & "CargoNameNo,"
        strSQL = strSQL & "CargoNameC,"
        strSQL = strSQL & "CargoModel,"
        strSQL = strSQL & "Unit,"
        strSQL = strSQL & "PackageNo,"
        strSQL = strSQL & "DestCountryNo,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "FeeAmount,"
        strSQL = strSQL & "CurrencyTypeNo,"
        strSQL = strSQL & "DutyModeNo,"
        strSQL = strSQL & "Mark,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "ConRealWt,"
        strSQL = strSQL & "ConGlossWt,"
        strSQL = strSQL & "SubQtyCount,"
        strSQL = strSQL & "SubPackageNo"

        strSQL = strSQL & ") Values("
        'CusDetailID 
        strSQL = strSQL & lCusBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoModel) & "',"
        strSQL = strSQL & cUnit & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestCountryNo) & "',"
        strSQL = strSQL & cUnitPrice & ","
        strSQL = strSQL & cFeeAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCurrencyTypeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDutyModeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & cConRealWt & ","
        strSQL = strSQL & cConGlossWt & ","
        strSQL = strSQL & lSubQtyCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubPackageNo) & "'"
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its blank value and the status to StsNew, with keys at -1 so that
    ''' LoadFromDB() and Delete() without an argument fail until a key is set. Assigning Nothing to
    ''' a Decimal field in VB gives 0. Besides the constructor, LoadFromDB calls this on failure and
    ''' Delete calls it on success.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        'CusDetailID 
        lObjStatus = SysConst.SysObjStatusConstants.StsNew
        lCusDetailID = -1
        lCusBillID = -1
        strItemCode = ""
        strCargoNameNo = ""
        strCargoNameC = ""
        strCargoModel = ""
        cUnit = Nothing
        strPackageNo = ""
        strDestCountryNo = ""
        cUnitPrice = Nothing
        cFeeAmount = Nothing
        ' This field alone gets a non-empty default, which a following SaveToDB writes unless a
        ' caller changes it.
        strCurrencyTypeNo = "502"
        strDutyModeNo = ""
        strMark = ""
        lHBillID = -1
        cConRealWt = Nothing
        cConGlossWt = Nothing

        lSubQtyCount = 0
        strSubPackageNo = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    Private Sub ChangeObjStatus()
        ' Only StsLoaded moves to StsModified. StsNew stays new, so the first save is still an
        ' INSERT, and StsModified and StsDeleted are left as they are.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.StsNew
            Case SysConst.SysObjStatusConstants.StsModified
            Case SysConst.SysObjStatusConstants.StsLoaded
                lObjStatus = SysConst.SysObjStatusConstants.StsModified
            Case SysConst.SysObjStatusConstants.StsDeleted
        End Select
    End Sub
    ''' <summary>
    ''' The parameter has the same name as the field, so inside this method lCusBillID means the
    ''' argument and the CusBillID field is not changed. A zero or negative argument returns False
    ''' without a query.
    ''' </summary>
    Public Function LoadDefault(ByVal lCusBillID As Integer) As Boolean
        Dim ADOList As ADODB.Recordset

        If lCusBillID > 0 Then
            ADOList = G_objService.DB_ExecSelectSQL("Select CutModeNo,DestCountryNo From SvcCusBill Where CusBillID=" & lCusBillID.ToString, False)
            If Not ADOList.EOF Then
                ' These fields are written directly, bypassing the setters. A loaded object
                ' therefore stays StsLoaded, and SaveToDB will not write these two values unless
                ' another change marks it modified. For a new object, the values go out with the
                ' INSERT. The bill's CutModeNo column supplies DutyModeNo.
                strDutyModeNo = G_objService.SB_MyTrim(ADOList.Fields("CutModeNo").Value)
                strDestCountryNo = G_objService.SB_MyTrim(ADOList.Fields("DestCountryNo").Value)
                ADOList.Close()
                Return True
            End If
            ' When no bill matches, the recordset is closed and the method returns False with the
            ' fields untouched.
            ADOList.Close()
        End If
        Return False
    End Function
    Public Function LoadDefault(ByVal lCusDtlID As Integer, ByVal lHBLID As Integer) As Boolean
        Dim ADOList As ADODB.Recordset
        Dim strSQL As String

        ' The reload is skipped only when the same key is loaded and unchanged. A modified object
        ' with the same key is reread, which loses its edits, and a failed load leaves the object
        ' cleared.
        If (lCusDetailID = lCusDtlID) And (lObjStatus = SysConst.SysObjStatusConstants.StsLoaded) Then
        Else
            If Not LoadFromDB(lCusDtlID) Then
                strErrorMsg = "装载数据错误!"
                Return False
            End If
        End If

        ' A negative lHBLID falls back to the loaded HBillID. For example, LoadDefault(10, -1),
        ' where row 10 has HBillID 5, queries SvcHBill row 5. A value of 0, or a stored -1, skips
        ' the query entirely.
        If lHBLID < 0 Then
            lHBLID = lHBillID
        End If
        If lHBLID > 0 Then
            ' The joins require matching SvcOrderQuantity and SvcOrderCargoName rows. If either is
            ' missing, no row comes back and the fields stay as loaded.
            strSQL = "Select CargoNameC,CargoNameNo,QuantityCount,WeightCount,Mark From SvcHBill,SvcOrderQuantity,SvcOrderCargoName "
            strSQL = strSQL & " Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And SvcHBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
            strSQL = strSQL & " And SvcHBill.HBillID=" & lHBLID
            ADOList = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not ADOList.EOF Then
                ' Values go through the property setters, so on a loaded object any differing
                ' value marks it StsModified and the next SaveToDB writes it. QuantityCount feeds
                ' Unit, and WeightCount feeds ConGlossWt.
                Unit = CDec(G_objService.SB_MyVal(ADOList.Fields("QuantityCount").Value))
                CargoNameC = G_objService.SB_MyTrim(ADOList.Fields("CargoNameC").Value)
                ' Only the first 255 characters of Mark are kept, so a longer source value is cut
                ' before it reaches the field.
                Mark = Left(G_objService.SB_MyTrim(ADOList.Fields("Mark").Value), 255)
                CargoNameNo = G_objService.SB_MyTrim(ADOList.Fields("CargoNameNo").Value)
                ConGlossWt = CDec(G_objService.SB_MyVal(ADOList.Fields("WeightCount").Value))
            End If
            ADOList.Close()
        End If

        ' Returns True once the detail row is loaded, whether or not the SvcHBill query found a
        ' row.
        Return True
    End Function
End Class
