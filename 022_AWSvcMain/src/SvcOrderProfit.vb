' Maps one SvcOrderProfit row (income and cost per currency, exchange rates, profit share rate and
' totals) to an object. It keeps a status of New, Loaded or Updated, and that status decides what
' SaveToDB does. SetService must first supply a connected server, because every database method
' goes through G_objService. Property setters move a Loaded object to Updated, and the rate
' setters also flag a rate change. SaveToDB fills in missing rates, then either inserts the row
' and links it to an order bill, or updates the rates and has the linked bill's profit recomputed.
Imports ADODB


Public Class SvcOrderProfit
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: New inserts, Updated runs the rate update, Loaded writes nothing, and any
    ''' other value makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append ErrorToString to whatever text is already here, and no method in this
    ''' class clears it, so messages from several failed calls pile up.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Holds -1 while the object has no stored row. It is set by a successful load or insert, and
    ''' LoadFromDB, CopyFromDB and Delete use it as their key when none is passed.
    ''' </summary>
    Private lOrderProfitID As Integer
    Private cIncomeRMB As Decimal
    Private cCostRMB As Decimal
    Private cIncomeUSD As Decimal
    Private cCostUSD As Decimal
    Private cUSDExchangeRate As Decimal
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
    ''' Set to True by each of the four exchange-rate setters when a rate really changes.
    ''' UpdateProfit recomputes the order bill only when it is True.
    ''' </summary>
    Private bExRateChange As Boolean = False
    ''' <summary>
    ''' Starts as an unsaved object: ID -1, zero amounts and rates, and a profit share rate of 1.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()

    End Sub

    ''' <summary>
    ''' Stores the server only when it reports a live connection. On False, any server held before
    ''' stays in use.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigned directly with no transition rules, unlike the data setters, so a caller can
            ' force which branch SaveToDB takes.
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
            ' Setting the ID alone leaves the status unchanged, so a later save still follows the
            ' current status rather than treating this as a loaded row.
            lOrderProfitID = Value
        End Set
    End Property

    Public Property IncomeRMB() As Decimal
        Get
            IncomeRMB = cIncomeRMB
        End Get
        Set(ByVal Value As Decimal)
            ' Setters compare first, so assigning an equal value neither marks the object Updated
            ' nor, for the rate setters, flags a rate change.
            If cIncomeRMB <> Value Then
                cIncomeRMB = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CostRMB() As Decimal
        Get
            CostRMB = cCostRMB
        End Get
        Set(ByVal Value As Decimal)
            If cCostRMB <> Value Then
                cCostRMB = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IncomeUSD() As Decimal
        Get
            IncomeUSD = cIncomeUSD
        End Get
        Set(ByVal Value As Decimal)
            If cIncomeUSD <> Value Then
                cIncomeUSD = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CostUSD() As Decimal
        Get
            CostUSD = cCostUSD
        End Get
        Set(ByVal Value As Decimal)
            If cCostUSD <> Value Then
                cCostUSD = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property USDExchangeRate() As Decimal
        Get
            USDExchangeRate = cUSDExchangeRate
        End Get
        Set(ByVal Value As Decimal)
            If cUSDExchangeRate <> Value Then
                cUSDExchangeRate = Value
                bExRateChange = True
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ProfitShareRate() As Decimal
        Get
            ProfitShareRate = cProfitShareRate
        End Get
        Set(ByVal Value As Decimal)
            If cProfitShareRate <> Value Then
                cProfitShareRate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IncomeHKD() As Decimal
        Get
            IncomeHKD = cIncomeHKD
        End Get
        Set(ByVal Value As Decimal)
            If cIncomeHKD <> Value Then
                cIncomeHKD = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CostHKD() As Decimal
        Get
            CostHKD = cCostHKD
        End Get
        Set(ByVal Value As Decimal)
            If cCostHKD <> Value Then
                cCostHKD = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HKDExchangeRate() As Decimal
        Get
            HKDExchangeRate = cHKDExchangeRate
        End Get
        Set(ByVal Value As Decimal)
            If cHKDExchangeRate <> Value Then
                cHKDExchangeRate = Value
                bExRateChange = True
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalProfit() As Decimal
        Get
            TotalProfit = cTotalProfit
        End Get
        Set(ByVal Value As Decimal)
            If cTotalProfit <> Value Then
                cTotalProfit = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalKB() As Decimal
        Get
            TotalKB = cTotalKB
        End Get
        Set(ByVal Value As Decimal)
            If cTotalKB <> Value Then
                cTotalKB = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalComm() As Decimal
        Get
            TotalComm = cTotalComm
        End Get
        Set(ByVal Value As Decimal)
            If cTotalComm <> Value Then
                cTotalComm = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EURExchangeRate() As Decimal
        Get
            EURExchangeRate = cEURExchangeRate
        End Get
        Set(ByVal Value As Decimal)
            If cEURExchangeRate <> Value Then
                cEURExchangeRate = Value
                bExRateChange = True
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property JPYExchangeRate() As Decimal
        Get
            JPYExchangeRate = cJPYExchangeRate
        End Get
        Set(ByVal Value As Decimal)
            If cJPYExchangeRate <> Value Then
                cJPYExchangeRate = Value
                bExRateChange = True
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property IncomeEUR() As Decimal
        Get
            IncomeEUR = cIncomeEUR
        End Get
        Set(ByVal Value As Decimal)
            If cIncomeEUR <> Value Then
                cIncomeEUR = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CostEUR() As Decimal
        Get
            CostEUR = cCostEUR
        End Get
        Set(ByVal Value As Decimal)
            If cCostEUR <> Value Then
                cCostEUR = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Resolves the key, loads the row through LoadDataFromDB and, on success, records the key and
    ''' marks the object Loaded. Any failure, including a missing row, clears the object back to New
    ''' with ID -1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1


        ' A negative argument falls back to the current ID. If that is also negative, the function
        ' returns its default False without touching the fields or the error message.
        If lKey < 0 Then
            lKey = lOrderProfitID
        End If
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) Then
                lOrderProfitID = lKey
                LoadFromDB = True

            Else
                GoTo L1
            End If


        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only on success; every error path jumps past it to L1.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoaded
        Exit Function
