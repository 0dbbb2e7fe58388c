' Maps one row of the SvcOrderProfitDep table, which splits an order bill's profit by department,
' and owns a SvcOrderProfit record whose id is stored in the row's OrderProfitID column. The
' fields move through a small state machine. ClearData sets CLEAR, a successful load or save sets
' BROWSE, and the change-tracking setters turn BROWSE into EDIT through ChangeObjStatus. SaveToDB
' uses that state to choose between an insert and an update. SetService has to succeed before any
' database method runs, because every query goes through the service it stores. MakeProfitDep
' rebuilds all rows for one order bill from its fees and its truck and car bills.
Imports CalvoBex.SysConst
Imports ADODB
Public Class SvcOrderProfitDep
    Inherits CalvoBex.SysBaseCargo


    ''' <summary>
    ''' Decides what SaveToDB does: CLEAR inserts, EDIT updates, BROWSE writes nothing to this
    ''' table, and any other value is an error.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants ' 对象状态

    Private strErrorMsg As String
    ''' <summary>
    ''' Holds -1 while the row is not stored; ClearData and CopyFromDB both set it back to -1.
    ''' </summary>
    Private lOrderProfitDepID As Integer
    Private lProfitDepType As Integer
    Private lOrderBillID As Integer
    Private lCarBillID As Integer
    ''' <summary>
    ''' Stored in the OrderProfitID column and holds the id of objProfit's record; it is -1 after
    ''' ClearData until a profit record has been saved or loaded.
    ''' </summary>
    Private lDepProfitID As Integer
    Private strProfitDepartmentNo As String
    Private strProfitSectionNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    ''' <summary>
    ''' Created once in the constructor and never replaced, so Obj_Profit always returns this same
    ''' instance.
    ''' </summary>
    Private objProfit As SvcOrderProfit

    ''' <summary>
    ''' objProfit is created before SetDefaultNew runs, so a new object starts in CLEAR state with
    ''' an empty profit record already attached.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        objProfit = New SvcOrderProfit
        Call SetDefaultNew()
    End Sub
    ''' <summary>
    ''' When the service is not connected it is not stored and False is returned. When it is
    ''' connected, the same service is handed to objProfit, so both records use one connection.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            objProfit.SetService(G_objService)
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Sets the state directly without going through ChangeObjStatus, so callers can force
            ' any state, including back to BROWSE.
            If lObjStatus = Value Then Return
            lObjStatus = Value
        End Set
    End Property


    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' Unlike the other setters, changing the key does not mark the object as edited; GetUpdateSQL
    ''' uses it only in the Where clause.
    ''' </summary>
    Public Property OrderProfitDepID() As Integer
        Get
            OrderProfitDepID = lOrderProfitDepID
        End Get
        Set(ByVal Value As Integer)
            lOrderProfitDepID = Value
        End Set
    End Property


    Public Property ProfitDepType() As Integer
        Get
            ProfitDepType = lProfitDepType
        End Get
        Set(ByVal Value As Integer)
            ' Assigning the value the field already holds returns early, so a BROWSE object does
            ' not become EDIT when nothing changed; the setters below follow the same pattern.
            If lProfitDepType = Value Then Return
            lProfitDepType = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID = Value Then Return
            lOrderBillID = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property CarBillID() As Integer
        Get
            CarBillID = lCarBillID
        End Get
        Set(ByVal Value As Integer)
            If lCarBillID = Value Then Return
            lCarBillID = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property DepProfitID() As Integer
        Get
            DepProfitID = lDepProfitID
        End Get
        Set(ByVal Value As Integer)
            If lDepProfitID = Value Then Return
            lDepProfitID = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property ProfitDepartmentNo() As String
        Get
            ProfitDepartmentNo = strProfitDepartmentNo
        End Get
        Set(ByVal Value As String)
            ' VB string equality treats Nothing and "" as equal, so assigning Nothing over an
            ' empty field counts as no change.
            If strProfitDepartmentNo = Value Then Return
            strProfitDepartmentNo = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property ProfitSectionNo() As String
        Get
            ProfitSectionNo = strProfitSectionNo
        End Get
        Set(ByVal Value As String)
            If strProfitSectionNo = Value Then Return
            strProfitSectionNo = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate = Value Then Return
            dtMakingDate = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Return
            strMakingPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Read-only only for the reference. Changes made through it, as MakeProfitDep does, do not
    ''' change this object's state, but SaveToDB still saves the profit record.
    ''' </summary>
    Public ReadOnly Property Obj_Profit() As SvcOrderProfit
        Get
            Return objProfit
        End Get
    End Property

    ''' <summary>
    ''' A negative key falls back to the current id. If that is also negative, the method returns
    ''' False without setting a message. On success the state becomes BROWSE; on any failure L1
    ''' clears all fields back to CLEAR.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bOK As Boolean

        ' Example: on a freshly cleared object, LoadFromDB() finds lKey = -1 and then
        ' lOrderProfitDepID = -1, so it returns False at once.
        If lKey < 0 Then lKey = lOrderProfitDepID
        If lKey < 0 Then Return False

        bOK = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lOrderProfitDepID = lKey
                bOK = True
                ' The profit record is loaded only when the row points to one; the result of that
                ' load is not checked.
                If lDepProfitID > 0 Then
                    objProfit.LoadFromDB(lDepProfitID)
                End If


            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = SysObjStatusConstants.OBJ_STATUS_BROWSE

        LoadFromDB = bOK
        Exit Function

