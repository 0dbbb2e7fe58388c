' Holds one SvcOrderProfit row (income and cost in several currencies, four exchange rates, a
' profit share rate and totals) in memory and moves it to and from the database through the shared
' G_objService connection. Property setters move the object from unchanged to changed. SaveToDB
' uses lObjStatus to pick between an insert (new), an update (changed) or nothing (unchanged).
' Before writing, exchange rates near zero are filled from stored rate tables, system values or
' fixed constants. After an update in which a rate changed, the linked order bill's profit is
' refreshed and the new rates are copied to the related rows. SetService must supply a connected
' server before any load, save or delete.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports ADODB
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Keeps a single profit row. An OrderProfitID of -1 together with SCNewStatus means the object has
''' no stored row yet.
''' </summary>
Public Class SvcOrderProfit
    Inherits SysBaseCargo
    ''' <summary>
    ''' Chooses the SaveToDB path. ChangeObjStatus only moves it from SCUnChanged to SCChanged;
    ''' load, save, copy, delete and ClearData set it directly.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    Private strErrorMsg As String

    ''' <summary>
    ''' The primary key of the row. -1 means not stored; the insert assigns the real value.
    ''' </summary>
    Private lOrderProfitID As Integer
    Private cIncomeRMB As Decimal
    Private cCostRMB As Decimal
    Private cIncomeUSD As Decimal
    Private cCostUSD As Decimal
    Private cUSDExchangeRate As Decimal
    ''' <summary>
    ''' ClearData defaults this to 1, while every other amount and rate starts at 0.
    ''' </summary>
    Private cProfitShareRate As Decimal
    Private cIncomeHKD As Decimal
    Private cCostHKD As Decimal
    Private cHKDExchangeRate As Decimal
    Private cTotalProfit As Decimal
    Private cTotalKB As Decimal
    Private cTotalComm As Decimal
    Private cEURExchangeRate As Decimal
    Private cIncomeEUR As Decimal
    Private cCostEUR As Decimal
    Private cJPYExchangeRate As Decimal

    ''' <summary>
    ''' Set by each of the four exchange-rate setters when the value really differs; UpdateProfit
    ''' runs only when it is True.
    ''' </summary>
    Private bExRateChange As Boolean = False
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The server is kept only when it reports a live connection, so a disconnected server never
    ''' replaces one that is already set.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' This setter writes the status directly and skips ChangeObjStatus, so a caller can force a
    ''' new or changed status.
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

    Public Property OrderProfitID() As Integer
        Get
            OrderProfitID = lOrderProfitID
        End Get
        Set(ByVal Value As Integer)
            lOrderProfitID = Value
        End Set
    End Property

    Public Property IncomeRMB() As Decimal
        Get
            IncomeRMB = cIncomeRMB
        End Get
        Set(ByVal Value As Decimal)
            ' Every amount setter follows this pattern: assigning an equal value leaves the status
            ' alone. For example, a loaded object with IncomeRMB 0 set to 100 becomes SCChanged,
            ' and setting 100 again does nothing.
            If Me.cIncomeRMB <> Value Then
                Me.cIncomeRMB = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CostRMB() As Decimal
        Get
            CostRMB = cCostRMB
        End Get
        Set(ByVal Value As Decimal)
            If Me.cCostRMB <> Value Then
                Me.cCostRMB = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IncomeUSD() As Decimal
        Get
            IncomeUSD = cIncomeUSD
        End Get
        Set(ByVal Value As Decimal)
            If Me.cIncomeUSD <> Value Then
                Me.cIncomeUSD = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CostUSD() As Decimal
        Get
            CostUSD = cCostUSD
        End Get
        Set(ByVal Value As Decimal)
            If Me.cCostUSD <> Value Then
                Me.cCostUSD = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property USDExchangeRate() As Decimal
        Get
            USDExchangeRate = cUSDExchangeRate
        End Get
        Set(ByVal Value As Decimal)
            ' Unlike the amount setters, the four rate setters also raise bExRateChange, which
            ' makes SaveToDB's update path refresh the linked bill afterwards.
            If Me.cUSDExchangeRate <> Value Then
                Me.cUSDExchangeRate = Value
                bExRateChange = True
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProfitShareRate() As Decimal
        Get
            ProfitShareRate = cProfitShareRate
        End Get
        Set(ByVal Value As Decimal)
            If Me.cProfitShareRate <> Value Then
                Me.cProfitShareRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IncomeHKD() As Decimal
        Get
            IncomeHKD = cIncomeHKD
        End Get
        Set(ByVal Value As Decimal)
            If Me.cIncomeHKD <> Value Then
                Me.cIncomeHKD = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CostHKD() As Decimal
        Get
            CostHKD = cCostHKD
        End Get
        Set(ByVal Value As Decimal)
            If Me.cCostHKD <> Value Then
                Me.cCostHKD = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HKDExchangeRate() As Decimal
        Get
            HKDExchangeRate = cHKDExchangeRate
        End Get
        Set(ByVal Value As Decimal)
            If Me.cHKDExchangeRate <> Value Then
                Me.cHKDExchangeRate = Value
                bExRateChange = True
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalProfit() As Decimal
        Get
            TotalProfit = cTotalProfit
        End Get
        Set(ByVal Value As Decimal)
            If Me.cTotalProfit <> Value Then
                Me.cTotalProfit = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalKB() As Decimal
        Get
            TotalKB = cTotalKB
        End Get
        Set(ByVal Value As Decimal)
            If Me.cTotalKB <> Value Then
                Me.cTotalKB = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalComm() As Decimal
        Get
            TotalComm = cTotalComm
        End Get
        Set(ByVal Value As Decimal)
            If Me.cTotalComm <> Value Then
                Me.cTotalComm = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EURExchangeRate() As Decimal
        Get
            EURExchangeRate = cEURExchangeRate
        End Get
        Set(ByVal Value As Decimal)
            If Me.cEURExchangeRate <> Value Then
                Me.cEURExchangeRate = Value
                bExRateChange = True
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property JPYExchangeRate() As Decimal
        Get
            JPYExchangeRate = cJPYExchangeRate
        End Get
        Set(ByVal Value As Decimal)
            If Me.cJPYExchangeRate <> Value Then
                Me.cJPYExchangeRate = Value
                bExRateChange = True
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IncomeEUR() As Decimal
        Get
            IncomeEUR = cIncomeEUR
        End Get
        Set(ByVal Value As Decimal)
            If Me.cIncomeEUR <> Value Then
                Me.cIncomeEUR = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CostEUR() As Decimal
        Get
            CostEUR = cCostEUR
        End Get
        Set(ByVal Value As Decimal)
            If Me.cCostEUR <> Value Then
                Me.cCostEUR = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' With no argument the current OrderProfitID is reloaded. Success sets the ID and marks the
    ''' object unchanged. A failure clears every field and appends the error text to strErrorMsg.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        'On Error GoTo L1

        If lKey < 0 Then
            lKey = lOrderProfitID
        End If
        ' A negative key (including -1 from a cleared object) returns False with no message and no
        ' change to the fields.
        If lKey < 0 Then
            Exit Function
        End If

        Dim bLoaded As Boolean

        bLoaded = False
        ' LoadDataFromDB fills only the value fields, so the ID is assigned here once the row has
        ' been found.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                Me.lOrderProfitID = lKey
                bLoaded = True
            Else
                GoTo L1
            End If
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' A fresh load matches the stored row, so later setter calls start from unchanged and lead
        ' to an update, not an insert.
        Me.lObjStatus = SysConst.SysObjStatusConstants.SCUnChanged
        LoadFromDB = bLoaded
        Exit Function