L1:
        Me.ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function


    ''' <summary>
    ''' Produces an unsaved duplicate. The data stays in memory, but the ID becomes -1 and the
    ''' status New, so the next SaveToDB inserts a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lOrderProfitID
        End If
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lOrderProfitID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoaded Then
            lOrderProfitID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True

        ElseIf LoadFromDB(lKey) Then
            lOrderProfitID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ''' <summary>
    ''' lFromType and lBillKey matter only for a new row. After the insert, the new ID is written
    ''' into the order bill lBillKey through the SQL built by modOrderBill.GetSetIDsString.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean


        On Error GoTo L1


        Dim strSQL As String = ""
        If G_objService.DB_IsConnect = True Then


            Select Case lObjStatus

                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew

                    ' Rates with a magnitude below 0.01 are replaced before the SQL is built, so
                    ' the insert carries the looked-up or fallback values.
                    Call CheckExchangeRate()
                    strSQL = GetInsertSQL()
                    lOrderProfitID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderProfitID > 0 Then
                        ' The status becomes Loaded before the link step. If linking then fails,
                        ' the function returns False, but a retry will not insert the row a second
                        ' time.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoaded

                        SaveToDB = True
                        ' Keys 0 and below skip linking the new profit row to the order bill.
                        If lBillKey > 0 Then
                            If Not G_objService.DB_ExecUpdateSQL(modOrderBill.GetSetIDsString(G_objService, lFromType, CalvoBex.SysConst.SvcIDOrderBillConstants.IDSvcOrderBillPftID, lBillKey, lOrderProfitID), False) Then
                                strErrorMsg = "关联单据错误!"
                                GoTo L1
                            End If
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If


                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusUpdated

                    ' GetUpdateSQL writes only the four rates and the profit share rate, so
                    ' changed amounts or totals on a loaded object are not stored by this branch.
                    Call CheckExchangeRate()
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                        ' Runs only after the status is set to Loaded, which passes UpdateProfit's
                        ' not-New check.
                        Call UpdateProfit()
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' An unchanged loaded object counts as saved without touching the database.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoaded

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
    ''' Deletes the row for the given key (the current ID by default) and then clears this object,
    ''' even when the key named a different row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean


        On Error GoTo L1


        If lKey < 0 Then
            lKey = lOrderProfitID
        End If
        If lKey < 0 Then

            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If

        Dim strSQL As String
        If G_objService.DB_IsConnect = True Then
            strSQL = "Delete SvcOrderProfit Where OrderProfitID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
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

        ' ClearData resets the status just set to New and sets the ID back to -1.
        Me.ClearData()

        Exit Function
