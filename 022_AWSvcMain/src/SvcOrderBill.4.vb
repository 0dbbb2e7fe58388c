' Builds account records from an order bill's unassigned fee lines, sets up the related records
' after an order bill is inserted, assigns its bar code and bill number, and moves house bills
' onto a new order bill. OrderBillMakingAccount groups fee rows and calls GetInvoHead to choose
' the invoice title for account type 0. AftInsertAttach and SetFlowNo read and write class-level
' fields such as lOrderBillID, lHBillID, strDepartmentNo and strOrderBillCode, so those fields
' must hold the current bill's values when they are called. MakeHBLToNewOBL needs the current bill
' to be already saved, not in the Added state.
Option Strict Off
Option Explicit On
Imports ADODB
Imports AWConManage
Partial Public Class SvcOrderBill
    Inherits CalvoBex.SysBaseCargo

#Region "错误信息"
#End Region
    '托运单主要ID值

    '托运单主要字符值
#Region "Pending托运单金额"
    ''' <summary>
    ''' Returns the ID from the last account insert, 0 if no fee rows match, or 0 after an error,
    ''' which is only logged.
    ''' </summary>
    Private Function OrderBillMakingAccount(Optional ByVal lCurrOrderBillID As Integer = -1, Optional ByVal AttachstrSQL As String = "") As Integer
        Dim i As Integer
        Dim lAccountID As Integer
        Dim lHBLID As Integer
        Dim oRs As New Recordset
        Dim oPhsRs As Recordset
        Dim oAcc As New SvcAccount
        Dim iAccountType As Integer
        Dim iCurrencyType As Integer
        Dim strObjectNo As String
        Dim strObjectName As String
        Dim strExchangeRate As String
        Dim iTaxRate As Double
        Dim decTotalFeeAmount As Decimal
        Dim decTotalFeeAmount2 As Decimal
        Dim strSQL As String
        Dim strAccountSQL() As String
        Dim strMoveSQL() As String
        Dim lRow As Integer
        On Error GoTo CommonErrorHandler
        ' -1 means no house bill found yet for the current group; it is reset after each group.
        lHBLID = -1
        ' *= is the legacy SQL Server left outer join, so fee rows with no matching MTObject are
        ' still returned. The ORDER BY puts rows with the same account type, object, currency and
        ' tax next to each other, and the grouping loop below depends on that.
        strSQL = "Select SvcOrderFee.*,MTObject.ObjectNameC " & _
                    "From SvcOrderFee,MTObject " & _
                    "Where (SvcOrderFee.OrderBillID=" & lCurrOrderBillID & ") And (AccountID < 0) And " & _
                    "SvcOrderFee.FeeObjectNo *= MTObject.ObjectNo " & _
                    "Order By AccountType,FeeObjectNo,CurrencyType,TaxAmount"
        If AttachstrSQL <> "" Then strSQL = G_objService.SB_AddSQLString(strSQL, AttachstrSQL)
        oAcc.SetService(G_objService)
        oRs = G_objService.DB_ExecSelectSQL(strSQL)
        ' lRow counts groups. Slot lRow-1 of both arrays belongs to the group being read.
        If oRs.EOF = False Then
            lRow = 1
            ReDim Preserve strMoveSQL(0), strAccountSQL(0)
        Else
            lRow = 0
        End If
        ' Each pass of the outer loop handles one group. It takes the group key from the first
        ' row, then the inner loop reads rows until the key changes.
        Do While oRs.EOF = False
            iAccountType = G_objService.SB_MyVal(oRs.Fields("AccountType").Value)
            iCurrencyType = G_objService.SB_MyVal(oRs.Fields("CurrencyType").Value)
            strObjectNo = G_objService.SB_MyTrim(oRs.Fields("FeeObjectNo").Value)
            strObjectName = G_objService.SB_MyTrim(oRs.Fields("ObjectNameC").Value)
            iTaxRate = G_objService.SB_MyVal(oRs.Fields("TaxAmount").Value)
            strExchangeRate = G_objService.SB_MyTrim(oRs.Fields("ExchangeRate").Value)
            ' Worked case with rows A, A, B: both A rows add to slot 0. B changes the key, so lRow
            ' becomes 2 and the arrays grow to two slots before the loop exits. Group A's insert
            ' SQL then goes to slot lRow-2 = 0, and group B later fills slot 1.
            Do While oRs.EOF = False
                If (Val(oRs.Fields("AccountType").Value) <> iAccountType) Or _
                    (G_objService.SB_MyTrim(oRs.Fields("FeeObjectNo").Value) <> strObjectNo) Or _
                    (Val(oRs.Fields("CurrencyType").Value) <> iCurrencyType) Or _
                    (Val(oRs.Fields("TaxAmount").Value) <> iTaxRate) _
                Then
                    ' A new group opens its slot here. The loop exits without calling MoveNext, so
                    ' the breaking row starts the next group.
                    lRow = lRow + 1
                    ReDim Preserve strMoveSQL(lRow - 1)
                    ReDim Preserve strAccountSQL(lRow - 1)
                    strMoveSQL(lRow - 1) = ""
                    strAccountSQL(lRow - 1) = ""
                    oAcc.ClearData()
                    oAcc.SetService(G_objService)
                    Exit Do
                End If
                ' Each fee row gets an UPDATE with the placeholder MyAccountID, which is replaced
                ' once the account insert returns its ID.
                strAccountSQL(lRow - 1) = strAccountSQL(lRow - 1) & _
                    " Update SvcOrderFee Set AccountID= MyAccountID Where OrderFeeID =" & _
                    Val(oRs.Fields("OrderFeeID").Value) & vbCrLf

                ' CreditDebitType 0 amounts and all other amounts are summed separately, and the
                ' two sums are netted below.
                If (G_objService.SB_MyVal(oRs.Fields("CreditDebitType").Value) = 0) Then
                    decTotalFeeAmount = decTotalFeeAmount + G_objService.SB_MyVal(oRs.Fields("FeeAmount").Value)
                Else
                    decTotalFeeAmount2 = decTotalFeeAmount2 + G_objService.SB_MyVal(oRs.Fields("FeeAmount").Value)
                End If
                ' The group keeps the first positive HBillID it finds; later rows do not change
                ' it.
                If lHBLID < 0 Then
                    If G_objService.SB_MyVal(oRs.Fields("HBillID").Value) > 0 Then
                        lHBLID = G_objService.SB_MyVal(oRs.Fields("HBillID").Value)
                    End If
                End If
                oRs.MoveNext()
            Loop
            oAcc.ObjStatus = 0
            oAcc.AccountCode = ""
            oAcc.OrderBillID = lCurrOrderBillID
            oAcc.HBillID = lHBLID
            oAcc.AccountType = iAccountType
            oAcc.CurrencyType = iCurrencyType
            oAcc.AccountObjectNo = strObjectNo
            oAcc.TitleObjectNo = strObjectNo
            oAcc.ObjectName = strObjectName
            oAcc.TaxRate = iTaxRate
            ' Currency 0 uses rate 1. Other currencies use the ExchRate from the TsExchRate row
            ' with the latest ExchDate for that currency.
            If oAcc.CurrencyType = 0 Then
                strExchangeRate = 1
                oAcc.AccExchRate = strExchangeRate
            Else
                oPhsRs = G_objService.DB_ExecSelectSQL("Select Top 1 ExchRate " & _
                    "From TsExchRate Where CurrTo=' " & iCurrencyType & " ' Order By ExchDate Desc")
                strExchangeRate = G_objService.SB_MyVal(oPhsRs.Fields("ExchRate").Value)
                oAcc.AccExchRate = strExchangeRate
            End If

            ' Only account type 0 gets its title and name replaced from the order customer's
            ' invoice head.
            If (iAccountType = 0) Then GetInvoHead(oAcc, oAcc.OrderBillID, oAcc.HBillID, oAcc.ObjectName)
            oAcc.OverFeeAmount = 0
            oAcc.DepartmentNo = G_objService.LG_GetParaStr(100)
            ' Example: type-0 fees total 500 and other fees total 200, giving TotalFeeAmount 300
            ' with CreditDebitType 0. With 200 and 500 the result is 300 with type 1. Equal sums
            ' give 0 with type 0.
            If (decTotalFeeAmount2 - decTotalFeeAmount) > 0 Then
                oAcc.TotalFeeAmount = decTotalFeeAmount2 - decTotalFeeAmount
                oAcc.CreditDebitType = 1
            Else
                oAcc.TotalFeeAmount = decTotalFeeAmount - decTotalFeeAmount2
                oAcc.CreditDebitType = 0
            End If
            oAcc.EstimatePayDate = oAcc.CacuEstimatePayDay(lCurrOrderBillID, oAcc.AccountObjectNo)
            oAcc.MakingDate = Today
            oAcc.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oAcc.LatestDate = Today
            oAcc.LatestPersonNo = G_objService.LG_GetParaStr(101)
            ' If rows remain, a key change ended the inner loop and lRow already points at the
            ' next group, so this group's slot is lRow-2.
            If oRs.EOF = False Then
                strMoveSQL(lRow - 2) = oAcc.GetInsertSQL()
            Else
                strMoveSQL(lRow - 1) = oAcc.GetInsertSQL()
            End If
            ' The per-group totals and house bill ID are reset so they do not carry into the next
            ' group.
            lHBLID = -1
            decTotalFeeAmount = 0
            decTotalFeeAmount2 = 0
            oPhsRs = Nothing
        Loop
        oRs.Close()
        ' Each account is inserted first so its new ID can be put into that group's fee-row
        ' UPDATEs. If an insert returns no positive ID, that group's fees are left unassigned.
        For i = 0 To lRow - 1
            lAccountID = -1
            lAccountID = G_objService.DB_GetInsertID(strMoveSQL(i))
            If lAccountID > 0 Then
                strSQL = Replace(strAccountSQL(i), "MyAccountID", Trim(lAccountID))
                G_objService.DB_ExecUpdateSQL(strSQL)

                ' ClearData runs before the fee total check so leftover group data in oAcc does
                ' not affect it; procedure 31 is then run for the new account.
                oAcc.ClearData()
                oAcc.CheckAccountTotalFee(lAccountID)
                ExecProcedure(G_objService, 31, 0, lAccountID)
            End If
        Next
        OrderBillMakingAccount = lAccountID
        Exit Function
