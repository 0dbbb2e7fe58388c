' Holds one air-freight order row of table SvcOrderAir in memory, loads it by OrderAirID, and
' writes it back by insert, update or delete through the shared G_objService connection. Each data
' property setter other than OrderAirID's passes through ChangeObjStatus, so lObjStatus tracks
' whether the row is New, Loaded or Changed. SaveToDB picks INSERT or UPDATE from that status, and
' links a newly inserted row to an order bill through modOrderBill. Two calculation routines fill
' the rate class, unit price and other-fee note and total from lookups keyed by an order bill ID,
' scaled by the MBL weight count.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class SvcOrderAir
    Inherits SysBaseCargo
    ''' <summary>
    ''' Lifecycle flag. ClearData sets New, LoadFromDB and a successful SaveToDB set Loaded, and
    ''' ChangeObjStatus moves Loaded to Changed. SaveToDB reads it to choose insert, update or no
    ''' write at all.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure text is only appended to and is never reset in this class, so ErrorMessage can hold
    ''' messages from several earlier failed calls.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Primary key of the row. ClearData sets -1 for no row yet, and LoadFromDB, CopyFromDB and
    ''' Delete treat a negative value as no key when they are called without an argument.
    ''' </summary>
    Private lOrderAirID As Integer
    Private lCurrencyType As Integer
    ''' <summary>
    ''' Multiplier used by CaculateOtherFee and CvtNoteToItem for fees charged per unit of weight,
    ''' and passed to the rate-class lookup.
    ''' </summary>
    Private dMBLWeightCount As Double
    Private cFeeUnitPrice As Decimal
    ''' <summary>
    ''' Multi-line text with one fee per CrLf-terminated line, always rebuilt together with
    ''' cOtherFeeTotal.
    ''' </summary>
    Private strOtherFeeNote As String
    Private cOtherFeeTotal As Decimal
    Private lFreightPayType As Integer
    Private lOtherPayType As Integer
    Private strIATACode As String
    Private strAirAccCode As String
    Private strRateClass As String
    Private strPPWT As String
    Private strCCWT As String
    Private strPPValue As String
    Private strCCValue As String
    Private strPPTax As String
    Private strCCTax As String
    Private strPPAgent As String
    Private strCCAgent As String
    Private strPPCarrier As String
    Private strCCCarrier As String
    Private strPPTotal As String
    Private strCCTotal As String
    Private strValueCarr As String
    Private strValueCust As String
    Private strValueInsu As String
    Private strTo1 As String
    Private strBy1 As String
    Private strTo2 As String
    Private strBy2 As String
    '
    Public Sub New()
        ' Starts in the New state with ID -1 and the default texts from ClearData, so saving a
        ' fresh object straight away inserts it.
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the server in G_objService only when it reports a live connection; on False the
    ''' previous G_objService stays. Load, save, delete and both fee calculations all go through
    ''' G_objService, so it must be set first.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Writes the status directly without ChangeObjStatus, so a caller can force any state.
            ' For example, setting New makes the next SaveToDB insert.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    '
    Public Property OrderAirID() As Integer
        Get
            OrderAirID = lOrderAirID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the data setters, this does not mark the object Changed. It only changes
            ' which row GetUpdateSQL, LoadFromDB and Delete address.
            lOrderAirID = Value
        End Set
    End Property
    Public Property CurrencyType() As Integer
        Get
            CurrencyType = Me.lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            ' This setter and the ones below compare first. Assigning the value already held
            ' leaves a Loaded object Loaded, and SaveToDB then writes nothing.
            If Me.lCurrencyType <> Value Then
                Me.lCurrencyType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MBLWeightCount() As Double
        Get
            MBLWeightCount = dMBLWeightCount
        End Get
        Set(ByVal Value As Double)
            If dMBLWeightCount <> Value Then
                dMBLWeightCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeUnitPrice() As Decimal
        Get
            FeeUnitPrice = cFeeUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cFeeUnitPrice <> Value Then
                cFeeUnitPrice = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OtherFeeNote() As String
        Get
            OtherFeeNote = strOtherFeeNote
        End Get
        Set(ByVal Value As String)
            If strOtherFeeNote <> Value Then
                strOtherFeeNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OtherFeeTotal() As Decimal
        Get
            OtherFeeTotal = cOtherFeeTotal
        End Get
        Set(ByVal Value As Decimal)
            If cOtherFeeTotal <> Value Then
                cOtherFeeTotal = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FreightPayType() As Integer
        Get
            FreightPayType = lFreightPayType
        End Get
        Set(ByVal Value As Integer)
            If Me.lFreightPayType <> Value Then
                lFreightPayType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OtherPayType() As Integer
        Get
            OtherPayType = Me.lOtherPayType
        End Get
        Set(ByVal Value As Integer)
            If lOtherPayType <> Value Then
                Me.lOtherPayType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property IATACode() As String
        Get
            IATACode = Me.strIATACode
        End Get
        Set(ByVal Value As String)
            If strIATACode <> Value Then
                strIATACode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AirAccCode() As String
        Get
            AirAccCode = strAirAccCode
        End Get
        Set(ByVal Value As String)
            If strAirAccCode <> Value Then
                strAirAccCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RateClass() As String
        Get
            RateClass = Me.strRateClass
        End Get
        Set(ByVal Value As String)
            If strRateClass <> Value Then
                strRateClass = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPWT() As String
        Get
            PPWT = strPPWT
        End Get
        Set(ByVal Value As String)
            If strPPWT <> Value Then
                strPPWT = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCWT() As String
        Get
            CCWT = strCCWT
        End Get
        Set(ByVal Value As String)
            If strCCWT <> Value Then
                strCCWT = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPValue() As String
        Get
            PPValue = strPPValue
        End Get
        Set(ByVal Value As String)
            If strPPValue <> Value Then
                strPPValue = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCValue() As String
        Get
            CCValue = strCCValue
        End Get
        Set(ByVal Value As String)
            If strCCValue <> Value Then
                strCCValue = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPTax() As String
        Get
            PPTax = strPPTax
        End Get
        Set(ByVal Value As String)
            If strPPTax <> Value Then
                strPPTax = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCTax() As String
        Get
            CCTax = strCCTax
        End Get
        Set(ByVal Value As String)
            If strCCTax <> Value Then
                strCCTax = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPAgent() As String
        Get
            PPAgent = strPPAgent
        End Get
        Set(ByVal Value As String)
            If strPPAgent <> Value Then
                strPPAgent = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCAgent() As String
        Get
            CCAgent = strCCAgent
        End Get
        Set(ByVal Value As String)
            If strCCAgent <> Value Then
                strCCAgent = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPCarrier() As String
        Get
            PPCarrier = strPPCarrier
        End Get
        Set(ByVal Value As String)
            If strPPCarrier <> Value Then
                strPPCarrier = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCCarrier() As String
        Get
            CCCarrier = strCCCarrier
        End Get
        Set(ByVal Value As String)
            If strCCCarrier <> Value Then
                strCCCarrier = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPTotal() As String
        Get
            PPTotal = strPPTotal
        End Get
        Set(ByVal Value As String)
            If strPPTotal <> Value Then
                strPPTotal = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCTotal() As String
        Get
            CCTotal = strCCTotal
        End Get
        Set(ByVal Value As String)
            If strCCTotal <> Value Then
                strCCTotal = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValueCarr() As String
        Get
            ValueCarr = strValueCarr
        End Get
        Set(ByVal Value As String)
            If strValueCarr <> Value Then
                strValueCarr = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValueCust() As String
        Get
            ValueCust = strValueCust
        End Get
        Set(ByVal Value As String)
            If strValueCust <> Value Then
                strValueCust = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValueInsu() As String
        Get
            ValueInsu = strValueInsu
        End Get
        Set(ByVal Value As String)
            If strValueInsu <> Value Then
                strValueInsu = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property To1() As String
        Get
            To1 = Me.strTo1
        End Get
        Set(ByVal Value As String)
            If strTo1 <> Value Then
                strTo1 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property By1() As String
        Get
            By1 = strBy1
        End Get
        Set(ByVal Value As String)
            If strBy1 <> Value Then
                strBy1 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property To2() As String
        Get
            To2 = strTo2
        End Get
        Set(ByVal Value As String)
            If strTo2 <> Value Then
                strTo2 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property By2() As String
        Get
            By2 = strBy2
        End Get
        Set(ByVal Value As String)
            If strBy2 <> Value Then
                strBy2 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bResult As Boolean
        ' With no argument the current OrderAirID is used. If that is negative too, the method
        ' returns False at once, without clearing fields or setting a message.
        If lKey < 0 Then lKey = lOrderAirID
        If lKey < 0 Then Return False
        bResult = False
        '
        If (G_objService.DB_IsConnect()) Then
            ' LoadDataFromDB returns False both when no row has this key and when reading fails.
            ' Either way control jumps to L1.
            If (LoadDataFromDB(lKey)) Then
                lOrderAirID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only on success, so the status becomes Loaded only after all fields have been
        ' read.
        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
        Return bResult
L1:
        ' A failure that reaches here resets the object to New with ID -1, so the fields never
        ' hold a mix of the old record and a partly read one.
        Me.ClearData()
        ' ErrorToString() adds the text of the current run-time error to whatever message was set
        ' before the jump.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderAirID
        If lKey < 0 Then Return False
        ' When this key is already loaded, there is no database round trip; as on the reload
        ' path, the ID drops to -1 and the object is flagged New. When the key differs, the
        ' reload discards any unsaved edits.
        If lKey = lOrderAirID And lObjStatus = SysObjStatusConstants.SysObjStatusLoaded Then
            lOrderAirID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            Return True
        End If
        ' The next SaveToDB therefore takes the insert branch. It creates a second row with these
        ' values and links it to whatever bill key that call receives.
        If LoadFromDB(lKey) Then
            lOrderAirID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            Return False
        End If
    End Function
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If (G_objService.DB_IsConnect()) Then
            ' The status decides the statement. New inserts, Changed updates, Loaded writes
            ' nothing yet returns True, and Check or any other value is refused as an error.
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    ' The new key comes back from DB_GetInsertID. A value of 0 or less counts as
                    ' failure and leaves the status New.
                    lOrderAirID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderAirID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        ' Set before the bill link below is written. A failed link makes the
                        ' return value False.
                        SaveToDB = True
                        '
                        If Not G_objService.DB_ExecUpdateSQL(modOrderBill.GetSetIDsString(G_objService, lFromType, SvcIDOrderBillConstants.SvcIDOrderAir, lBillKey, lOrderAirID), False) Then
                            strErrorMsg = "关联单据错误!"
                            GoTo L1
                        End If
                    Else : strErrorMsg = "新增数据错误!" : GoTo L1
                    End If
                Case SysObjStatusConstants.SysObjStatusChanged
                    ' The update addresses the row by lOrderAirID and rewrites every column, not
                    ' only the ones that changed.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else : strErrorMsg = "更新数据错误!" : GoTo L1
                    End If
                Case SysObjStatusConstants.SysObjStatusLoaded
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' lFromType and lBillKey are used only on the insert path.
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String, bResult As Boolean
        If lKey < 0 Then lKey = lOrderAirID
        ' Unlike LoadFromDB, a missing key here does set an error message before returning False.
        If lKey < 0 Then Delete = False : strErrorMsg = "请输入编号!" : Exit Function
        bResult = False
        If (G_objService.DB_IsConnect()) Then
            ' The key is an Integer, so it goes into the statement as bare digits.
            strSQL = "Delete SvcOrderAir Where OrderAirID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                bResult = True
            Else : strErrorMsg = "删除数据错误!" : GoTo L1
            End If
            bResult = True
        Else : strErrorMsg = "没有数据库联结!" : GoTo L1
        End If
        ' Clears this object even when lKey named a different row, so deleting another record by
        ' key also discards the in-memory fields.
        Me.ClearData()
        Delete = bResult
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim bResult As Boolean
        Dim rs As Recordset, strSQL As String
        ' Selects every column, but only the names read below are used. A column missing from the
        ' result raises an error and goes to L0.
        strSQL = "Select * From SvcOrderAir Where OrderAirID = " & lKey
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' When no row has this key, the function returns False without a message, and LoadFromDB
        ' turns that into a cleared object.
        If rs.EOF Then rs.Close() : LoadDataFromDB = False : Exit Function
        bResult = True
        '
        lCurrencyType = G_objService.SB_MyVal(rs.Fields("CurrencyType").Value)
        dMBLWeightCount = G_objService.SB_MyVal(rs.Fields("MBLWeightCount").Value)
        cFeeUnitPrice = G_objService.SB_MyVal(rs.Fields("FeeUnitPrice").Value)
        strOtherFeeNote = G_objService.SB_MyTrim(rs.Fields("OtherFeeNote").Value)
        cOtherFeeTotal = G_objService.SB_MyVal(rs.Fields("OtherFeeTotal").Value)
        lFreightPayType = G_objService.SB_MyVal(rs.Fields("FreightPayType").Value)
        lOtherPayType = G_objService.SB_MyVal(rs.Fields("OtherPayType").Value)
        strIATACode = G_objService.SB_MyTrim(rs.Fields("IATACode").Value)
        strAirAccCode = G_objService.SB_MyTrim(rs.Fields("AirAccCode").Value)
        strRateClass = G_objService.SB_MyTrim(rs.Fields("RateClass").Value)
        strPPWT = G_objService.SB_MyTrim(rs.Fields("PPWT").Value)
        strCCWT = G_objService.SB_MyTrim(rs.Fields("CCWT").Value)
        strPPValue = G_objService.SB_MyTrim(rs.Fields("PPValue").Value)
        strCCValue = G_objService.SB_MyTrim(rs.Fields("CCValue").Value)
        strPPTax = G_objService.SB_MyTrim(rs.Fields("PPTax").Value)
        strCCTax = G_objService.SB_MyTrim(rs.Fields("CCTax").Value)
        strPPAgent = G_objService.SB_MyTrim(rs.Fields("PPAgent").Value)
        strCCAgent = G_objService.SB_MyTrim(rs.Fields("CCAgent").Value)
        strPPCarrier = G_objService.SB_MyTrim(rs.Fields("PPCarrier").Value)
        strCCCarrier = G_objService.SB_MyTrim(rs.Fields("CCCarrier").Value)
        strPPTotal = G_objService.SB_MyTrim(rs.Fields("PPTotal").Value)
        strCCTotal = G_objService.SB_MyTrim(rs.Fields("CCTotal").Value)
        strValueCarr = G_objService.SB_MyTrim(rs.Fields("ValueCarr").Value)
        strValueCust = G_objService.SB_MyTrim(rs.Fields("ValueCust").Value)
        strValueInsu = G_objService.SB_MyTrim(rs.Fields("ValueInsu").Value)
        strTo1 = G_objService.SB_MyTrim(rs.Fields("To1").Value)
        strBy1 = G_objService.SB_MyTrim(rs.Fields("By1").Value)
        strTo2 = G_objService.SB_MyTrim(rs.Fields("To2").Value)
        strBy2 = G_objService.SB_MyTrim(rs.Fields("By2").Value)
        '
        rs.Close()
        Return bResult
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rs may still be Nothing if the select itself raised the error, so it is tested before
        ' its State is read.
        If Not rs Is Nothing Then If rs.State = ObjectStateEnum.adStateOpen Then rs.Close()
        Return False
    End Function
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Column names must match GetInsertSQL and LoadDataFromDB. Text values pass through
        ' SB_FormatSQLString inside single quotes, while numbers are concatenated bare.
        strSQL = "Update SvcOrderAir Set "
        strSQL = strSQL & "CurrencyType=" & lCurrencyType & ","
        strSQL = strSQL & "MBLWeightCount=" & dMBLWeightCount & ","
        strSQL = strSQL & "FeeUnitPrice=" & cFeeUnitPrice & ","
        strSQL = strSQL & "OtherFeeNote='" & G_objService.SB_FormatSQLString(strOtherFeeNote) & "',"
        strSQL = strSQL & "OtherFeeTotal=" & cOtherFeeTotal & ","
        strSQL = strSQL & "FreightPayType=" & lFreightPayType & ","
        strSQL = strSQL & "OtherPayType=" & lOtherPayType & ","
        strSQL = strSQL & "IATACode='" & G_objService.SB_FormatSQLString(strIATACode) & "',"
        strSQL = strSQL & "AirAccCode='" & G_objService.SB_FormatSQLString(strAirAccCode) & "',"
        strSQL = strSQL & "RateClass='" & G_objService.SB_FormatSQLString(strRateClass) & "',"
        strSQL = strSQL & "PPWT='" & G_objService.SB_FormatSQLString(strPPWT) & "',"
        strSQL = strSQL & "CCWT='" & G_objService.SB_FormatSQLString(strCCWT) & "',"
        strSQL = strSQL & "PPValue='" & G_objService.SB_FormatSQLString(strPPValue) & "',"
        strSQL = strSQL & "CCValue='" & G_objService.SB_FormatSQLString(strCCValue) & "',"
        strSQL = strSQL & "PPTax='" & G_objService.SB_FormatSQLString(strPPTax) & "',"
        strSQL = strSQL & "CCTax='" & G_objService.SB_FormatSQLString(strCCTax) & "',"
        strSQL = strSQL & "PPAgent='" & G_objService.SB_FormatSQLString(strPPAgent) & "',"
        strSQL = strSQL & "CCAgent='" & G_objService.SB_FormatSQLString(strCCAgent) & "',"
        strSQL = strSQL & "PPCarrier='" & G_objService.SB_FormatSQLString(strPPCarrier) & "',"
        strSQL = strSQL & "CCCarrier='" & G_objService.SB_FormatSQLString(strCCCarrier) & "',"
        strSQL = strSQL & "PPTotal='" & G_objService.SB_FormatSQLString(strPPTotal) & "',"
        strSQL = strSQL & "CCTotal='" & G_objService.SB_FormatSQLString(strCCTotal) & "',"
        strSQL = strSQL & "ValueCarr='" & G_objService.SB_FormatSQLString(strValueCarr) & "',"
        strSQL = strSQL & "ValueCust='" & G_objService.SB_FormatSQLString(strValueCust) & "',"
        strSQL = strSQL & "ValueInsu='" & G_objService.SB_FormatSQLString(strValueInsu) & "',"
        strSQL = strSQL & "To1='" & G_objService.SB_FormatSQLString(strTo1) & "',"
        strSQL = strSQL & "By1='" & G_objService.SB_FormatSQLString(strBy1) & "',"
        strSQL = strSQL & "To2='" & G_objService.SB_FormatSQLString(strTo2) & "',"
        strSQL = strSQL & "By2='" & G_objService.SB_FormatSQLString(strBy2) & "'"
        ' Precondition: lOrderAirID holds the row's key, as it does after a load or an insert.
        strSQL = strSQL & " Where OrderAirID=" & lOrderAirID
        Return strSQL
    End Function
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' OrderAirID is not in the column list. SaveToDB gets the key back through DB_GetInsertID.
        strSQL = "Insert Into SvcOrderAir ("
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "MBLWeightCount,"
        strSQL = strSQL & "FeeUnitPrice,"
        strSQL = strSQL & "OtherFeeNote,"
        strSQL = strSQL & "OtherFeeTotal,"
        strSQL = strSQL & "FreightPayType,"
        strSQL = strSQL & "OtherPayType,"
        strSQL = strSQL & "IATACode,"
        strSQL = strSQL & "AirAccCode,"
        strSQL = strSQL & "RateClass,"
        strSQL = strSQL & "PPWT,"
        strSQL = strSQL & "CCWT,"
        strSQL = strSQL & "PPValue,"
        strSQL = strSQL & "CCValue,"
        strSQL = strSQL & "PPTax,"
        strSQL = strSQL & "CCTax,"
        strSQL = strSQL & "PPAgent,"
        strSQL = strSQL & "CCAgent,"
        strSQL = strSQL & "PPCarrier,"
        strSQL = strSQL & "CCCarrier,"
        strSQL = strSQL & "PPTotal,"
        strSQL = strSQL & "CCTotal,"
        strSQL = strSQL & "ValueCarr,"
        strSQL = strSQL & "ValueCust,"
        strSQL = strSQL & "ValueInsu,"
        strSQL = strSQL & "To1,"
        strSQL = strSQL & "By1,"
        strSQL = strSQL & "To2,"
        strSQL = strSQL & "By2"
        ' The 29 values follow in the same order as the 29 column names above. A new column must
        ' go at the same position in both lists.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL & dMBLWeightCount & ","
        strSQL = strSQL & cFeeUnitPrice & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOtherFeeNote) & "',"
        strSQL = strSQL & cOtherFeeTotal & ","
        strSQL = strSQL & lFreightPayType & ","
        strSQL = strSQL & lOtherPayType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIATACode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAirAccCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRateClass) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPPWT) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCCWT) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPPValue) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCCValue) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPPTax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCCTax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPPAgent) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCCAgent) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPPCarrier) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCCCarrier) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPPTotal) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCCTotal) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strValueCarr) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strValueCust) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strValueInsu) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTo1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBy1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTo2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBy2) & "'"
        strSQL = strSQL & ")"
        Return strSQL
    End Function
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' With bCopy True, the currency type, both pay types, IATA code, air account code and rate
        ' class are kept and only the remaining fields are reset. By default everything is reset.
        If Not bCopy Then
            lCurrencyType = 0
            lFreightPayType = 0
            lOtherPayType = 0
            strIATACode = ""
            strAirAccCode = ""
            strRateClass = ""
        End If
        ' Every call, copy or not, leaves the object New with ID -1, so a following SaveToDB
        ' inserts.
        lObjStatus = SysObjStatusConstants.SysObjStatusNew

        lOrderAirID = -1

        strOtherFeeNote = ""
        cOtherFeeTotal = 0
        dMBLWeightCount = 0
        cFeeUnitPrice = 0
        ' PPWT, PPAgent, PPTotal, ValueCarr and ValueCust start with fixed texts rather than empty
        ' strings, so a new record carries them unless they are edited.
        strPPWT = "AS ARRANGE"
        strCCWT = ""
        strPPValue = ""
        strCCValue = ""
        strPPTax = ""
        strCCTax = ""
        strPPAgent = "AS ARRANGE"
        strCCAgent = ""
        strPPCarrier = ""
        strCCCarrier = ""
        strPPTotal = "AS ARRANGE"
        strCCTotal = ""
        strValueCarr = "N.V.D"
        strValueCust = "N.C.V"
        strValueInsu = ""
        strTo1 = ""
        strBy1 = ""
        strTo2 = ""
        strBy2 = ""
    End Sub
    Private Sub SetDefaultNew()
        Me.ClearData()
    End Sub
    Private Sub ChangeObjStatus()
        ' Only Loaded moves to Changed. New stays New, so the eventual save is still an insert,
        ' and Changed and Check are left as they are.
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew
            Case SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusLoaded
                lObjStatus = SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusCheck
        End Select
    End Sub

    '
    Public Sub CaculateRateClass(ByVal lOrderBillID As Integer)
        Dim dFeeUnit As Double
        ' dMBLWeightCount must be set before this call, because it is passed to the lookup and
        ' then scales the other fees. The unit price is read back from dFeeUnit after
        ' SV_GetAirRateClass returns.
        strRateClass = G_objService.SV_GetAirRateClass(lOrderBillID, dMBLWeightCount, dFeeUnit)
        ' Fields are written directly, not through the setters, so neither this routine nor
        ' CaculateOtherFee changes lObjStatus. A Loaded object stays Loaded, and SaveToDB writes
        ' these results only once some setter has marked the object Changed.
        cFeeUnitPrice = dFeeUnit
        Call CaculateOtherFee(lOrderBillID)
    End Sub
    ''' <summary>
    ''' Rebuilds strOtherFeeNote and cOtherFeeTotal from note text. Each line is read as a label, a
    ''' space, then an amount, and an amount ending in * is a per-weight rate that gets multiplied
    ''' out.
    ''' </summary>
    Private Sub CvtNoteToItem(ByVal strOtherFee As String)
        Dim strOtherFeeStr As String, strLine As String
        Dim iPos As Integer
        Dim strLeft As String
        Dim sFeeItem As String, dOtherFeeTotal As Double, dItemValue As Double
        '
        strOtherFeeStr = ""
        dOtherFeeTotal = 0
        strLine = strOtherFee

        ' Only lines ending in CrLf are processed. Text after the last CrLf is dropped from both
        ' the note and the total.
        Do While InStr(strLine, vbCrLf) >= 1
            iPos = InStr(strLine, vbCrLf)
            strLeft = Left(strLine, iPos - 1)
            ' Removes the line plus the two CrLf characters. For example, "A 5" & vbCrLf & "B 6" &
            ' vbCrLf leaves "B 6" & vbCrLf.
            strLine = Right(strLine, Len(strLine) - iPos - 1)

            ' The amount is everything after the first space. With no space, InStr gives 0 and the
            ' whole line is taken.
            sFeeItem = Right(strLeft, Len(strLeft) - InStr(strLeft, " "))
            If InStr(1, sFeeItem, "*") > 0 Then
                ' Drops the last character and multiplies. "FSC 1.2*" with weight 100 gives 1.2 ×
                ' 100 = 120, formatted "120.00" and stored as 120, and the line becomes "FSC 120".
                ' Val reads only up to the first character it cannot parse, so "1,234.50" gives 1.
                dItemValue = Format((Val(Left(sFeeItem, Len(sFeeItem) - 1)) * dMBLWeightCount), "0.00")
                strOtherFeeStr = strOtherFeeStr & (Replace(strLeft, sFeeItem, dItemValue) & vbCrLf)
            Else
                ' A plain amount keeps its line verbatim and adds whatever Val reads from it.
                dItemValue = Val(sFeeItem)
                strOtherFeeStr = strOtherFeeStr & (strLeft & vbCrLf)
            End If

            ' Every processed line adds to the total, including lines whose amount Val reads as 0.
            dOtherFeeTotal = dOtherFeeTotal + dItemValue
        Loop

        strOtherFeeNote = strOtherFeeStr
        cOtherFeeTotal = dOtherFeeTotal

    End Sub
    ''' <summary>
    ''' Rebuilds the other-fee note and total from fee rows matching the bill's carrier and the area
    ''' of its delivery port's country. Does nothing unless the bill ID is positive.
    ''' </summary>
    Private Sub CaculateOtherFee(ByVal lOBLID As Integer)
        Dim rsFee As Recordset, strSQL As String, cFeeTotal As Decimal
        If lOBLID > 0 Then
            strSQL = "Select TsInputFee.Note,TsInputFee.UnitPrice,TsInputFee.UnitType,TsInputFee.CurrencyType"
            strSQL = strSQL & " From TsInputFee,SvcOrderBill,SvcOrderPort,TsMBLAirFee,MTPort,MTCountry,MTFeeType"
            strSQL = strSQL & " Where SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
            strSQL = strSQL & " And SvcOrderPort.DeliveryPortNo=MTPort.PortNo"
            strSQL = strSQL & " And MTPort.CountryNo = MTCountry.CountryNo"
            strSQL = strSQL & " And MTCountry.AreaTypeIdx = TsMBLAirFee.AreaTypeIdx"
            strSQL = strSQL & " And TsMBLAirFee.IATAFeeGrpNo = TsInputFee.FeeGroupNo"
            ' *= is the old-style outer join operator, so TsInputFee rows with no matching
            ' MTFeeType still come back.
            strSQL = strSQL & " And TsInputFee.FeeTypeNo*=MTFeeType.FeeTypeNo"
            strSQL = strSQL & " And TsMBLAirFee.CarrierNo=SvcOrderBill.CarrierNo"
            strSQL = strSQL & " And (SvcOrderBill.OrderBillID=" & lOBLID & ")"
            rsFee = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not rsFee.EOF Then
                ' Cleared only once at least one row is found, so an empty result keeps the
                ' previous note and total.
                strOtherFeeNote = ""
                cOtherFeeTotal = 0
                Do While Not rsFee.EOF
                    ' For UnitType 3 the UnitPrice is used as it is. Any other unit type
                    ' multiplies it by the MBL weight count.
                    If G_objService.SB_MyVal(rsFee.Fields("UnitType").Value) = 3 Then
                        cFeeTotal = G_objService.SB_MyVal(rsFee.Fields("UnitPrice").Value)
                    Else
                        cFeeTotal = G_objService.SB_MyVal(rsFee.Fields("UnitPrice").Value) * dMBLWeightCount
                    End If
                    ' Int cuts to two decimals instead of rounding. Example: 1.5 × 123.457 =
                    ' 185.1855, × 100 = 18518.55, Int gives 18518, so 185.18 is added.
                    cFeeTotal = Int(cFeeTotal * 100) / 100
                    cOtherFeeTotal = cOtherFeeTotal + cFeeTotal
                    ' Each line is the trimmed Note passed through SB_GetStringFixLength with 5
                    ' and True, followed by the amount in "###,###,###.00" form. For example,
                    ' 1234.5 becomes "1,234.50".
                    strOtherFeeNote = strOtherFeeNote & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rsFee.Fields("Note").Value), 5, True) & Format(cFeeTotal, "###,###,###.00") & vbCrLf
                    rsFee.MoveNext()
                Loop
            End If
            ' Closed whether or not any row was read, but only inside the positive-ID branch where
            ' it was opened.
            rsFee.Close()
        End If
    End Sub

End Class
