' Holds one row of the SvcCusDetail table in memory and moves it to and from the database through
' the shared G_objService connection. LoadFromDB and LoadDataFromDB fill the fields from a row,
' SaveToDB writes them back with SQL built by GetInsertSQL or GetUpdateSQL, and Delete removes a
' row and clears the object. A status value records whether the data is new and unsaved, unchanged
' since the last load or save, or edited; property setters move it from normal to edit, and
' SaveToDB chooses insert or update from it. The two LoadDefault overloads prefill fields from a
' SvcCusBill row, or from a SvcHBill row joined with SvcOrderQuantity and SvcOrderCargoName.
' G_objService must refer to a connected server before any database method runs.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

Public Class SvcCusDetail
    Inherits SysBaseCargo
    '-----------------------------------------------
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Messages are appended here and never reset by these methods, so text from earlier failed
    ''' calls stays in front of newer text.
    ''' </summary>
    Private strErrorMsg As String
    '-----------------------------------------------
    '业务对象:通关发票
    '-----------------------------------------------
    Private lCusDetailID As Integer   '通关发票编号

    ''' <summary>
    ''' Default -1 means no bill; LoadDefault only queries SvcCusBill when the id passed to it is
    ''' above zero.
    ''' </summary>
    Private lCusBillID As Integer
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
    Private lHBillID As Integer
    Private cConRealWt As Decimal
    Private cConGlossWt As Decimal
    Private lSubQtyCount As Integer
    Private strSubPackageNo As String

    Public Sub New()
        ' ClearData puts the new object in New status with id -1, so a first SaveToDB inserts a
        ' row.
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Replaces G_objService only when the passed server reports a live connection; otherwise the
    ''' existing service is kept and False tells the caller.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If (objSvc.DB_IsConnect()) Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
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

    Public Property CusDetailID() As Integer
        Get
            Return lCusDetailID
        End Get
        Set(ByVal Value As Integer)
            lCusDetailID = Value
        End Set
    End Property

    Public Property CusBillID() As Integer
        Get
            Return lCusBillID
        End Get
        Set(ByVal Value As Integer)
            ' Comparing first means that assigning the same value keeps a loaded object in Normal
            ' status; only a real change calls ChangeObjStatus.
            If (lCusBillID <> Value) Then
                lCusBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemCode() As String
        Get
            Return strItemCode
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so switching between them does
            ' not mark the object edited.
            If (strItemCode <> Value) Then
                strItemCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoNameNo() As String
        Get
            Return strCargoNameNo
        End Get
        Set(ByVal Value As String)
            If (strCargoNameNo <> Value) Then
                strCargoNameNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoNameC() As String
        Get
            Return strCargoNameC
        End Get
        Set(ByVal Value As String)
            If (strCargoNameC <> Value) Then
                strCargoNameC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoModel() As String
        Get
            Return strCargoModel
        End Get
        Set(ByVal Value As String)
            If (strCargoModel <> Value) Then
                strCargoModel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Unit() As Decimal
        Get
            Return cUnit
        End Get
        Set(ByVal Value As Decimal)
            ' Example: a row loaded with Unit 5 stays Normal after Unit = 5, but Unit = 6 moves it
            ' to Edit so SaveToDB issues an update.
            If (cUnit <> Value) Then
                cUnit = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageNo() As String
        Get
            Return strPackageNo
        End Get
        Set(ByVal Value As String)
            If (strPackageNo <> Value) Then
                strPackageNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestCountryNo() As String
        Get
            Return strDestCountryNo
        End Get
        Set(ByVal Value As String)
            If (strDestCountryNo <> Value) Then
                strDestCountryNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitPrice() As Decimal
        Get
            Return cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If (cUnitPrice <> Value) Then
                cUnitPrice = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeAmount() As Decimal
        Get
            Return cFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If (cFeeAmount <> Value) Then
                cFeeAmount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CurrencyTypeNo() As String
        Get
            Return strCurrencyTypeNo
        End Get
        Set(ByVal Value As String)
            If (strCurrencyTypeNo <> Value) Then
                strCurrencyTypeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DutyModeNo() As String
        Get
            Return strDutyModeNo
        End Get
        Set(ByVal Value As String)
            If (strDutyModeNo <> Value) Then
                strDutyModeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mark() As String
        Get
            Return strMark
        End Get
        Set(ByVal Value As String)
            If (strMark <> Value) Then
                strMark = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If (lHBillID <> Value) Then
                lHBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConRealWt() As Decimal
        Get
            Return cConRealWt
        End Get
        Set(ByVal Value As Decimal)
            If (cConRealWt <> Value) Then
                cConRealWt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConGlossWt() As Decimal
        Get
            Return cConGlossWt
        End Get
        Set(ByVal Value As Decimal)
            If (cConGlossWt <> Value) Then
                cConGlossWt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubQtyCount() As Integer
        Get
            Return lSubQtyCount
        End Get
        Set(ByVal Value As Integer)
            If (lSubQtyCount <> Value) Then
                lSubQtyCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubPackageNo() As String
        Get
            Return strSubPackageNo
        End Get
        Set(ByVal Value As String)
            If (strSubPackageNo <> Value) Then
                strSubPackageNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passing no key, or a negative one, reloads the current id; a new object has id -1, so the
    ''' call returns False at once without clearing anything.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If (lKey < 0) Then lKey = lCusDetailID
        If (lKey < 0) Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' On success the id is taken from the key, so LoadFromDB(9) on an object holding row 7
            ' switches it to row 9.
            If Me.LoadDataFromDB(lKey) Then
                lCusDetailID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Status is set to Normal only after the fields are filled, because LoadDataFromDB assigns
        ' fields directly and never touches the status.
        lObjStatus = SysConst.SysObjStatusConstants.MCS_NormalStatus
        Exit Function