CommonErrorHandler:
        strErrorMsg = ErrorToString()
        G_objService.Sys_WriteDebug(("OrderBillMakingAccount"), (strErrorMsg))
    End Function
    ''' <summary>
    ''' Chooses the invoice title through the house bill when one exists, and through the order bill
    ''' otherwise.
    ''' </summary>
    Private Sub GetInvoHead(ByRef oAcc As SvcAccount, ByVal lOBLID As Integer, ByVal lHBLID As Integer, ByVal strObjName As String)
        Dim oRs As Recordset
        Dim strObjName1 As String
        Dim strSQL As String
        strObjName1 = ""
        If lHBLID > 0 Then
            strSQL = "Select SvcOrderCustomer.InvoHead,SvcOrderCustomer.InvoHeadNo,ObjectNameC " & _
                    "From SvcHBill,SvcOrderCustomer,MTObject " & _
                    "Where SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderCustomer.InvoHeadNo*=MTObject.ObjectNo And (SvcHBill.HBillID=" & lHBLID & ")"
        Else
            strSQL = "Select SvcOrderCustomer.InvoHead,SvcOrderCustomer.InvoHeadNo,ObjectNameC " & _
                    "From SvcOrderBill,SvcOrderCustomer,MTObject " & _
                    "Where SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderCustomer.InvoHeadNo*=MTObject.ObjectNo And (SvcOrderBill.OrderBillID=" & lOBLID & ")"
        End If
        oRs = G_objService.DB_ExecSelectSQL(strSQL)
        ' A non-empty InvoHead wins, together with InvoHeadNo. Otherwise the name from the
        ' left-joined MTObject row and InvoHeadNo are used, each only if non-empty. Without a row,
        ' the caller's object number and name stay.
        If oRs.EOF = False Then
            If Len(G_objService.SB_MyTrim(oRs.Fields("InvoHead").Value)) > 0 Then
                oAcc.ObjectName = G_objService.SB_MyTrim(oRs.Fields("InvoHead").Value)
                oAcc.TitleObjectNo = G_objService.SB_MyTrim(oRs.Fields("InvoHeadNo").Value)
            Else
                If Len(G_objService.SB_MyTrim(oRs.Fields("ObjectNameC").Value)) > 0 Then
                    oAcc.ObjectName = G_objService.SB_MyTrim(oRs.Fields("ObjectNameC").Value)
                End If
                If (G_objService.SB_MyTrim(oRs.Fields("InvoHeadNo").Value)).Length > 0 Then
                    oAcc.TitleObjectNo = G_objService.SB_MyTrim(oRs.Fields("InvoHeadNo").Value)
                End If
            End If
        End If
        oRs.Close()
    End Sub