L1:

        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Fills only the value fields, passing each column through SB_MyVal before assignment. A
    ''' missing row returns False with no error text. The recordset is closed on every path,
    ''' including in the handler when it is still open.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0

        Dim rsTemp As ADODB.Recordset = Nothing
        Dim strSQL As String

        strSQL = "Select * From SvcOrderProfit Where OrderProfitID = " & CStr(lKey)
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)


        If rsTemp.EOF = True Then
            LoadDataFromDB = False
            rsTemp.Close()
        Else
            LoadDataFromDB = True
            cIncomeRMB = G_objService.SB_MyVal(rsTemp.Fields("IncomeRMB").Value)
            cCostRMB = G_objService.SB_MyVal(rsTemp.Fields("CostRMB").Value)
            cIncomeUSD = G_objService.SB_MyVal(rsTemp.Fields("IncomeUSD").Value)
            cCostUSD = G_objService.SB_MyVal(rsTemp.Fields("CostUSD").Value)
            cUSDExchangeRate = G_objService.SB_MyVal(rsTemp.Fields("USDExchangeRate").Value)
            cProfitShareRate = G_objService.SB_MyVal(rsTemp.Fields("ProfitShareRate").Value)
            cIncomeHKD = G_objService.SB_MyVal(rsTemp.Fields("IncomeHKD").Value)
            cCostHKD = G_objService.SB_MyVal(rsTemp.Fields("CostHKD").Value)
            cHKDExchangeRate = G_objService.SB_MyVal(rsTemp.Fields("HKDExchangeRate").Value)
            cTotalProfit = G_objService.SB_MyVal(rsTemp.Fields("TotalProfit").Value)
            cTotalKB = G_objService.SB_MyVal(rsTemp.Fields("TotalKB").Value)
            cTotalComm = G_objService.SB_MyVal(rsTemp.Fields("TotalComm").Value)
            cEURExchangeRate = G_objService.SB_MyVal(rsTemp.Fields("EURExchangeRate").Value)
            cIncomeEUR = G_objService.SB_MyVal(rsTemp.Fields("IncomeEUR").Value)
            cCostEUR = G_objService.SB_MyVal(rsTemp.Fields("CostEUR").Value)
            cJPYExchangeRate = G_objService.SB_MyVal(rsTemp.Fields("JPYExchangeRate").Value)
            rsTemp.Close()
        End If

        Exit Function