L1:
        ' Any failure, including a missing row, wipes the object back to ClearData defaults, so
        ' the previous contents are lost.
        Call ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns the object into an unsaved copy of a row: the id becomes -1 and the status New, so the
    ''' next SaveToDB inserts a fresh row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If (lKey < 0) Then lKey = lCusDetailID
        If (lKey < 0) Then
            Return False
        ElseIf ((lKey = lCusDetailID) And (lObjStatus = SysConst.SysObjStatusConstants.MCS_NormalStatus)) Then
            lCusDetailID = -1
            lObjStatus = SysConst.SysObjStatusConstants.MCS_NewStatus
            Return True
        ElseIf (LoadFromDB(lKey)) Then
            lCusDetailID = -1
            lObjStatus = SysConst.SysObjStatusConstants.MCS_NewStatus
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo L1
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.MCS_NewStatus
                    strSQL = Me.GetInsertSQL()
                    ' The new id comes from DB_GetInsertID; only a value above zero counts as
                    ' success and switches the object to Normal.
                    lCusDetailID = G_objService.DB_GetInsertID(strSQL, False)
                    If (lCusDetailID > 0) Then
                        lObjStatus = SysConst.SysObjStatusConstants.MCS_NormalStatus
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.MCS_EditStatus
                    ' The update rewrites every column, not only changed ones, and targets the row
                    ' with the current lCusDetailID.
                    strSQL = Me.GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.MCS_NormalStatus
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so no SQL is run and the call
                ' still reports success.
                Case SysConst.SysObjStatusConstants.MCS_NormalStatus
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
' On every failure path the status is left as it was, so the caller can fix the data and call
' SaveToDB again.
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    Public Overloads Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        ' With no key the current row is deleted; a negative current id (new object) returns False
        ' with a prompt message.
        If (lKey < 0) Then lKey = lCusDetailID
        If (lKey < 0) Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            strSQL = "Delete SvcCusDetail Where CusDetailID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.MCS_NewStatus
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
        ' ClearData runs after any successful delete, even when the key named a different row than
        ' the one held, so the object always ends empty in New status.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Maps each column of the row to its field, numeric columns through SB_MyVal and text columns
    ''' through SB_MyTrim; the caller, LoadFromDB, sets the id and status.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        Dim rsInfo As Recordset
        On Error GoTo L0

        Dim strSQL As String
        strSQL = ("Select * From SvcCusDetail Where CusDetailID = " & lKey)

        rsInfo = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' No matching row returns False, which LoadFromDB treats as a failure and answers by
        ' clearing the object.
        If (rsInfo.EOF) Then
            rsInfo.Close()
            Return False
        Else
            LoadDataFromDB = True
        End If

        ' Fields are written directly instead of through the properties, so loading does not trip
        ' ChangeObjStatus.
        lCusBillID = G_objService.SB_MyVal(rsInfo.Fields("CusBillID").Value)
        strItemCode = G_objService.SB_MyTrim(rsInfo.Fields("ItemCode").Value)
        strCargoNameNo = G_objService.SB_MyTrim(rsInfo.Fields("CargoNameNo").Value)
        strCargoNameC = G_objService.SB_MyTrim(rsInfo.Fields("CargoNameC").Value)
        strCargoModel = G_objService.SB_MyTrim(rsInfo.Fields("CargoModel").Value)
        cUnit = G_objService.SB_MyVal(rsInfo.Fields("Unit").Value)
        strPackageNo = G_objService.SB_MyTrim(rsInfo.Fields("PackageNo").Value)
        strDestCountryNo = G_objService.SB_MyTrim(rsInfo.Fields("DestCountryNo").Value)
        cUnitPrice = G_objService.SB_MyVal(rsInfo.Fields("UnitPrice").Value)
        cFeeAmount = G_objService.SB_MyVal(rsInfo.Fields("FeeAmount").Value)
        strCurrencyTypeNo = G_objService.SB_MyTrim(rsInfo.Fields("CurrencyTypeNo").Value)
        strDutyModeNo = G_objService.SB_MyTrim(rsInfo.Fields("DutyModeNo").Value)
        strMark = G_objService.SB_MyTrim(rsInfo.Fields("Mark").Value)
        lHBillID = G_objService.SB_MyVal(rsInfo.Fields("HBillID").Value)
        cConRealWt = G_objService.SB_MyVal(rsInfo.Fields("ConRealWt").Value)
        cConGlossWt = G_objService.SB_MyVal(rsInfo.Fields("ConGlossWt").Value)
        lSubQtyCount = G_objService.SB_MyVal(rsInfo.Fields("SubQtyCount").Value)
        strSubPackageNo = G_objService.SB_MyTrim(rsInfo.Fields("SubPackageNo").Value)
        rsInfo.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' An error may come after some fields were already filled; the recordset is closed here
        ' only if it is still open, and LoadFromDB then clears the partial data.
        If Not rsInfo Is Nothing AndAlso rsInfo.State <> ObjectStateEnum.adStateClosed Then rsInfo.Close()
        Return False
    End Function

    ''' <summary>
    ''' Text values go inside single quotes after SB_FormatSQLString, while numbers are concatenated
    ''' bare; a new column must be added here, in GetInsertSQL, in LoadDataFromDB and in ClearData.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcCusDetail Set "
        strSQL = strSQL + "CusBillID=" & lCusBillID & ","
        strSQL = strSQL + "ItemCode='" & G_objService.SB_FormatSQLString(strItemCode) & "',"
        strSQL = strSQL + "CargoNameNo='" & G_objService.SB_FormatSQLString(strCargoNameNo) & "',"
        strSQL = strSQL + "CargoNameC='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL + "CargoModel='" & G_objService.SB_FormatSQLString(strCargoModel) & "',"
        strSQL = strSQL + "Unit=" & cUnit & ","
        strSQL = strSQL + "PackageNo='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL + "DestCountryNo='" & G_objService.SB_FormatSQLString(strDestCountryNo) & "',"
        strSQL = strSQL + "UnitPrice=" & cUnitPrice & ","
        strSQL = strSQL + "FeeAmount=" & cFeeAmount & ","
        strSQL = strSQL + "CurrencyTypeNo='" & G_objService.SB_FormatSQLString(strCurrencyTypeNo) & "',"
        strSQL = strSQL + "DutyModeNo='" & G_objService.SB_FormatSQLString(strDutyModeNo) & "',"
        strSQL = strSQL + "Mark='" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL + "HBillID=" & lHBillID & ","
        strSQL = strSQL + "ConRealWt=" & cConRealWt & ","
        strSQL = strSQL + "ConGlossWt=" & cConGlossWt & ","
        strSQL = strSQL + "SubQtyCount=" & lSubQtyCount & ","
        ' The last column has no trailing comma because the WHERE clause follows directly.
        strSQL = strSQL + "SubPackageNo='" & G_objService.SB_FormatSQLString(strSubPackageNo) & "'"
        strSQL = strSQL + " Where CusDetailID=" & lCusDetailID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list are matched by position, so both halves must keep the
    ''' same order and the same count of eighteen columns.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcCusDetail ("
        strSQL = strSQL + "CusBillID,"
        strSQL = strSQL + "ItemCode,"
        strSQL = strSQL + "CargoNameNo,"
        strSQL = strSQL + "CargoNameC,"
        strSQL = strSQL + "CargoModel,"
        strSQL = strSQL + "Unit,"
        strSQL = strSQL + "PackageNo,"
        strSQL = strSQL + "DestCountryNo,"
        strSQL = strSQL + "UnitPrice,"
        strSQL = strSQL + "FeeAmount,"
        strSQL = strSQL + "CurrencyTypeNo,"
        strSQL = strSQL + "DutyModeNo,"
        strSQL = strSQL + "Mark,"
        strSQL = strSQL + "HBillID,"
        strSQL = strSQL + "ConRealWt,"
        strSQL = strSQL + "ConGlossWt,"
        strSQL = strSQL + "SubQtyCount,"
        strSQL = strSQL + "SubPackageNo"
        strSQL = strSQL + ") Values("
        ' The first value uses & without a quote since CusBillID is numeric and follows the
        ' opening parenthesis directly.
        strSQL = strSQL & lCusBillID & ","
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strItemCode) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strCargoNameNo) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strCargoModel) & "',"
        strSQL = strSQL + "" & cUnit & ","
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strDestCountryNo) & "',"
        strSQL = strSQL + "" & cUnitPrice & ","
        strSQL = strSQL + "" & cFeeAmount & ","
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strCurrencyTypeNo) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strDutyModeNo) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL + "" & lHBillID & ","
        strSQL = strSQL + "" & cConRealWt & ","
        strSQL = strSQL + "" & cConGlossWt & ","
        strSQL = strSQL + "" & lSubQtyCount & ","
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strSubPackageNo) & "'"
        strSQL = strSQL + ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Sets fields directly rather than through properties, so clearing never marks the object
    ''' edited; ids of -1 mean none, and the status New makes the next save an insert.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.MCS_NewStatus
        lCusDetailID = -1 '通关发票编号
        lCusBillID = -1
        strItemCode = ""
        strCargoNameNo = ""
        strCargoNameC = ""
        strCargoModel = ""
        cUnit = 0
        strPackageNo = ""
        strDestCountryNo = ""
        cUnitPrice = 0
        cFeeAmount = 0
        ' The currency code gets a fixed default instead of an empty string, so new rows carry it
        ' unless the caller sets another.
        strCurrencyTypeNo = "502"
        strDutyModeNo = ""
        strMark = ""
        lHBillID = -1
        cConRealWt = 0
        cConGlossWt = 0
        lSubQtyCount = 0
        strSubPackageNo = ""
    End Sub

    Private Sub SetDefaultNew()
        Me.ClearData()
    End Sub

    ''' <summary>
    ''' Only Normal moves to Edit; New stays New so it is still inserted, and Edit and Browse are
    ''' left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.MCS_NewStatus
            Case SysConst.SysObjStatusConstants.MCS_EditStatus
            Case SysConst.SysObjStatusConstants.MCS_NormalStatus
                lObjStatus = SysConst.SysObjStatusConstants.MCS_EditStatus
            Case SysConst.SysObjStatusConstants.MCS_BrowseStatus
        End Select
    End Sub

    '装载默认值
    Public Function LoadDefault(ByVal lCusBillID As Integer) As Boolean
        Dim rsInfo As Recordset
        Dim strSQL As String
        ' Ids of zero or below skip the query and return False; so does a bill id with no matching
        ' SvcCusBill row.
        If (lCusBillID > 0) Then
            strSQL = "Select CutModeNo,DestCountryNo From SvcCusBill Where CusBillID=" & lCusBillID.ToString
            rsInfo = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not rsInfo.EOF Then
                ' The bill's CutModeNo column becomes DutyModeNo; both fields are set directly, so
                ' ObjStatus stays as it was.
                Me.strDutyModeNo = G_objService.SB_MyTrim(rsInfo.Fields("CutModeNo").Value)
                Me.strDestCountryNo = G_objService.SB_MyTrim(rsInfo.Fields("DestCountryNo").Value)
                rsInfo.Close()
                Return True
            End If
            rsInfo.Close()
        End If
        Return False
    End Function
    ''' <summary>
    ''' Makes sure the object holds detail row lCusDtlID before filling cargo fields from the
    ''' SvcHBill id passed in or, if that is negative, from the row's own HBillID.
    ''' </summary>
    Public Function LoadDefault(ByVal lCusDtlID As Integer, ByVal lHBLID As Integer) As Boolean
        Dim strSQL As String
        Dim rsInfo As Recordset
        ' Reloads only when the object does not already hold this id unchanged, so pending edits
        ' on the same row survive; a failed load also leaves the object cleared by LoadFromDB.
        If Not ((Me.lCusDetailID = lCusDtlID) And (Me.lObjStatus = SysConst.SysObjStatusConstants.MCS_NormalStatus)) Then
            If Not Me.LoadFromDB(lCusDtlID) Then
                strErrorMsg = "装载数据错误!"
                Return False
            End If
        End If
        ' Example: lHBLID -1 with a stored HBillID of 40 queries bill 40; a stored HBillID of -1
        ' skips the query and still returns True.
        If (lHBLID < 0) Then lHBLID = Me.lHBillID
        If (lHBLID > 0) Then
            strSQL = "Select CargoNameC,CargoNameNo,QuantityCount,WeightCount,Mark From SvcHBill,SvcOrderQuantity,SvcOrderCargoName "
            strSQL = strSQL & " Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And SvcHBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID And SvcHBill.HBillID=" & lHBLID
            rsInfo = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not rsInfo.EOF Then
                ' These go through the properties, so on a Normal object any differing value moves
                ' the status to Edit and SaveToDB will write it; QuantityCount fills Unit and
                ' WeightCount fills ConGlossWt.
                Me.Unit = G_objService.SB_MyVal(rsInfo.Fields("QuantityCount").Value)
                Me.CargoNameC = G_objService.SB_MyTrim(rsInfo.Fields("CargoNameC").Value)
                ' Only the first 255 characters of Mark are kept.
                Me.Mark = Microsoft.VisualBasic.Left(G_objService.SB_MyTrim(rsInfo.Fields("Mark").Value), 255)
                Me.CargoNameNo = G_objService.SB_MyTrim(rsInfo.Fields("CargoNameNo").Value)
                Me.ConGlossWt = G_objService.SB_MyVal(rsInfo.Fields("WeightCount").Value)
            End If
            rsInfo.Close()
        End If
        ' True is returned whether or not a bill row was found; only a failed load of the detail
        ' row returns False.
        Return True
    End Function
End Class