#End Region
    ''' <summary>
    ''' Creates each share object for the order bill and keeps each returned ID only when it is
    ''' positive, so a failed creation leaves the field unchanged.
    ''' </summary>
    Private Sub AftInsertAttach(Optional ByVal lOrderBillIDsBitCount As Integer = -1)
        Dim lShareRow As Integer
        Dim lRowShareID As Integer
        lRowShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.OBLName, lOrderBillIDsBitCount, , lOrderBillID)
        If lRowShareID > 0 Then lOrderCargoNameID = lRowShareID
        lRowShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.OBLCustomer, lOrderBillIDsBitCount, , lOrderBillID)
        If lRowShareID > 0 Then lOrderCustomID = lRowShareID
        lRowShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.OBLCustomerID, lOrderBillIDsBitCount, , lOrderBillID)
        If lRowShareID > 0 Then lOrderCustomerID = lRowShareID

        lRowShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.OBLQuantity, lOrderBillIDsBitCount, , lOrderBillID)
        If lRowShareID > 0 Then lOrderQuantityID = lRowShareID

        lRowShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.OBLShipperNo, lOrderBillIDsBitCount, , lOrderBillID)
        If lRowShareID > 0 Then lOrderShipperID = lRowShareID

        lRowShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.OBLAir, lOrderBillIDsBitCount, , lOrderBillID)
        If lRowShareID > 0 Then lOrderAirID = lRowShareID

        lRowShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.OBLPort, lOrderBillIDsBitCount, , lOrderBillID)
        If lRowShareID > 0 Then lOrderPortID = lRowShareID

        lRowShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.OBLDanger, lOrderBillIDsBitCount, , lOrderBillID)
        If lRowShareID > 0 Then lOrderDangerID = lRowShareID

        lRowShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.OBLStockID, lOrderBillIDsBitCount, , lOrderBillID)
        If lRowShareID > 0 Then lOrderStockID = lRowShareID

        lRowShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.OBLProfit, lOrderBillIDsBitCount, , lOrderBillID)
        If lRowShareID > 0 Then lOrderProfitID = lRowShareID
        lRowShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.OBLSea, lOrderBillIDsBitCount, , lOrderBillID)
        If lRowShareID > 0 Then lOrderSeaID = lRowShareID

        lRowShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.OBLDisVslvoyage, lOrderBillIDsBitCount, , lOrderBillID)
        If lRowShareID > 0 Then lOrderDisVslvoyageID = lRowShareID

        lRowShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.OBLSubQuantity, lOrderBillIDsBitCount, , lOrderBillID)
        If lRowShareID > 0 Then lOrderSubQtyID = lRowShareID

        ' The voyage share object is created only when system value 221 is greater than 0.
        If Val(G_objService.DB_GetSystemValue(221)) > 0 Then
            lRowShareID = modObjectShare.CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.OrderVslvoyage, lOrderBillIDsBitCount, , lOrderBillID)
            If lRowShareID > 0 Then lOrderVslvoyageID = lRowShareID

        End If
        Dim strExecSQL As String
        ' A house bill is created only when the order bill has none and IsPartType returns False
        ' for lWholePartType.
        If (lHBillID < 0) AndAlso (IsPartType(lWholePartType) = False) Then
            Dim tmpHBill As New SvcHBill
            tmpHBill.SetService(G_objService)
            tmpHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Added
            tmpHBill.OrderBillID = lOrderBillID
            tmpHBill.MakingDate = Today
            tmpHBill.MakingPersonNo = strMakingPersonNo
            tmpHBill.HDepNo = strDepartmentNo
            ' The row count passed to SaveToDB comes from system value 911 when lAirSeaType is 1,
            ' and from 910 otherwise.
            If lAirSeaType = 1 Then
                lShareRow = Val(G_objService.DB_GetSystemValue(911))
            Else
                lShareRow = Val(G_objService.DB_GetSystemValue(910))
            End If
            If tmpHBill.SaveToDB(lShareRow) Then
                lHBillID = tmpHBill.HBillID
                ' The order bill is linked to the new house bill. If SaveToDB gave the house bill
                ' a voyage other than the order bill's, that voyage record is given the order's
                ' air/sea and whole/part types.
                strExecSQL = "Update SvcOrderBill Set HBillID=" & lHBillID & " Where OrderBillID=" & lOrderBillID

                If (tmpHBill.OrderVslvoyageID > 0) And (tmpHBill.OrderVslvoyageID <> lOrderVslvoyageID) Then
                    strExecSQL = strExecSQL & "Update SvcOrderVslvoyage Set AirSeaType=" & lAirSeaType & _
                        ",WholePartType=" & lWholePartType & _
                        " Where OrderVslvoyageID=" & _
                        tmpHBill.OrderVslvoyageID & vbCrLf
                End If
                G_objService.DB_ExecSelectSQL(strExecSQL)
            End If
        End If
        ' A truck bill is added only on request. It is linked to the order bill and house bill
        ' only when bInitTruckWithOBLID is set.
        If bInitAddTruckBill = True Then
            Dim tmp As New SvcTruckBill
            tmp.SetService(G_objService)
            If bInitTruckWithOBLID Then tmp.OrderBillID = lOrderBillID
            If bInitTruckWithOBLID Then tmp.HBillID = lHBillID
            If tmp.SaveToDB(0, lOrderBillID) Then lTruckBillID = tmp.TruckBillID
        End If
    End Sub
    ''' <summary>
    ''' Flow 501 always supplies the bar code, which is copied to the sub order bill code when
    ''' system value 12000 is positive.
    ''' </summary>
    Private Sub SetFlowNo()
        strMBarCode = G_objService.FL_GenerateFlowNo(501)
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(12000)) > 0 Then strSubOrderBillCode = strMBarCode
        ' An existing bill code is kept; a new code is generated only when strOrderBillCode is
        ' empty.
        If strOrderBillCode.Length = 0 Then
            Dim strBillFlowNo As String
            strBillFlowNo = ""
            ' When system value 39 is 2, the next number comes from GetBillFlowNoNext, keyed by
            ' department, transport, import/export type and shipping date. Otherwise GetBillFlowNo
            ' is used with the bill's department, or the login department when that is empty.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(39)) <> 2 Then
                If strDepartmentNo.Length > 0 Then
                    strBillFlowNo = GetBillFlowNo((G_objService), strDepartmentNo, , lAirSeaType, lImExType, lWholePartType, strSysFlowAtt)
                Else
                    strBillFlowNo = GetBillFlowNo((G_objService), G_objService.LG_GetParaStr(100), , lAirSeaType, lImExType, lWholePartType, strSysFlowAtt)
                End If
            Else
                strBillFlowNo = GetBillFlowNoNext((G_objService), strDepartmentNo, , lAirSeaType, lImExType, dtShippingDate)
            End If
            ' An empty result leaves the bill code empty.
            If strBillFlowNo.Length > 0 Then
                strOrderBillCode = strBillFlowNo
            End If
        End If
    End Sub
    ''' <summary>
    ''' strHBills is a comma-separated list of house bill IDs. Returns False with strErrorMsg set
    ''' when the current bill is unsaved or the list is empty. It also returns False if
    ''' CheckRemoveHBill rejects any ID.
    ''' </summary>
    Public Function MakeHBLToNewOBL(ByVal strHBills As String) As Boolean
        Dim i As Integer
        Dim lHBLCount As Integer
        Dim oOBL As SvcOrderBill
        MakeHBLToNewOBL = False
        If lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Added Then
            strErrorMsg = "当前托单状态不能为新增!"
            MakeHBLToNewOBL = False
            Exit Function
        Else
            lHBLCount = G_objService.SB_SeperateGetCount(strHBills, ",")
            If lHBLCount < 1 Then
                strErrorMsg = "应该至少有一个分单ID号!"
                MakeHBLToNewOBL = False
                Exit Function
            End If
            ' All IDs are checked before anything is changed, so one rejected ID leaves every
            ' house bill untouched.
            For i = 1 To lHBLCount
                If CheckRemoveHBill(Val(G_objService.SB_SeperateGetItem(strHBills, i, ","))) = False Then
                    MakeHBLToNewOBL = False
                    Exit Function
                End If
            Next
        End If
        Call AddHBLToOBL((0), strHBills)
        ' The new order bill is whole/part type 1101 and takes its maker, operator and department
        ' from the login parameters. It keeps the current bill's section.
        oOBL = New SvcOrderBill
        oOBL.SetService(G_objService)
        oOBL.WholePartType = 1101

        oOBL.MakingDate = Now()
        oOBL.MakingPersonNo = G_objService.LG_GetParaStr(101)
        oOBL.DepartmentNo = G_objService.LG_GetParaStr(100)
        oOBL.OPNo = G_objService.LG_GetParaStr(101)
        oOBL.SectionNo = strSectionNo
        ' On success this object is cleared and points to the new order bill's ID, so later calls
        ' act on the new bill.
        If oOBL.MakeHBLToOBL(strHBills) = True Then
            ClearData()
            Me.OrderBillID = oOBL.OrderBillID
            MakeHBLToNewOBL = True
        Else
            MakeHBLToNewOBL = False
        End If
    End Function
End Class