' Nothing in this class resets strErrorMsg, so each failure adds text to whatever earlier calls
' left there.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Loads a row and then detaches it from its key (id -1, state EDIT), leaving the field values
    ''' in memory as a copy.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bOK As Boolean

        If lKey < 0 Then lKey = lOrderProfitDepID
        If lKey < 0 Then Return False

        ' When the object already holds this key in BROWSE state, the database read is skipped and
        ' the in-memory values are reused.
        If lKey = lOrderProfitDepID And lObjStatus = SysObjStatusConstants.OBJ_STATUS_BROWSE Then
            lOrderProfitDepID = -1
            lObjStatus = SysObjStatusConstants.OBJ_STATUS_EDIT
            Return True
        End If

        bOK = LoadFromDB(lKey)
        If bOK = True Then
            lOrderProfitDepID = -1
            lObjStatus = SysObjStatusConstants.OBJ_STATUS_EDIT
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True after the branch for the current state succeeds. Each failure path appends the
    ''' error text and returns False without changing the state.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.OBJ_STATUS_CLEAR  ' 新增数据
                    ' The profit record is saved first, so its new id can go into the inserted
                    ' row's OrderProfitID. If that save fails, lDepProfitID keeps its earlier
                    ' value and the insert still runs.
                    If objProfit.SaveToDB(0, -1) Then
                        lDepProfitID = Obj_Profit.OrderProfitID
                    End If
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID returns the key of the new row; only a value above zero
                    ' counts as success.
                    lOrderProfitDepID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderProfitDepID > 0 Then
                        lObjStatus = SysObjStatusConstants.OBJ_STATUS_BROWSE
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysObjStatusConstants.OBJ_STATUS_EDIT ' 修改数据
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.OBJ_STATUS_BROWSE
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1

                    End If
                Case SysObjStatusConstants.OBJ_STATUS_BROWSE ' 不用处理
                    SaveToDB = True
                ' Covers ABORT and any other state value.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
            ' Runs after every successful branch, including BROWSE, so changes made through
            ' Obj_Profit are saved even when this row itself is unchanged. The result is ignored.
            If lDepProfitID > 0 Then
                objProfit.SaveToDB(0, -1)
            End If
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
    ''' Removes only this table's row; the linked profit record is left in place. On success
    ''' ClearData resets the object to CLEAR.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bOK As Boolean
        Dim strSQL As String

        If lKey < 0 Then lKey = lOrderProfitDepID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bOK = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From SvcOrderProfitDep Where OrderProfitDepID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.OBJ_STATUS_CLEAR
                bOK = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bOK = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ClearData()
        Delete = bOK
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Writes to the fields directly instead of through the setters, so loading does not trigger
    ''' ChangeObjStatus. LoadFromDB sets BROWSE afterwards. Returns False when no row matches.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim recTemp As Recordset

        recTemp = G_objService.DB_ExecSelectSQL("Select * From SvcOrderProfitDep Where OrderProfitDepID = " & lKey, False)
        If recTemp.EOF Then
            recTemp.Close()
            LoadDataFromDB = False
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        lOrderProfitDepID = G_objService.SB_MyVal(recTemp.Fields("OrderProfitDepID").Value)
        lProfitDepType = G_objService.SB_MyVal(recTemp.Fields("ProfitDepType").Value)
        lOrderBillID = G_objService.SB_MyVal(recTemp.Fields("OrderBillID").Value)
        lCarBillID = G_objService.SB_MyVal(recTemp.Fields("CarBillID").Value)
        lDepProfitID = G_objService.SB_MyVal(recTemp.Fields("OrderProfitID").Value)
        strProfitDepartmentNo = G_objService.SB_MyTrim(recTemp.Fields("ProfitDepartmentNo").Value)
        strProfitSectionNo = G_objService.SB_MyTrim(recTemp.Fields("ProfitSectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(recTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(recTemp.Fields("MakingPersonNo").Value)
        recTemp.Close()

        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset may be unassigned or already closed when the error happens, so it is
        ' closed only when it is still open.
        If Not recTemp Is Nothing AndAlso recTemp.State <> ObjectStateEnum.adStateClosed Then recTemp.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Numbers are concatenated as they are. Strings go through SB_FormatSQLString inside single
    ''' quotes, and the date is written as text. Example: type 0, OrderBillID 12 and key 5 give
    ''' "Update SvcOrderProfitDep Set ProfitDepType=0,OrderBillID=12,...Where OrderProfitDepID=5".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcOrderProfitDep Set "
        strSQL = strSQL & "ProfitDepType=" & lProfitDepType & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "CarBillID=" & lCarBillID & ","
        strSQL = strSQL & "OrderProfitID=" & lDepProfitID & ","
        strSQL = strSQL & "ProfitDepartmentNo='" & G_objService.SB_FormatSQLString(strProfitDepartmentNo) & "',"
        strSQL = strSQL & "ProfitSectionNo='" & G_objService.SB_FormatSQLString(strProfitSectionNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        strSQL = strSQL & " Where OrderProfitDepID=" & lOrderProfitDepID

        GetUpdateSQL = strSQL
    End Function


    ''' <summary>
    ''' OrderProfitDepID is not in the column list because SaveToDB takes the new key from
    ''' DB_GetInsertID. The column list and the value list must stay in the same order.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcOrderProfitDep ("

        strSQL = strSQL & "ProfitDepType,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "CarBillID,"
        strSQL = strSQL & "OrderProfitID,"
        strSQL = strSQL & "ProfitDepartmentNo,"
        strSQL = strSQL & "ProfitSectionNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & lProfitDepType & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lCarBillID & ","
        strSQL = strSQL & lDepProfitID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProfitDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProfitSectionNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field of this row to its empty default. It does not touch objProfit or
    ''' strErrorMsg.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.OBJ_STATUS_CLEAR
        lOrderProfitDepID = -1
        lProfitDepType = 0
        lOrderBillID = -1
        lCarBillID = -1
        lDepProfitID = -1
        strProfitDepartmentNo = ""
        strProfitSectionNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""


    End Sub

    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub

    ''' <summary>
    ''' Only BROWSE changes, to EDIT. A CLEAR object stays CLEAR while it is filled in, so SaveToDB
    ''' still inserts it; EDIT and ABORT stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.OBJ_STATUS_CLEAR

            Case SysObjStatusConstants.OBJ_STATUS_EDIT

            Case SysObjStatusConstants.OBJ_STATUS_BROWSE
                lObjStatus = SysObjStatusConstants.OBJ_STATUS_EDIT
            Case SysObjStatusConstants.OBJ_STATUS_ABORT

        End Select

    End Sub
    ''' <summary>
    ''' Works in three steps. First it spreads each linked car bill's fees onto its truck bills.
    ''' Then it deletes this order bill's department rows. Finally it inserts one row, each with a
    ''' new profit record, per department found in the order's fees. Returns False if any insert
    ''' fails; with no fee rows it still returns True.
    ''' </summary>
    Public Function MakeProfitDep(ByVal lOBLID As Integer) As Boolean
        Dim sqlTemp As String
        Dim rsT As Recordset
        ' This local variable hides the field of the same name, so the loop below leaves the
        ' object's own CarBillID unchanged.
        Dim lCarBillID As Integer

        ' One row is returned per truck bill of the order on a car bill. A car bill that carries
        ' several of the order's truck bills is therefore processed more than once, with the same
        ' result each time.
        sqlTemp = "Select TrkCarBill.TrkCarBillID from SvcTruckBill,TrkCarDetail,TrkCarBill Where "
        sqlTemp = sqlTemp & " SvcTruckBill.TruckBillID = TrkCarDetail.TruckBillID"
        sqlTemp = sqlTemp & " And TrkCarDetail.TrkCarBillID=TrkCarBill.TrkCarBillID And SvcTruckBill.OrderBillID=" & CStr(lOBLID)
        lCarBillID = 0
        rsT = G_objService.DB_ExecSelectSQL(sqlTemp, False)
        While (Not rsT.EOF)
            lCarBillID = CInt(G_objService.SB_MyVal(rsT.Fields("TrkCarBillID").Value))
            If lCarBillID > 0 Then
                SubSeperateFeeCarBill(lCarBillID)
            End If

            rsT.MoveNext()
        End While
        ' Old rows are deleted first so that running the method again does not duplicate
        ' departments. The profit records those rows pointed to are not deleted here.
        sqlTemp = "Delete SvcOrderProfitDep Where OrderBillID=" & CStr(lOBLID)
        G_objService.DB_ExecUpdateSQL(sqlTemp, False)

        Dim lDebitRMB As Decimal
        Dim lCreditRMB As Decimal
        Dim objProfitDep As SvcOrderProfitDep

        lDebitRMB = 0
        lCreditRMB = 0
        objProfitDep = New SvcOrderProfitDep
        objProfitDep.SetService(G_objService)
        MakeProfitDep = True


        ' CreditDebitType 1 is summed as income (DebitRMB) and 0 as cost (CreditRMB), per
        ' department. Example: department fees of debit 100 and 50 and credit 30 give DebitRMB 150
        ' and CreditRMB 30.
        sqlTemp = "Select SvcOrderFee.DepartmentNo,SUM(CASE CreditDebitType WHEN 1 then TotalFeeAmount END) AS DebitRMB,SUM(CASE CreditDebitType WHEN 0 then TotalFeeAmount END) AS CreditRMB From SvcOrderFee Where "
        sqlTemp = sqlTemp & " SvcOrderFee.OrderBillID=" & CStr(lOBLID) & " Group By SvcOrderFee.DepartmentNo"




        rsT = G_objService.DB_ExecSelectSQL(sqlTemp, False)
        While (Not rsT.EOF)

            ' A new object, with its own Obj_Profit, is made on each pass, so SaveToDB inserts a new
            ' row and a new profit record for every department.
            objProfitDep = New SvcOrderProfitDep
            objProfitDep.SetService(G_objService)
            ' Each row starts from ClearData, so it is in CLEAR state with CarBillID -1, and
            ' SaveToDB takes the insert path.
            objProfitDep.ClearData()
            objProfitDep.OrderBillID = lOBLID
            objProfitDep.MakingDate = Now
            objProfitDep.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objProfitDep.ProfitDepType = 0
            objProfitDep.ProfitDepartmentNo = G_objService.SB_MyTrim(rsT.Fields("DepartmentNo").Value)
            objProfitDep.Obj_Profit.IncomeRMB = G_objService.SB_MyVal(rsT.Fields("DebitRMB").Value)
            objProfitDep.Obj_Profit.CostRMB = G_objService.SB_MyVal(rsT.Fields("CreditRMB").Value)
            ' Adds the car income and cost that the first step wrote onto the order's truck bills,
            ' limited to car bills of the same department. Example: 150 + 40 = 190 income, 30 + 20
            ' = 50 cost, 140 total profit.
            sqlTemp = "Select SUM(TMSCarIncome) AS TotalCarIncome,SUM(TMSCarCost) AS TotalCarCost From SvcTruckBill,TrkCarDetail,TrkCarBill Where "
            sqlTemp = sqlTemp & " SvcTruckBill.TruckBillID = TrkCarDetail.TruckBillID" & " And TrkCarDetail.TrkCarBillID=TrkCarBill.TrkCarBillID And SvcTruckBill.OrderBillID=" & CStr(lOBLID) & " And TrkCarBill.DepartmentNo='" & G_objService.SB_FormatSQLString(objProfitDep.ProfitDepartmentNo) & "'"
            Dim recSum As Recordset
            recSum = G_objService.DB_ExecSelectSQL(sqlTemp, False)
            If Not recSum.EOF Then
                objProfitDep.Obj_Profit.IncomeRMB = objProfitDep.Obj_Profit.IncomeRMB + G_objService.SB_MyVal(recSum.Fields("TotalCarIncome").Value)
                objProfitDep.Obj_Profit.CostRMB = objProfitDep.Obj_Profit.CostRMB + G_objService.SB_MyVal(recSum.Fields("TotalCarCost").Value)

            End If
            objProfitDep.Obj_Profit.TotalProfit = objProfitDep.Obj_Profit.IncomeRMB - objProfitDep.Obj_Profit.CostRMB

            If Not objProfitDep.SaveToDB() Then MakeProfitDep = False
            rsT.MoveNext()
        End While


    End Function
    ''' <summary>
    ''' Splits the fees booked against one car bill among the truck bills it carries, writing them
    ''' to TMSCarIncome and TMSCarCost. With no fees, all values are set to zero. A single truck
    ''' bill receives the full amounts, and several are split in proportion to FeeWeightCount.
    ''' </summary>
    Private Function SubSeperateFeeCarBill(ByVal lCarBillID As Integer) As Boolean
        Dim sqlTemp As String
        Dim lDebitRMB As Decimal
        Dim lCreditRMB As Decimal
      
        lDebitRMB = 0
        lCreditRMB = 0
        Dim rsFee As New ADODB.Recordset
        sqlTemp = "Select SUM(CASE CreditDebitType WHEN 1 then TotalFeeAmount END) AS DebitRMB,SUM(CASE CreditDebitType WHEN 0 then TotalFeeAmount END) AS CreditRMB From SvcOrderFee Where "
        sqlTemp = sqlTemp & " SvcOrderFee.TrkCarBillID=" & CStr(lCarBillID)

        rsFee = G_objService.DB_ExecSelectSQL(sqlTemp, False)
        If Not rsFee.EOF Then
            lDebitRMB = G_objService.SB_MyVal(rsFee.Fields("DebitRMB").Value)
            lCreditRMB = G_objService.SB_MyVal(rsFee.Fields("CreditRMB").Value)
        End If


        ' Both sums at zero, including when the bill has no fees at all, resets every truck bill
        ' on this car bill to zero in a single update.
        If lDebitRMB = 0 And lCreditRMB = 0 Then
            sqlTemp = "Update SvcTruckBill Set TMSCarIncome=0,TMSCarCost=0 From SvcTruckBill,TrkCarDetail,TrkCarBill Where "
            sqlTemp = sqlTemp & " SvcTruckBill.TruckBillID = TrkCarDetail.TruckBillID"
            sqlTemp = sqlTemp & " And TrkCarDetail.TrkCarBillID=TrkCarBill.TrkCarBillID And TrkCarBill.TrkCarBillID=" & CStr(lCarBillID)
            Return G_objService.DB_ExecUpdateSQL(sqlTemp, False)
        End If

        Dim lTotalValue As Decimal
        lTotalValue = 0
        sqlTemp = "Select TrkCarBill.TrkCarBillID,TrkCarBill.DepartmentNo,SvcTruckBill.TruckBillID,FeeWeightCount,TrkTransType from SvcTruckBill,TrkCarDetail,TrkCarBill Where "
        sqlTemp = sqlTemp & " SvcTruckBill.TruckBillID = TrkCarDetail.TruckBillID"
        sqlTemp = sqlTemp & " And TrkCarDetail.TrkCarBillID=TrkCarBill.TrkCarBillID And TrkCarBill.TrkCarBillID=" & CStr(lCarBillID)

        ' The static cursor gives a usable RecordCount and allows the MoveFirst calls used below
        ' to make a second pass.
        G_objService.DB_GetRecordSet(rsFee, sqlTemp, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        If rsFee.RecordCount = 1 Then
            sqlTemp = "Update SvcTruckBill Set TMSCarIncome=" & CStr(lDebitRMB) & ",TMSCarCost=" & CStr(lCreditRMB) & " From SvcTruckBill Where SvcTruckBill.TruckBillID=" & rsFee.Fields("TruckBillID").Value
            Return G_objService.DB_ExecUpdateSQL(sqlTemp, False)
        Else

            ' First pass: sums FeeWeightCount over all truck bills, which gives the divisor for
            ' the split.
            While (Not rsFee.EOF)

                lTotalValue = lTotalValue + G_objService.SB_MyVal(rsFee.Fields("FeeWeightCount").Value)

                rsFee.MoveNext()
            End While
            If lTotalValue > 0 Then

                rsFee.MoveFirst()
                While (Not rsFee.EOF)

                    ' Example: debit 300 and credit 90 with weights 2 and 1 (total 3) give 200/60
                    ' to the first truck bill and 100/30 to the second. The update results are
                    ' ignored and True is returned.
                    sqlTemp = "Update SvcTruckBill Set TMSCarIncome=" & CStr(lDebitRMB * (G_objService.SB_MyVal(rsFee.Fields("FeeWeightCount").Value) / lTotalValue)) & ",TMSCarCost=" & CStr(lCreditRMB * (G_objService.SB_MyVal(rsFee.Fields("FeeWeightCount").Value) / lTotalValue)) & " From SvcTruckBill Where SvcTruckBill.TruckBillID=" & rsFee.Fields("TruckBillID").Value
                    G_objService.DB_ExecUpdateSQL(sqlTemp, False)


                    rsFee.MoveNext()
                End While
                Return True
            ElseIf rsFee.RecordCount > 0 Then
                rsFee.MoveFirst()
                sqlTemp = "Update SvcTruckBill Set TMSCarIncome=" & CStr(lDebitRMB) & ",TMSCarCost=" & CStr(lCreditRMB) & " From SvcTruckBill Where SvcTruckBill.TruckBillID=" & rsFee.Fields("TruckBillID").Value
                Return G_objService.DB_ExecUpdateSQL(sqlTemp, False)


            End If
        End If
    End Function

    Private Function SubGetCarBillFee(ByVal lOBLID As Integer) As String

    End Function
End Class