L0:

        If Not rsTemp Is Nothing Then
            If rsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTemp.Close()
        End If
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function


    ''' <summary>
    ''' Builds an update of the four exchange rates and the profit share rate for the current ID,
    ''' with the values concatenated into the statement as text.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcOrderProfit Set "

        strSQL = strSQL & "USDExchangeRate=" & cUSDExchangeRate & ","
        strSQL = strSQL & "ProfitShareRate=" & cProfitShareRate & ","
        strSQL = strSQL & "HKDExchangeRate=" & cHKDExchangeRate & ","
        strSQL = strSQL & "EURExchangeRate=" & cEURExchangeRate & ","
        strSQL = strSQL & "JPYExchangeRate=" & cJPYExchangeRate
        strSQL = strSQL & " Where OrderProfitID=" & lOrderProfitID
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' The column list and the value list follow the same order, with sixteen entries each. A
    ''' column added to one list must go in the same position in the other. The ID is left to the
    ''' database and comes back from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcOrderProfit ("

        strSQL = strSQL & "IncomeRMB,"
        strSQL = strSQL & "CostRMB,"
        strSQL = strSQL & "IncomeUSD,"
        strSQL = strSQL & "CostUSD,"
        strSQL = strSQL & "USDExchangeRate,"
        strSQL = strSQL & "ProfitShareRate,"
        strSQL = strSQL & "IncomeHKD,"
        strSQL = strSQL & "CostHKD,"
        strSQL = strSQL & "HKDExchangeRate,"
        strSQL = strSQL & "TotalProfit,"
        strSQL = strSQL & "TotalKB,"
        strSQL = strSQL & "TotalComm,"
        strSQL = strSQL & "EURExchangeRate,"
        strSQL = strSQL & "IncomeEUR,"
        strSQL = strSQL & "CostEUR,"
        strSQL = strSQL & "JPYExchangeRate"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & cIncomeRMB & ","
        strSQL = strSQL & cCostRMB & ","
        strSQL = strSQL & cIncomeUSD & ","
        strSQL = strSQL & cCostUSD & ","
        strSQL = strSQL & cUSDExchangeRate & ","
        strSQL = strSQL & cProfitShareRate & ","
        strSQL = strSQL & cIncomeHKD & ","
        strSQL = strSQL & cCostHKD & ","
        strSQL = strSQL & cHKDExchangeRate & ","
        strSQL = strSQL & cTotalProfit & ","
        strSQL = strSQL & cTotalKB & ","
        strSQL = strSQL & cTotalComm & ","
        strSQL = strSQL & cEURExchangeRate & ","
        strSQL = strSQL & cIncomeEUR & ","
        strSQL = strSQL & cCostEUR & ","
        strSQL = strSQL & cJPYExchangeRate & ""

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function


    ''' <summary>
    ''' Resets to an unsaved state: status New, ID -1, and every amount and rate 0 except the profit
    ''' share rate, which becomes 1.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew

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
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Loaded moves to Updated. New stays New, so edits made before the first save still lead
    ''' to an insert; Updated and Deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusUpdated
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoaded
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusUpdated
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDeleted

        End Select

    End Sub
    ''' <summary>
    ''' Treats any rate whose magnitude is below 0.01 as missing. It fills that rate from the rate
    ''' table entry dated up to the database's current date, then from the stored system rate, then
    ''' from a fixed constant; JPY skips the system-rate step. Example: a USD rate of 0.005 is
    ''' replaced, and if neither lookup gives at least 0.01 it becomes 7.
    ''' </summary>
    Private Sub CheckExchangeRate()

        If Math.Abs(cUSDExchangeRate) < 0.01 Then
            cUSDExchangeRate = modOrderBill.GetDefTsExchRateNew(G_objService, CalvoBex.SysConst.TSCurrencyConstants.TSCTypeUSD, " And ExchDate<=GetDate()")
            If Math.Abs(cUSDExchangeRate) < 0.01 Then
                cUSDExchangeRate = Val(G_objService.DB_GetSystemValue(CalvoBex.SysConst.SysValueConstants.SysBasUSDRate))
            End If
            If Math.Abs(cUSDExchangeRate) < 0.01 Then
                cUSDExchangeRate = 7
            End If
        End If
        If Math.Abs(cHKDExchangeRate) < 0.01 Then
            cHKDExchangeRate = modOrderBill.GetDefTsExchRateNew(G_objService, CalvoBex.SysConst.TSCurrencyConstants.TSCTypeHKD, " And ExchDate<=GetDate()")
            If Math.Abs(cHKDExchangeRate) < 0.01 Then
                cHKDExchangeRate = Val(G_objService.DB_GetSystemValue(CalvoBex.SysConst.SysValueConstants.SysBasHKDRate))
            End If

            If Math.Abs(cHKDExchangeRate) < 0.01 Then
                cHKDExchangeRate = 0.9D
            End If
        End If
        If Math.Abs(cEURExchangeRate) < 0.01 Then
            cEURExchangeRate = modOrderBill.GetDefTsExchRateNew(G_objService, CalvoBex.SysConst.TSCurrencyConstants.TSCTypeEUR, " And ExchDate<=GetDate()")
            If Math.Abs(cEURExchangeRate) < 0.01 Then
                cEURExchangeRate = Val(G_objService.DB_GetSystemValue(CalvoBex.SysConst.SysValueConstants.SysBasEURRate))
            End If
            If Math.Abs(cEURExchangeRate) < 0.01 Then
                cEURExchangeRate = 10
            End If
        End If
        If Math.Abs(cJPYExchangeRate) < 0.01 Then
            cJPYExchangeRate = modOrderBill.GetDefTsExchRateNew(G_objService, CalvoBex.SysConst.TSCurrencyConstants.TSCTypeJPY, " And ExchDate<=GetDate()")

            If Math.Abs(cJPYExchangeRate) < 0.01 Then
                cJPYExchangeRate = 0.08D
            End If
        End If


    End Sub

    ''' <summary>
    ''' When a rate has changed, finds the order bill whose OrderProfitID is this row and asks the
    ''' server to recompute that bill's profit. It then copies this object's four rates and profit
    ''' share rate onto every SvcOrderProfit row reached through SvcHBill rows of the same bill.
    ''' </summary>
    Private Sub UpdateProfit()

        If bExRateChange = True And lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew Then
            Dim strSQL As String
            Dim rsTmp As ADODB.Recordset

            strSQL = "Select SvcOrderBill.OrderBillID From SvcOrderBill,SvcOrderProfit " & _
                   "Where SvcOrderBill.OrderProfitID=SvcOrderProfit.OrderProfitID " & _
                   "And (SvcOrderProfit.OrderProfitID=" & lOrderProfitID & ")"
            rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
            ' Only the first matching bill is used. With no match, nothing runs beyond closing the
            ' recordset.
            If rsTmp.EOF = False Then

                G_objService.SV_UpdateOrderBillProfit(CInt(rsTmp.Fields("OrderBillID").Value))
                strSQL = "Update SvcOrderProfit Set USDExchangeRate=" & cUSDExchangeRate & ","
                strSQL = strSQL & "HKDExchangeRate=" & cHKDExchangeRate & ","
                strSQL = strSQL & "EURExchangeRate=" & cEURExchangeRate & ","
                strSQL = strSQL & "JPYExchangeRate=" & cJPYExchangeRate & ","
                strSQL = strSQL & "ProfitShareRate=" & cProfitShareRate
                strSQL = strSQL & " From SvcOrderProfit,SvcHBill Where SvcHBill.OrderProfitID=SvcOrderProfit.OrderProfitID And " & _
                        "(SvcHBill.OrderBillID=" & rsTmp.Fields("OrderBillID").Value & ")"

                G_objService.DB_ExecUpdateSQL(strSQL, False)
            End If
            rsTmp.Close()

        End If


    End Sub

    ''' <summary>
    ''' Reloads row lPftID, looks up each currency's rate dated on or before dtETD, then saves. Only
    ''' positive lookups are assigned, and they go through the properties. A differing rate marks
    ''' the object Updated, so the save runs GetUpdateSQL and UpdateProfit; if no rate differs, the
    ''' status stays Loaded and nothing is written. A missing row makes the method do nothing.
    ''' </summary>
    Public Sub SetDefExchByETD(ByVal lPftID As Integer, ByVal dtETD As Date)
        Dim cResValue As Decimal

        ' A date at or before the fixed early cutoff, such as an unset Date value, is replaced by
        ' today's date.
        If dtETD <= CDate("1910-01-01") Then
            dtETD = Today
        End If

        Dim strCheckData As String
        ' The date is formatted as yyyy-MM-dd and placed in quotes inside the filter passed to
        ' GetDefTsExchRateNew.
        strCheckData = Format(dtETD, "yyyy-MM-dd")

        ' LoadDataFromDB fills the fields but sets neither lOrderProfitID nor lObjStatus. Both are
        ' set here so the save below updates the given row.
        If Me.LoadDataFromDB(lPftID) Then
            lOrderProfitID = lPftID
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoaded

            cResValue = modOrderBill.GetDefTsExchRateNew(G_objService, CalvoBex.SysConst.TSCurrencyConstants.TSCTypeUSD, " And ExchDate<='" & strCheckData & "'")
            If cResValue > 0 Then
                Me.USDExchangeRate = cResValue
            End If

            cResValue = modOrderBill.GetDefTsExchRateNew(G_objService, CalvoBex.SysConst.TSCurrencyConstants.TSCTypeHKD, " And ExchDate<='" & strCheckData & "'")
            If cResValue > 0 Then
                Me.HKDExchangeRate = cResValue
            End If

            cResValue = modOrderBill.GetDefTsExchRateNew(G_objService, CalvoBex.SysConst.TSCurrencyConstants.TSCTypeEUR, " And ExchDate<='" & strCheckData & "'")
            If cResValue > 0 Then
                Me.EURExchangeRate = cResValue
            End If

            cResValue = modOrderBill.GetDefTsExchRateNew(G_objService, CalvoBex.SysConst.TSCurrencyConstants.TSCTypeJPY, " And ExchDate<='" & strCheckData & "'")
            If cResValue > 0 Then
                Me.JPYExchangeRate = cResValue
            End If

            ' TabSvcNone and -1 are passed so that no order bill gets linked. lBillKey must be
            ' above 0 for that.
            Me.SaveToDB(CalvoBex.SysConst.SvcTabShareTypeConstants.TabSvcNone, -1)

        End If

    End Sub


End Class