' Reached only by GoTo. ClearData resets the ID to -1 and the status to new, so a failed load
' never leaves half-loaded values that look like a stored row.
L1:
        ClearData()
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Loads a row and then detaches it (ID -1, status new), so the next SaveToDB inserts a
    ''' duplicate of that row under a new key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bCopied As Boolean
        If lKey < 0 Then
            lKey = lOrderProfitID
        End If
        ' Negative keys return the default False and leave the object untouched.
        If lKey < 0 Then
            Exit Function
        End If

        bCopied = False
        ' The values in memory already match the stored row, so no reload is needed. The ID is
        ' dropped as below, and SaveToDB sets it on insert.
        If lKey = lOrderProfitID And lObjStatus = SysConst.SysObjStatusConstants.SCUnChanged Then
            'same object
            Me.lOrderProfitID = -1
            Me.lObjStatus = SysConst.SysObjStatusConstants.SCNewStatus
            CopyFromDB = True
            Exit Function
        End If

        'load data from db
        bCopied = LoadFromDB(lKey)
        ' LoadFromDB has already set the ID to the loaded key and the status to unchanged; both
        ' are overwritten here to turn the loaded data into a new record.
        If bCopied Then
            'change the state to new
            Me.lOrderProfitID = -1
            Me.lObjStatus = SysConst.SysObjStatusConstants.SCNewStatus
            CopyFromDB = True
            Exit Function
        End If

        'error now 
        CopyFromDB = False

    End Function

    ''' <summary>
    ''' lFromType and lBillKey are used only on insert, to link the new profit row to a bill through
    ''' GetSetIDsString. The update path ignores them.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        'this function save the objectbill into the db insert or update
        'On Error GoTo L1

        Dim bSaved As Boolean
        Dim strSQL As String
        ' Each path either sets bSaved or jumps to L1, so the function returns True only after a
        ' completed insert, a completed update or a no-op on an unchanged object.
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SCNewStatus
                    'new records
                    CheckExchangeRate()
                    strSQL = GetInsertSQL()
                    ' The new key comes from the insert; any earlier ID is overwritten here.
                    Me.lOrderProfitID = G_objService.DB_GetInsertID(strSQL, False)
                    ' A key of 0 or below from DB_GetInsertID is treated as a failed insert.
                    If Me.lOrderProfitID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SCUnChanged
                        bSaved = True
                        ' Only bill keys above 0 get linked, so the -1 passed by SetDefExchByETD
                        ' never links a bill.
                        If lBillKey > 0 Then
                            ' By this point the row is inserted and the status is unchanged. If
                            ' the link fails, the function returns False, but calling it again
                            ' does not insert a second row.
                            If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, SysConst.SvcIDOrderBillConstants.SvcIDOrderProfit, lBillKey, lOrderProfitID), False) Then
                                strErrorMsg = "关联单据错误!"
                                GoTo L1
                            End If
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.SCChanged
                    'change records
                    CheckExchangeRate()
                    ' The update writes only the four exchange rates and ProfitShareRate. Income,
                    ' cost and total values changed through the setters are not part of this
                    ' statement.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SCUnChanged
                        bSaved = True
                        ' UpdateProfit runs after the status is set to unchanged, which its own
                        ' check requires. It acts only if a rate setter raised bExRateChange.
                        UpdateProfit()
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Saving an unchanged object succeeds without touching the database.
                Case SysConst.SysObjStatusConstants.SCUnChanged
                    bSaved = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        SaveToDB = bSaved
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by the given key, or by the current ID when none is given. A successful delete
    ''' clears the object, so the same instance can then be filled and saved as a new row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        'On Error GoTo L1

        If lKey < 0 Then
            lKey = lOrderProfitID
        End If
        ' The message asks the caller for an ID.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim bDeleted As Boolean
        Dim strSQL As String

        bDeleted = False
        If G_objService.DB_IsConnect Then
            ' The key is an Integer, so the statement can only contain a number.
            strSQL = "Delete SvcOrderProfit Where OrderProfitID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SCNewStatus
                bDeleted = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bDeleted = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' ClearData runs only on success. On failure L1 returns False and keeps the current
        ' values.
        ClearData()
        Return bDeleted
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function


    ''' <summary>
    ''' Reads one row by key into the value fields. It does not set OrderProfitID or lObjStatus;
    ''' LoadFromDB and SetDefExchByETD set those after it returns True.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        'Create the sql statement
        'get the data
        'On Error GoTo L0

        Dim bLoadData As Boolean
        'open the recordset
        Dim adoRecSour As ADODB.Recordset
        adoRecSour = G_objService.DB_ExecSelectSQL("Select * From SvcOrderProfit Where OrderProfitID = " & lKey, False)

        ' An empty result closes the recordset and returns False, and the fields keep their
        ' previous values.
        If adoRecSour.EOF Then
            bLoadData = False
            adoRecSour.Close()
            Exit Function
        End If
        bLoadData = True

        ' Each column goes through SB_MyVal before being stored in the Decimal field. Assigning
        ' the fields directly skips ChangeObjStatus and leaves bExRateChange as it is.
        Me.cIncomeRMB = G_objService.SB_MyVal(adoRecSour.Fields("IncomeRMB").Value)
        Me.cCostRMB = G_objService.SB_MyVal(adoRecSour.Fields("CostRMB").Value)
        Me.cIncomeUSD = G_objService.SB_MyVal(adoRecSour.Fields("IncomeUSD").Value)
        Me.cCostUSD = G_objService.SB_MyVal(adoRecSour.Fields("CostUSD").Value)
        Me.cUSDExchangeRate = G_objService.SB_MyVal(adoRecSour.Fields("USDExchangeRate").Value)
        Me.cProfitShareRate = G_objService.SB_MyVal(adoRecSour.Fields("ProfitShareRate").Value)
        Me.cIncomeHKD = G_objService.SB_MyVal(adoRecSour.Fields("IncomeHKD").Value)
        Me.cCostHKD = G_objService.SB_MyVal(adoRecSour.Fields("CostHKD").Value)
        Me.cHKDExchangeRate = G_objService.SB_MyVal(adoRecSour.Fields("HKDExchangeRate").Value)
        Me.cTotalProfit = G_objService.SB_MyVal(adoRecSour.Fields("TotalProfit").Value)
        Me.cTotalKB = G_objService.SB_MyVal(adoRecSour.Fields("TotalKB").Value)
        Me.cTotalComm = G_objService.SB_MyVal(adoRecSour.Fields("TotalComm").Value)
        Me.cEURExchangeRate = G_objService.SB_MyVal(adoRecSour.Fields("EURExchangeRate").Value)
        Me.cIncomeEUR = G_objService.SB_MyVal(adoRecSour.Fields("IncomeEUR").Value)
        Me.cCostEUR = G_objService.SB_MyVal(adoRecSour.Fields("CostEUR").Value)
        Me.cJPYExchangeRate = G_objService.SB_MyVal(adoRecSour.Fields("JPYExchangeRate").Value)

        adoRecSour.Close()
        Return bLoadData
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds the statement used for changed objects. It includes only the rate columns and the
    ''' profit share rate, keyed by the current OrderProfitID.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        'update SQL
        Dim strResult As String
        strResult = "Update SvcOrderProfit Set "
        strResult = strResult & "USDExchangeRate=" & cUSDExchangeRate & ","
        strResult = strResult & "ProfitShareRate=" & cProfitShareRate & ","
        strResult = strResult & "HKDExchangeRate=" & cHKDExchangeRate & ","
        strResult = strResult & "EURExchangeRate=" & cEURExchangeRate & ","
        strResult = strResult & "JPYExchangeRate=" & cJPYExchangeRate
        strResult = strResult & " Where OrderProfitID=" & lOrderProfitID
        Return strResult
    End Function

    ''' <summary>
    ''' The column list and the value list each hold the same 16 fields in the same order, so a
    ''' column added to one must be added to the other at the same position. OrderProfitID is left
    ''' out because the insert returns the new key.
    ''' </summary>
    Private Function GetInsertSQL() As String
        'insert SQL
        Dim strResult As String
        strResult = "Insert Into SvcOrderProfit ("
        strResult = strResult & "IncomeRMB,"
        strResult = strResult & "CostRMB,"
        strResult = strResult & "IncomeUSD,"
        strResult = strResult & "CostUSD,"
        strResult = strResult & "USDExchangeRate,"
        strResult = strResult & "ProfitShareRate,"
        strResult = strResult & "IncomeHKD,"
        strResult = strResult & "CostHKD,"
        strResult = strResult & "HKDExchangeRate,"
        strResult = strResult & "TotalProfit,"
        strResult = strResult & "TotalKB,"
        strResult = strResult & "TotalComm,"
        strResult = strResult & "EURExchangeRate,"
        strResult = strResult & "IncomeEUR,"
        strResult = strResult & "CostEUR,"
        strResult = strResult & "JPYExchangeRate"
        strResult = strResult & ") Values("

        strResult = strResult & cIncomeRMB & ","
        strResult = strResult & cCostRMB & ","
        strResult = strResult & cIncomeUSD & ","
        strResult = strResult & cCostUSD & ","
        strResult = strResult & cUSDExchangeRate & ","
        strResult = strResult & cProfitShareRate & ","
        strResult = strResult & cIncomeHKD & ","
        strResult = strResult & cCostHKD & ","
        strResult = strResult & cHKDExchangeRate & ","
        strResult = strResult & cTotalProfit & ","
        strResult = strResult & cTotalKB & ","
        strResult = strResult & cTotalComm & ","
        strResult = strResult & cEURExchangeRate & ","
        strResult = strResult & cIncomeEUR & ","
        strResult = strResult & cCostEUR & ","
        strResult = strResult & cJPYExchangeRate & ""
        strResult = strResult & ")"

        Return strResult
    End Function

    ''' <summary>
    ''' Resets the object to a new, unstored state: ID -1, all amounts and rates 0, and
    ''' ProfitShareRate 1. The zero rates are filled by CheckExchangeRate on the next save. The
    ''' bCopy argument does not change what is reset.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        'this will reset all variable to default value
        lObjStatus = SysConst.SysObjStatusConstants.SCNewStatus

        lOrderProfitID = -1
        cIncomeRMB = 0
        cCostRMB = 0
        cIncomeUSD = 0
        cCostUSD = 0
        cIncomeHKD = 0
        cCostHKD = 0
        cTotalProfit = 0
        cTotalKB = 0
        cTotalComm = 0
        cEURExchangeRate = 0
        cHKDExchangeRate = 0
        cUSDExchangeRate = 0
        cProfitShareRate = 1
        cIncomeEUR = 0
        cCostEUR = 0
        cProfitShareRate = 1
        cJPYExchangeRate = 0
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only SCUnChanged moves, to SCChanged. A new object stays new, so edits made before the first
    ''' save still lead to an insert, and the other states stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        'here will set the objectstaues according to the different values
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SCNewStatus
            Case SysConst.SysObjStatusConstants.SCChanged
            Case SysConst.SysObjStatusConstants.SCUnChanged
                lObjStatus = SysConst.SysObjStatusConstants.SCChanged
            Case SysConst.SysObjStatusConstants.SCDeleted
        End Select
    End Sub

    ''' <summary>
    ''' Each rate whose absolute value is below 0.01 is replaced in order: first by the latest
    ''' stored rate dated up to now (codes 1 to 4 are used for USD, HKD, EUR and JPY here), then by
    ''' a system value, then by a constant. For example, a USD rate of 0 with no stored rate and a
    ''' system value of 0 ends up as 7. Rates of 0.01 or more are left unchanged.
    ''' </summary>
    Private Sub CheckExchangeRate()
        If Math.Abs(cUSDExchangeRate) < 0.01 Then
            cUSDExchangeRate = GetDefTsExchRateNew(G_objService, 1, " And ExchDate<=GetDate()")
            If Math.Abs(cUSDExchangeRate) < 0.01 Then
                cUSDExchangeRate = Val(G_objService.DB_GetSystemValue(4))
            End If
            ' Val turns the system value text into a number, so text that does not start with a
            ' number gives 0 and falls through to the constant.
            If Math.Abs(cUSDExchangeRate) < 0.01 Then
                cUSDExchangeRate = 7
            End If
        End If

        If Math.Abs(cHKDExchangeRate) < 0.01 Then
            cHKDExchangeRate = GetDefTsExchRateNew(G_objService, 2, " And ExchDate<=GetDate()")
            If Math.Abs(cHKDExchangeRate) < 0.01 Then
                cHKDExchangeRate = Val(G_objService.DB_GetSystemValue(9))
            End If
            If Math.Abs(cHKDExchangeRate) < 0.01 Then
                cHKDExchangeRate = 0.9D
            End If
        End If

        If Math.Abs(cEURExchangeRate) < 0.01 Then
            cEURExchangeRate = GetDefTsExchRateNew(G_objService, 3, " And ExchDate<=GetDate()")
            If Math.Abs(cEURExchangeRate) < 0.01 Then
                cEURExchangeRate = Val(G_objService.DB_GetSystemValue(8))
            End If
            If Math.Abs(cEURExchangeRate) < 0.01 Then
                cEURExchangeRate = 10
            End If
        End If

        ' JPY has no system-value step; it goes from the stored rate straight to the constant.
        If Math.Abs(cJPYExchangeRate) < 0.01 Then
            cJPYExchangeRate = GetDefTsExchRateNew(G_objService, 4, " And ExchDate<=GetDate()")
            If Math.Abs(cJPYExchangeRate) < 0.01 Then
                cJPYExchangeRate = 0.08D
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes dependent data after a rate change. It finds the order bill linked to this profit
    ''' row, asks the server to recalculate that bill's profit, and then copies this row's rates to
    ''' the profit rows linked through SvcHBill for the same bill.
    ''' </summary>
    Private Sub UpdateProfit()
        ' SaveToDB calls this only after setting the status to unchanged, so the new-status check
        ' matters only if it is called from somewhere else.
        If bExRateChange And Not lObjStatus = SysConst.SysObjStatusConstants.SCNewStatus Then
            Dim strSQL As String
            Dim RecProfit As ADODB.Recordset

            ' If several bills point to this profit row, only the first one returned is used.
            strSQL = "Select SvcOrderBill.OrderBillID From SvcOrderBill,SvcOrderProfit Where SvcOrderBill.OrderProfitID=SvcOrderProfit.OrderProfitID And (SvcOrderProfit.OrderProfitID=" & lOrderProfitID & ")"
            RecProfit = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not RecProfit.EOF Then
                ' The bill's profit is recalculated before the related rows get the new rates, and
                ' the result of this call is not checked.
                G_objService.SV_UpdateOrderBillProfit(CInt(RecProfit.Fields("OrderBillID").Value))

                ' An UPDATE with a FROM join: every SvcOrderProfit row reached through SvcHBill
                ' for this bill gets this object's four rates and share rate. The result of the
                ' statement is ignored.
                strSQL = "Update SvcOrderProfit Set USDExchangeRate=" & cUSDExchangeRate & ","
                strSQL = strSQL & "HKDExchangeRate=" & cHKDExchangeRate & ","
                strSQL = strSQL & "EURExchangeRate=" & cEURExchangeRate & ","
                strSQL = strSQL & "JPYExchangeRate=" & cJPYExchangeRate & ","
                strSQL = strSQL & "ProfitShareRate=" & cProfitShareRate
                strSQL = strSQL & " From SvcOrderProfit,SvcHBill Where SvcHBill.OrderProfitID=SvcOrderProfit.OrderProfitID And (SvcHBill.OrderBillID=" & RecProfit.Fields("OrderBillID").Value & ")"

                G_objService.DB_ExecUpdateSQL(strSQL, False)

            End If
            RecProfit.Close()

        End If
    End Sub

    ''' <summary>
    ''' Loads the given profit row and sets its four rates to the latest stored rates on or before
    ''' the departure date, then saves through the normal update path. If the row does not exist,
    ''' nothing happens.
    ''' </summary>
    Public Sub SetDefExchByETD(ByVal lPftID As Integer, ByVal dtETD As Date)
        Dim dblRate As Decimal
        Dim strDate As String

        ' Dates on or before 1910-01-01 are treated as missing and replaced with today's date.
        If dtETD <= CDate("1910-01-01") Then
            dtETD = VB.Today
        End If

        ' The date is formatted as yyyy-MM-dd and quoted into the ExchDate filter for each rate
        ' lookup.
        strDate = VB.Format(dtETD, "yyyy-MM-dd")
        ' LoadDataFromDB fills only the value fields. The ID and status are set here, so the save
        ' below updates the given row.
        If LoadDataFromDB(lPftID) Then
            lOrderProfitID = lPftID
            lObjStatus = SysConst.SysObjStatusConstants.SCUnChanged
            'US
            dblRate = GetDefTsExchRateNew(G_objService, 1, " And ExchDate<='" & strDate & "'")
            ' A rate is replaced only when the lookup gives a value above 0. Assigning it through
            ' the property marks the object changed and raises bExRateChange only when the value
            ' differs from the stored one.
            If dblRate > 0 Then USDExchangeRate = dblRate
            'HK
            dblRate = GetDefTsExchRateNew(G_objService, 2, " And ExchDate<='" & strDate & "'")
            If dblRate > 0 Then HKDExchangeRate = dblRate
            'EU
            dblRate = GetDefTsExchRateNew(G_objService, 3, " And ExchDate<='" & strDate & "'")
            If dblRate > 0 Then EURExchangeRate = dblRate
            'JP
            dblRate = GetDefTsExchRateNew(G_objService, 4, " And ExchDate<='" & strDate & "'")
            If dblRate > 0 Then JPYExchangeRate = dblRate

            ' If no rate differed, the status is still unchanged and the save does nothing.
            ' Otherwise the update path runs CheckExchangeRate and UpdateProfit. The result is not
            ' checked, and the -1 bill key never links a bill.
            SaveToDB(0, -1)
        End If
    End Sub

End Class
