''' <summary>
''' Wraps one SvcInvoice and builds invoices from billing accounts or order fees, writing the
''' invoice, its fee lines and the links on the source rows through the shared service G_objService.
''' SetService must run first: it stores a connected service and hands it to the wrapped invoice,
''' and most other methods use G_objService directly. CombineAccount and MakeFeeToInvoice need a
''' fresh invoice (status SysObjNoneLoad). They save it to get an InvoiceID, point the chosen
''' accounts or fees at that ID and copy their fee rows into SvcInvoiceFee. AddAccount, AddOrderFee,
''' ReMakeInvoFee and ReMakeAccFee need a loaded or saved invoice, and they add, remove or rebuild
''' its lines. ReInvoice copies an existing invoice into a new one, and failures are reported by a
''' False or -1 result plus ErrorMessage.
''' </summary>
Public Class SvcCBInvoice
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Last error text. LoadFromDB and LoadDataFromDB append to it, while SaveToDB and the status
    ''' and validation checks overwrite it.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' The invoice every method reads and writes. It is created with the instance and not
    ''' reassigned in this class, so Obj_Invoice returns this same object each time.
    ''' </summary>
    Private objInvo As New SvcInvoice

    Public ReadOnly Property Obj_Invoice() As SvcInvoice
        Get
            Obj_Invoice = objInvo
        End Get
    End Property

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Dim bIsLoad As Boolean

            ' Both branches return the wrapped invoice's status unchanged, so the getter is a
            ' plain pass-through of objInvo.ObjStatus.
            If objInvo.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNoneLoad Then
                ObjStatus = objInvo.ObjStatus
            Else
                bIsLoad = False
                If objInvo.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjLoaded Then
                    bIsLoad = True
                End If
                ObjStatus = objInvo.ObjStatus
            End If
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The setter writes only when the value differs from the invoice's current status.
            If objInvo.ObjStatus <> Value Then
                objInvo.ObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Sub New()
        ' A new wrapper starts with its invoice cleared through ClearData(False).
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Refuses a service whose database is not connected and leaves G_objService as it was.
    ''' Otherwise it stores the service and passes it on to the invoice through SetServiceOther.
    ''' Call this before any method that touches the database.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() = False Then
            SetService = False
        Else
            G_objService = objSvc
            SetServiceOther()
            SetService = True
        End If
    End Function

    Public Function LoadFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L1

        ' Negative keys return False at once, without clearing the invoice or touching the error
        ' text.
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect = False Then
            strErrorMsg = "没有数据库联结!"
            ' Every failure path, including a runtime error caught by On Error, ends at L1. There
            ' the invoice is cleared and the VB error text is appended to strErrorMsg, so a failed
            ' load does not leave the previous invoice in place.
            GoTo L1
        Else
            If LoadDataFromDB(lKey) = True Then
                LoadFromDB = True
            Else
                GoTo L1
            End If
        End If
        Exit Function
L1:
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' For a new invoice (SysObjNoneLoad), a successful save is followed by AfterSaveNew, which
    ''' saves once more; a loaded invoice is saved once. On failure the invoice's own ErrorMessage
    ''' replaces strErrorMsg.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        If objInvo.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNoneLoad Then
            If objInvo.SaveToDB() = True Then
                AfterSaveNew()
            Else
                strErrorMsg = objInvo.ErrorMessage
                Return False
            End If

        Else
            If objInvo.SaveToDB() = False Then
                strErrorMsg = objInvo.ErrorMessage
                Return False
            End If
        End If

        Return True
    End Function

    Public Function CopyFromDB(Optional ByVal lBillKey As Integer = -1) As Boolean

        ' With no key (default -1) the current InvoiceID is used, and if that is also negative
        ' nothing is loaded.
        If lBillKey < 0 Then lBillKey = objInvo.InvoiceID
        If lBillKey < 0 Then
            Return False
        End If
        If LoadFromDB(lBillKey) = True Then
            ' After a successful load, CopyOrderBill marks the invoice as new, so the next
            ' SaveToDB takes its new-invoice branch and writes a separate record.
            CopyOrderBill()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Thin wrapper over objInvo.LoadFromDB that turns a runtime error into False and appends the
    ''' error text.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lOrderBillKey As Integer) As Boolean

        On Error GoTo L0

        LoadDataFromDB = False

        If objInvo.LoadFromDB(lOrderBillKey) = True Then
            LoadDataFromDB = True
        Else
            Exit Function
        End If

        Exit Function
L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadDataFromDB = False

    End Function

    Public Sub ClearData()
        ' Passes False to the invoice's ClearData; CopyOrderBill is the one caller here that
        ' passes True.
        objInvo.ClearData(False)
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    Private Sub SetServiceOther()
        objInvo.SetService(G_objService)
    End Sub

    ''' <summary>
    ''' Runs a second save right after a first successful save of a new invoice; its result is not
    ''' used.
    ''' </summary>
    Private Sub AfterSaveNew()
        objInvo.SaveToDB()
    End Sub

    Private Sub CopyOrderBill()

        ' The status reset comes before ClearData(True), and together they make a later SaveToDB
        ' go through the new-invoice branch.
        objInvo.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNoneLoad
        objInvo.ClearData(True)

    End Sub

    ''' <summary>
    ''' Needs a loaded or saved invoice. When bAdd is False, each listed account has its SvcInvoAcc
    ''' row deleted and its SvcAccount.InvoID set back to -1. When bAdd is True and bAccToInvo is
    ''' set, header fields come from the first account, the invoice is saved, and every listed
    ''' account gets this InvoID. Link rows and fee lines are then added through CombineFees in
    ''' either case.
    ''' </summary>
    Public Function AddAccount(ByVal bAdd As Boolean, ByVal strAccIDs As String, ByVal bAccToInvo As Boolean) As Boolean
        Dim objAcc As New SvcAccount
        Dim strSQL As String = "", strAttach As String
        Dim bIsSingle As Boolean
        Dim intLoop As Integer, intAccID As Integer

        ' An empty ID list returns False without setting an error message.
        If strAccIDs = "" Then AddAccount = False : Exit Function
        If objInvo.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNoneLoad Then
            strErrorMsg = "当前状态错误,不能为初始！" : AddAccount = False : Exit Function
        End If
        If bAdd = False Then
            For intLoop = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
                ' Val turns each comma-separated item into a number, so a non-numeric item becomes
                ' 0. Each account adds a delete line and an update line, and all lines run as one
                ' batch.
                strSQL = strSQL + "Delete SvcInvoAcc Where AccountID=" & Val(G_objService.SB_SeperateGetItem(strAccIDs, intLoop, ",")) & vbNewLine
                strSQL = strSQL + "Update SvcAccount Set InvoID=-1 Where AccountID=" & Val(G_objService.SB_SeperateGetItem(strAccIDs, intLoop, ",")) & vbNewLine
            Next
            If strSQL <> "" Then
                G_objService.DB_ExecSelectSQL(strSQL, False)
            End If
            AddAccount = True
        Else
            objAcc.SetService(G_objService) : objInvo.SetService(G_objService)
            ' Only the first ID supplies the header. For "12,15", account 12 is loaded and its
            ' fields are copied onto the invoice.
            intAccID = G_objService.SB_SeperateGetItem(strAccIDs, 1, ",")
            ' AndAlso keeps the account from loading when bAccToInvo is False; bIsSingle then
            ' stays False and CombineOBL is not called.
            If bAccToInvo = True AndAlso objAcc.LoadFromDB(intAccID) = True Then
                bIsSingle = True
                With objInvo
                    .AccountObjectNo = objAcc.AccountObjectNo : .AccountType = objAcc.AccountType : .CurrencyType = objAcc.CurrencyType
                    .ObjectName = objAcc.ObjectName : .DepartmentNo = objAcc.DepartmentNo : .TitleObjectNo = objAcc.TitleObjectNo
                    .OrderBillID = objAcc.OrderBillID : .HBillID = objAcc.HBillID
                End With
                CombineOBL(objAcc.OrderBillID, objAcc.HBillID, bIsSingle)
                ' InvoID is written only after a successful save, because each update needs the
                ' saved invoice's InvoiceID.
                If SaveToDB() = True Then
                    For intLoop = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
                        intAccID = Val(G_objService.SB_SeperateGetItem(strAccIDs, intLoop, ","))
                        strSQL = strSQL + "Update SvcAccount Set InvoID=" & objInvo.InvoiceID & " Where AccountID=" & intAccID & vbNewLine
                    Next
                    If strSQL.Length > 0 Then G_objService.DB_ExecUpdateSQL(strSQL, False)
                End If
            End If
            ' Runs even when the header branch was skipped, so link rows and fee lines use
            ' whatever InvoiceID the invoice holds at that point.
            CombineFees(strAccIDs, bIsSingle)
            objInvo.CheckAccountTotalFee(objInvo.InvoiceID)
            ExecProcedure(G_objService, 32, 0, objInvo.InvoiceID, 0, "", "")
            AddAccount = True
        End If
    End Function

    ''' <summary>
    ''' Builds a new invoice from one or more accounts and returns its InvoiceID. It returns -1 for
    ''' an empty list, a non-new invoice, a failed CanCombine check, a failed load of the first
    ''' account, or a failed save.
    ''' </summary>
    Public Function CombineAccount(ByVal strAccIDs As String, ByVal lOperateType As Integer) As Integer

        Dim objAcc As New SvcAccount
        Dim intLoop As Integer, intAccID As Integer

        If strAccIDs = "" Then CombineAccount = -1 : Exit Function
        If objInvo.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SysObjNoneLoad Then
            strErrorMsg = "当前状态错误,必须为初始！" : CombineAccount = -1 : Exit Function
        End If
        If CanCombine(strAccIDs) = False Then CombineAccount = -1 : Exit Function

        objAcc.SetService(G_objService)
        objInvo.SetService(G_objService)
        Dim bIsSingle As Boolean
        ' One account (a count of 1 or less) makes CombineOBL also fill fields tied to a single
        ' bill, such as SubAccountCode and InvoHBLCode.
        If G_objService.SB_SeperateGetCount(strAccIDs, ",") <= 1 Then
            bIsSingle = True
        Else
            bIsSingle = False
        End If

        intAccID = G_objService.SB_SeperateGetItem(strAccIDs, 1, ",")
        If objAcc.LoadFromDB(intAccID) = True Then
            With objInvo
                .AccountObjectNo = objAcc.AccountObjectNo : .TitleObjectNo = objAcc.TitleObjectNo : .AccountType = objAcc.AccountType
                .CurrencyType = objAcc.CurrencyType : .ObjectName = objAcc.ObjectName : .DepartmentNo = objAcc.DepartmentNo
                .OrderBillID = objAcc.OrderBillID : .HBillID = objAcc.HBillID
                ' MakingPersonNo comes from LG_GetParaStr(101). The exchange-rate lookup is
                ' limited to ExchDate on or before today, formatted yyyy-MM-dd.
                .MakingDate = Today : .MakingPersonNo = G_objService.LG_GetParaStr(101)
                .TaxRate = objAcc.TaxRate
                .USDExchangeRate = G_objService.SV_GetDefTsExchRate(.CurrencyType, 0, " And ExchDate<='" & Format(Now, "yyyy-MM-dd") & "'")
            End With
            CombineOBL(objAcc.OrderBillID, objAcc.HBillID, bIsSingle)
            ' The batch is built before the save, when no InvoiceID exists yet. After the save,
            ' every "(-100" in it is replaced with "(" plus the new ID, so "(-100" becomes "(57"
            ' for invoice 57.
            Dim strSQL As String = GetComibineAccSQL(strAccIDs)
            If objInvo.SaveToDB() = True Then
                strSQL = Replace(strSQL, "(-100", "(" & objInvo.InvoiceID)
                G_objService.DB_ExecUpdateSQL(strSQL, True)
                objInvo.CheckAccountTotalFee(objInvo.InvoiceID)
                Dim objOBL As New SvcCBWholeBill
                objOBL.SetService(G_objService)
                ' Every fee line of the new invoice gets the order bill code of the first
                ' account's bill. Single quotes are doubled so the code stays a valid SQL literal.
                If objOBL.LoadFromDB(objAcc.OrderBillID) Then
                    G_objService.DB_ExecUpdateSQL("Update SvcInvoiceFee set BLCode='" & Replace(objOBL.Obj_OrderBill.OrderBillCode, "'", "''") & "' From SvcInvoiceFee Where InvoiceID=" & objInvo.InvoiceID, False)
                End If

                ' strSQL is reused for the InvoID updates, so it is reset after the insert batch
                ' has run.
                strSQL = ""
                For intLoop = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
                    intAccID = Val(G_objService.SB_SeperateGetItem(strAccIDs, intLoop, ","))
                    strSQL = strSQL + "Update SvcAccount Set InvoID=" & objInvo.InvoiceID & " Where AccountID=" & intAccID & vbNewLine
                Next
                If strSQL.Length > 0 Then G_objService.DB_ExecUpdateSQL(strSQL, False)
                ExecProcedure(G_objService, 32, 0, objInvo.InvoiceID, 0, "", "")
                CombineAccount = objInvo.InvoiceID
            Else
                CombineAccount = -1
            End If
        Else
            CombineAccount = -1
        End If

    End Function

    ''' <summary>
    ''' Checks three rules against SvcAccount, in this order. No listed account may already have an
    ''' InvoID of 1 or more, all must share one AccountObjectNo, and all must share one
    ''' CurrencyType. Each failure sets its own message and closes the recordset before returning
    ''' False.
    ''' </summary>
    Private Function CanCombine(ByVal strAccIDs As String) As Boolean
        Dim strAttach As String = "", rsTmp As ADODB.Recordset
        Dim strIDList As String = ""
        Dim intLoop As Integer, intAccID As Integer
        For intLoop = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
            intAccID = Val(G_objService.SB_SeperateGetItem(strAccIDs, intLoop, ","))
            ' Every parsed ID, including a 0 from a non-numeric item, goes into strIDList, so
            ' "12,abc" gives the IN list "12,0".
            If intAccID > 0 Then
                strAttach = strAttach + " Or AccountID=" & intAccID
            End If
            If strIDList <> "" Then strIDList = strIDList & ","
            strIDList = strIDList & intAccID
        Next
        If strAccIDs.Length > 0 Then
            rsTmp = G_objService.DB_ExecSelectSQL("Select InvoID From SvcAccount Where InvoID>=1 And AccountID in (" & strIDList & ")", False)
            If rsTmp.EOF = False Then strErrorMsg = "某个账单已经并票过，不可重复并票！" : CanCombine = False : rsTmp.Close() : Exit Function
            rsTmp.Close()
            rsTmp = G_objService.DB_ExecSelectSQL("Select AccountObjectNo From SvcAccount Where AccountID in (" & strIDList & ") Group By AccountObjectNo", False)
            ' Group By yields one row per distinct value, so exactly one row means all accounts
            ' agree; two different objects would give 2.
            If rsTmp.RecordCount <> 1 Then strErrorMsg = "所选账单的收付对象不一致，请重新选择！" : CanCombine = False : rsTmp.Close() : Exit Function
            rsTmp.Close()
            rsTmp = G_objService.DB_ExecSelectSQL("Select CurrencyType From SvcAccount Where AccountID in (" & strIDList & ") Group By CurrencyType", False)
            If rsTmp.RecordCount <> 1 Then strErrorMsg = "所选账单的币制不一致，请重新选择！" : CanCombine = False : rsTmp.Close() : Exit Function
            rsTmp.Close()
        Else
            strErrorMsg = "未有对应账单!" : CanCombine = False : Exit Function
        End If
        CanCombine = True
    End Function

    ''' <summary>
    ''' Does nothing for an order bill ID below 1. Otherwise it copies shipping, cargo, port and
    ''' quantity fields from the whole bill onto the invoice. With bSigle it also sets codes tied to
    ''' one bill, joining AirCarrierCode and DRCode with a hyphen when a carrier code exists, so
    ''' "AB" and "123" give "AB-123".
    ''' </summary>
    Private Sub CombineOBL(ByVal lOBLID As Integer, ByVal lHBLID As Integer, ByVal bSigle As Boolean)
        If lOBLID < 1 Then
            Exit Sub
        End If
        Dim objWhole As New SvcCBWholeBill, objHBL As New SvcHBill
        objWhole.SetService(G_objService)
        objHBL.SetService(G_objService)
        If objWhole.LoadFromDB(lOBLID) Then
            With objInvo
                .DRCode = objWhole.Obj_OrderBill.DRCode : .BLCode = objWhole.Obj_HBill.BLCode
                .VessleName = objWhole.Obj_OrderBill.VessleName : .Voyage = objWhole.Obj_OrderBill.Voyage
                .ShippingDate = objWhole.Obj_OrderBill.ShippingDate : .ConNote = objWhole.Obj_Sea.AllContainerChar
                .CargoNameC = objWhole.Obj_Quantity.CargoNameC : .LoadingPortName = objWhole.Obj_Port.LoadingPortName
                .DeliveryPortName = objWhole.Obj_Port.DeliveryPortName : .QtyCount = objWhole.Obj_Quantity.QuantityCount
                .WTCount = objWhole.Obj_Quantity.WeightCount : .VolCount = objWhole.Obj_Quantity.VolumnCount
                .Package = objWhole.Obj_Quantity.Package
                If bSigle Then
                    .SubAccountCode = objWhole.Obj_OrderBill.OrderBillCode : .CustomerCode = objWhole.Obj_Customer.CustomerCode
                    .DepartmentNo = objWhole.Obj_OrderBill.DepartmentNo
                    If objWhole.Obj_OrderBill.AirCarrierCode.Length > 0 Then
                        .DRCode = objWhole.Obj_OrderBill.AirCarrierCode & "-" & objWhole.Obj_OrderBill.DRCode
                    Else
                        .DRCode = objWhole.Obj_OrderBill.DRCode
                    End If
                    .InvoHBLCode = objWhole.Obj_HBill.BLCode
                    ' When the order bill has no house bill of its own but the caller passed one,
                    ' InvoHBLCode comes from that house bill instead of the whole bill's.
                    If objWhole.Obj_OrderBill.HBillID < 1 And lHBLID > 0 Then
                        objHBL.SetService(G_objService)
                        If objHBL.LoadFromDB(lHBLID) = True Then
                            .InvoHBLCode = objHBL.BLCode
                        End If
                    End If
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' For each listed account, saves a SvcInvoAcc row linking it to the current InvoiceID. For
    ''' positive IDs it also copies that account's SvcOrderFee rows into invoice lines. The result
    ''' is set to True at the start and never changed.
    ''' </summary>
    Private Function CombineFees(ByVal strAccIDs As String, ByVal bSigle As Boolean) As Boolean
        Dim objInvoiceFee As New SvcInvoiceFee, objInvoAcc As New SvcInvoAcc
        Dim strSQL As String, strFeeNote As String = "", strAttach As String
        Dim intLoop As Integer, intAccID As Integer

        CombineFees = True

        objInvoiceFee.SetService(G_objService)
        objInvoAcc.SetService(G_objService)
        For intLoop = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
            intAccID = Val(G_objService.SB_SeperateGetItem(strAccIDs, intLoop, ","))
            With objInvoAcc
                ' One link object is reused for every account, so its status is set back to
                ' SysObjNoneLoad, the not-yet-saved status used across this class, before each
                ' save.
                .ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNoneLoad
                .AccountID = intAccID : .InvoiceID = objInvo.InvoiceID
            End With
            objInvoAcc.SaveToDB()
            If intAccID > 0 Then
                strAttach = " And (AccountID=" & intAccID & ")"
                AddOBLFeeToInvoFee(objInvo.InvoiceID, strAttach, strFeeNote)
            End If
        Next

    End Function

    ''' <summary>
    ''' Reads the SvcOrderFee rows matching strAttach, builds one SvcInvoiceFee insert per row and
    ''' runs them as one batch. When no rows match, nothing runs. It returns True whenever it
    ''' completes.
    ''' </summary>
    Private Function AddOBLFeeToInvoFee(ByVal lInvoID As Integer, ByVal strAttach As String, Optional ByVal strFeeNote As String = "") As Boolean
        Dim objInvoiceFee As New SvcInvoiceFee, rsTmp As New ADODB.Recordset
        Dim strSQL As String = "", strFeeCode As String, lOrderbillID As Integer

        objInvoiceFee.SetService(G_objService)
        ' SB_AddSQLString appends the filter. Ordering by OrderBillID keeps the rows of one bill
        ' next to each other, which the note logic below relies on.
        Dim strSelSQL As String = G_objService.SB_AddSQLString("Select * from SvcOrderFee ", strAttach) & " Order By OrderBillID"
        rsTmp = G_objService.DB_ExecSelectSQL(strSelSQL, False)
        lOrderbillID = -1
        While rsTmp.EOF = False
            ' The same fee object is reused for every row, so its status and data are reset before
            ' each row is copied.
            objInvoiceFee.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNoneLoad
            objInvoiceFee.ClearData(False)
            objInvoiceFee.InvoiceID = lInvoID
            objInvoiceFee.FeeTypeNo = G_objService.SB_MyTrim(rsTmp.Fields("FeeTypeNo").Value)
            objInvoiceFee.Unit = G_objService.SB_MyVal(rsTmp.Fields("Unit").Value)
            objInvoiceFee.UnitPrice = G_objService.SB_MyVal(rsTmp.Fields("UnitPrice").Value)
            objInvoiceFee.FeeAmount = G_objService.SB_MyVal(rsTmp.Fields("FeeAmount").Value)
            objInvoiceFee.CreditDebitType = G_objService.SB_MyVal(rsTmp.Fields("CreditDebitType").Value)
            objInvoiceFee.FeeNote = G_objService.SB_MyTrim(rsTmp.Fields("FeeNote").Value)
            objInvoiceFee.PrintAmount = G_objService.SB_MyVal(rsTmp.Fields("PrintAmount").Value)
            objInvoiceFee.MakingDate = Today : objInvoiceFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objInvoiceFee.TaxAmount = G_objService.SB_MyVal(rsTmp.Fields("TaxAmount").Value)
            objInvoiceFee.PrintFeeName = G_objService.SB_MyTrim(rsTmp.Fields("PrintFeeName").Value)
            ' The note is fetched once per order bill. For rows from bills 3, 3 and 8, GetFeeNote
            ' runs for the first bill-3 row and for the bill-8 row, and the second bill-3 row
            ' reuses the note. Because lOrderbillID starts at -1, the first row fetches unless its
            ' OrderBillID is -1.
            If lOrderbillID <> rsTmp.Fields("OrderBillID").Value Then
                strFeeNote = GetFeeNote(rsTmp.Fields("OrderFeeID").Value)
                lOrderbillID = rsTmp.Fields("OrderBillID").Value
            End If
            ' Left caps the note at 255 characters, and it replaces the FeeNote read from the row
            ' just above.
            objInvoiceFee.FeeNote = Left(strFeeNote, 255)
            strSQL = strSQL + objInvoiceFee.GetInsertSQL & vbNewLine
            rsTmp.MoveNext()
        End While
        rsTmp.Close()
        If Len(strSQL) > 0 Then G_objService.DB_ExecUpdateSQL(strSQL, True)
        Return True
    End Function

    ''' <summary>
    ''' Joins the fee's order bill, house bill, quantity and sea records and formats one line. It
    ''' holds the bill code, an optional carrier code plus hyphen before DRCode, quantity, net and
    ''' fee weight, volume with two decimals, and the cargo name. It returns an empty string when no
    ''' joined row matches the fee ID.
    ''' </summary>
    Private Function GetFeeNote(ByVal lFeeID As Integer) As String
        Dim strSQL As String, rsTmp As ADODB.Recordset
        Dim strFeeNote As String = ""

        strSQL = "Select OrderBillCode,AirCarrierCode,DRCode,AllContainerChar,QuantityCount,WeightCount,VolumnCount,CargoNameC,NewWtCount  From SvcOrderFee,SvcOrderBill,SvcOrderQuantity,SvcOrderSea,SvcHBill "
        strSQL = strSQL & " Where SvcOrderFee.OrderBillID =SvcOrderBill.OrderBillID"
        strSQL = strSQL & " And SvcOrderFee.HBillID =SvcHBill.HBillID"
        strSQL = strSQL & " and SvcHBill.OrderQuantityID =SvcOrderQuantity.OrderQuantityID"
        strSQL = strSQL & " and SvcOrderBill.OrderSeaID =SvcOrderSea.OrderSeaID"
        strSQL = strSQL & " and (OrderFeeID=" & lFeeID & ")"

        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsTmp.EOF = False Then
            strFeeNote = G_objService.SB_MyTrim(rsTmp.Fields("OrderBillCode").Value) & "  "
            strFeeNote = strFeeNote & IIf(G_objService.SB_MyTrim(rsTmp.Fields("AirCarrierCode").Value) <> "", G_objService.SB_MyTrim(rsTmp.Fields("AirCarrierCode").Value) & "-", "") & G_objService.SB_MyTrim(rsTmp.Fields("DRCode").Value) & "  "
            strFeeNote = strFeeNote & "QTY:" & G_objService.SB_MyTrim(rsTmp.Fields("QuantityCount").Value) & "件 "
            strFeeNote = strFeeNote & "Net-WT:" & G_objService.SB_MyTrim(rsTmp.Fields("WeightCount").Value) & "KGS "
            strFeeNote = strFeeNote & "Fee-WT:" & G_objService.SB_MyTrim(rsTmp.Fields("NewWtCount").Value) & "KGS "
            strFeeNote = strFeeNote & "VOL:" & Format(G_objService.SB_MyTrim(rsTmp.Fields("VolumnCount").Value), "0.00") & "M3 "
            strFeeNote = strFeeNote & G_objService.SB_MyTrim(rsTmp.Fields("CargoNameC").Value)

        End If
        rsTmp.Close()
        Return strFeeNote
    End Function

    Public Function ReInvoice(ByVal lInvoID As Integer) As Boolean
        ReInvoice = CopyInvoice(lInvoID)
    End Function

    ''' <summary>
    ''' Takes the old invoice's fee list, calls OverAccount for the old invoice ID, then reloads
    ''' that invoice as a new copy. The copy gets today's date and MakingPersonNo from
    ''' LG_GetParaStr(101), is saved, and then has the old fees moved onto it through AddOrderFee.
    ''' </summary>
    Private Function CopyInvoice(ByVal lInvoID As Integer) As Boolean

        objInvo.ClearData(False)
        ' Read first, while the fees still point at the old invoice ID.
        Dim strLastInvoFee As String = GetOBLFeeIDs(lInvoID)
        objInvo.OverAccount(1, lInvoID, 5, "1900-01-01", True)
        If CopyFromDB(lInvoID) = True Then
            objInvo.ClearData(True)
            objInvo.MakingDate = Today : objInvo.MakingPersonNo = G_objService.LG_GetParaStr(101)
            If SaveToDB() = True Then
                ' An old invoice with no fees gives an empty list, for which AddOrderFee returns
                ' False; CopyInvoice still returns True after a successful save.
                AddOrderFee(True, strLastInvoFee, False)
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds a comma list of fee IDs and trims the trailing comma: rows 12 and 15 give "12,15",
    ''' and no rows give an empty string.
    ''' </summary>
    Private Function GetOBLFeeIDs(ByVal lFromInvoID As Integer) As String
        Dim strSQL As String = "", rsTmp As ADODB.Recordset
        rsTmp = G_objService.DB_ExecSelectSQL("Select OrderFeeID from SvcOrderFee Where InvoiceID=" & lFromInvoID, False)
        While rsTmp.EOF = False
            strSQL = strSQL & rsTmp.Fields(0).Value & ","
            rsTmp.MoveNext()
        End While
        rsTmp.Close()
        If strSQL <> "" Then
            strSQL = Left(strSQL, Len(strSQL) - 1)
        End If
        Return strSQL
    End Function

    ''' <summary>
    ''' Needs an invoice that has been loaded or saved. The remove path sets SvcOrderFee.InvoiceID
    ''' back to -1. The add path points each fee at this invoice and then writes its invoice lines.
    ''' The add path returns True once the lines are written.
    ''' </summary>
    Public Function AddOrderFee(ByVal bAdd As Boolean, ByVal strFeeIDs As String, ByVal bAccToInvo As Boolean) As Boolean
        Dim intLoop As Integer
        Dim strSQL As String = "", strAttach As String, strTmp As String
        Dim strOBLFeeNote As String = ""
        Dim rsTmp As ADODB.Recordset

        ' An empty list returns False without setting a message.
        If strFeeIDs = "" Then AddOrderFee = False : Exit Function
        If objInvo.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNoneLoad Then
            strErrorMsg = "当前状态错误,不能为初始！" : AddOrderFee = False : Exit Function
        End If
        If bAdd = False Then
            For intLoop = 1 To G_objService.SB_SeperateGetCount(strFeeIDs, ",")
                strSQL = strSQL + "Update SvcOrderFee Set InvoiceID=-1 Where OrderFeeID=" & Val(G_objService.SB_SeperateGetItem(strFeeIDs, intLoop, ",")) & vbNewLine
            Next
            If strSQL <> "" Then
                G_objService.DB_ExecSelectSQL(strSQL, False)
            End If
            AddOrderFee = True
        Else
            For intLoop = 1 To G_objService.SB_SeperateGetCount(strFeeIDs, ",")
                If intLoop = 1 Then
                    ' Only the first fee's note is fetched here. AddOBLFeeToInvoFee fetches notes
                    ' again per order bill, which replaces this one from the first row on.
                    strOBLFeeNote = GetFeeNote(G_objService.SB_SeperateGetItem(strFeeIDs, intLoop, ","))
                End If
                ' Each fee is pointed at the current InvoiceID, which is why the invoice must
                ' already be loaded or saved.
                strSQL = strSQL + "Update SvcOrderFee Set InvoiceID=" & objInvo.InvoiceID & " Where OrderFeeID=" & Val(G_objService.SB_SeperateGetItem(strFeeIDs, intLoop, ",")) & vbNewLine
            Next
            If strSQL <> "" Then
                G_objService.DB_ExecSelectSQL(strSQL, False)
            End If

            strTmp = ""
            For intLoop = 1 To G_objService.SB_SeperateGetCount(strFeeIDs, ",")
                strTmp = strTmp & " Or OrderFeeID=" & Val(G_objService.SB_SeperateGetItem(strFeeIDs, intLoop, ","))
            Next
            If strTmp <> "" Then
                ' Drops the leading " Or " (four characters), so " Or OrderFeeID=5 Or
                ' OrderFeeID=7" becomes "And (OrderFeeID=5 Or OrderFeeID=7)" for the fee select.
                strTmp = "And (" & Right(strTmp, Len(strTmp) - 4) & ")"
            End If
            AddOBLFeeToInvoFee(objInvo.InvoiceID, strTmp, strOBLFeeNote)
            objInvo.CheckAccountTotalFee(objInvo.InvoiceID)
            AddOrderFee = True
        End If
    End Function

    ''' <summary>
    ''' Creates a new invoice from order fees. The first fee supplies the note, header fields and
    ''' bill data, and after a successful save all listed fees are linked and copied through
    ''' AddOrderFee. The result is the save result alone.
    ''' </summary>
    Public Function MakeFeeToInvoice(ByVal strFeeIDs As String) As Boolean
        Dim rsTmp As ADODB.Recordset
        Dim intOBLID As Integer, bIsSuccessful As Boolean
        If strFeeIDs = "" Then MakeFeeToInvoice = False : Exit Function
        If objInvo.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SysObjNoneLoad Then
            strErrorMsg = "当前状态错误,必须为初始！" : MakeFeeToInvoice = False : Exit Function
        End If

        objInvo.InvoiceNote = GetFeeNote(G_objService.SB_SeperateGetItem(strFeeIDs, 1, ","))
        LoadFromFee(G_objService.SB_SeperateGetItem(strFeeIDs, 1, ","))
        objInvo.MakingDate = Now : objInvo.MakingPersonNo = G_objService.LG_GetParaStr(101)
        ' The order bill and house bill of the first fee drive CombineOBL with bSigle True; a bill
        ' ID of 0 or less skips that step.
        rsTmp = G_objService.DB_ExecSelectSQL("Select OrderBillID,HBillID from SvcOrderFee Where OrderFeeID=" & CInt(G_objService.SB_SeperateGetItem(strFeeIDs, 1, ",")), False)
        If rsTmp.EOF = False Then
            intOBLID = G_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value)
            If intOBLID > 0 Then CombineOBL(intOBLID, G_objService.SB_MyVal(rsTmp.Fields("HBillID").Value), True)
            rsTmp.Close()
        End If
        bIsSuccessful = False
        ' The status check above ensures SaveToDB takes its new-invoice branch here.
        bIsSuccessful = SaveToDB()
        If bIsSuccessful = True Then
            AddOrderFee(True, strFeeIDs, False)
        End If
        MakeFeeToInvoice = bIsSuccessful
    End Function

    ''' <summary>
    ''' Copies header fields from one order fee. The fee object number fills both AccountObjectNo
    ''' and TitleObjectNo, and ObjectName is looked up from the customer table by that number. If
    ''' the fee does not load, the invoice is left unchanged.
    ''' </summary>
    Private Sub LoadFromFee(ByVal lFeeID As Integer)
        Dim objFee As New SvcOrderFee
        objFee.SetService(G_objService)
        If objFee.LoadFromDB(lFeeID) = True Then
            With objInvo
                .AccountObjectNo = objFee.FeeObjectNo : .AccountType = objFee.AccountType : .CurrencyType = objFee.CurrencyType
                .ObjectName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MaintCustomer, objFee.FeeObjectNo)
                .DepartmentNo = objFee.DepartmentNo : .TitleObjectNo = objFee.FeeObjectNo : .OrderBillID = objFee.OrderBillID
                .HBillID = objFee.HBillID
            End With
        End If
    End Sub

    ''' <summary>
    ''' Deletes all lines of the current invoice and rebuilds them from every SvcOrderFee row still
    ''' pointing at it, in order-bill order. With no such fees the invoice is left with no lines and
    ''' True is returned.
    ''' </summary>
    Public Function ReMakeInvoFee() As Boolean
        Dim rsTmp As ADODB.Recordset, strFeeIDs As String
        If objInvo.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNoneLoad Then
            strErrorMsg = "当前状态错误,不能为初始！" : ReMakeInvoFee = False : Exit Function
        End If
        Dim strSQL As String = "Delete SvcInvoiceFee Where InvoiceID=" & objInvo.InvoiceID
        G_objService.DB_ExecSelectSQL(strSQL, False)
        strSQL = "Select OrderFeeID From SvcOrderFee Where InvoiceID=" & objInvo.InvoiceID & " Order By OrderBillID"
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        strFeeIDs = ""
        While rsTmp.EOF = False
            strFeeIDs = strFeeIDs & " Or OrderFeeID=" & rsTmp.Fields(0).Value
            rsTmp.MoveNext()
        End While
        rsTmp.Close()
        If strFeeIDs <> "" Then
            ' The same four-character trim as in AddOrderFee turns the OR chain into an "And
            ' (...)" filter.
            strFeeIDs = "And (" & Right(strFeeIDs, Len(strFeeIDs) - 4) & ")"
            AddOBLFeeToInvoFee(objInvo.InvoiceID, strFeeIDs, "")
            objInvo.CheckAccountTotalFee(objInvo.InvoiceID)
        End If
        ReMakeInvoFee = True
    End Function

    ''' <summary>
    ''' Rebuilds the lines of an invoice from the accounts whose SvcAccount.InvoID points at it. It
    ''' deletes the invoice's lines and SvcInvoAcc rows, then regenerates both with
    ''' GetComibineAccSQL, putting in the real InvoiceID the same way CombineAccount does.
    ''' </summary>
    Public Function ReMakeAccFee() As Boolean
        Dim strSQL As String, rsTmp As ADODB.Recordset, strAccIDs As String = ""

        If objInvo.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNoneLoad Then
            strErrorMsg = "当前状态错误,不能为初始！" : ReMakeAccFee = False : Exit Function
        End If
        strSQL = "Delete SvcInvoiceFee Where InvoiceID=" & objInvo.InvoiceID
        G_objService.DB_ExecSelectSQL(strSQL, False)
        Dim cmdDel As New ADODB.Command
        ' The link delete uses an ADO command on G_objService's connection, with the invoice ID
        ' bound as an integer parameter.
        cmdDel.ActiveConnection = G_objService.DBConnection
        cmdDel.CommandText = "Delete SvcInvoAcc Where InvoiceID=?"
        cmdDel.Parameters.Append(cmdDel.CreateParameter("@InvoiceID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objInvo.InvoiceID))
        cmdDel.Execute()
        strSQL = "Select AccountID From SvcAccount Where InvoID=" & objInvo.InvoiceID
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        While rsTmp.EOF = False
            strAccIDs = strAccIDs & rsTmp.Fields("AccountID").Value.ToString & ","
            rsTmp.MoveNext()
        End While
        rsTmp.Close()
        If strAccIDs.Length > 0 Then
            ' Trims the trailing comma, so "12,15," becomes "12,15" before it is split again.
            strAccIDs = Left(strAccIDs, Len(strAccIDs) - 1)
            strSQL = GetComibineAccSQL(strAccIDs)
            strSQL = Replace(strSQL, "(-100", "(" & objInvo.InvoiceID)
            G_objService.DB_ExecUpdateSQL(strSQL, True)
            objInvo.CheckAccountTotalFee(objInvo.InvoiceID)
        End If
        ReMakeAccFee = True
    End Function

    ''' <summary>
    ''' Returns a batch without running it. The batch holds one SvcInvoAcc insert per account and
    ''' the invoice lines for each positive account ID, all built with InvoiceID -100. Callers
    ''' replace the text "(-100" with "(" plus the real ID before executing it.
    ''' </summary>
    Private Function GetComibineAccSQL(ByVal strAccIDs As String) As String
        Dim intLoop As Integer, intAccID As Integer
        Dim objInvoiceFee As New SvcInvoiceFee, objInvoAcc As New SvcInvoAcc
        Dim strSQL As String, strFeeNote As String = "", strAttach As String
        Dim bIsSingle As Boolean
        Dim strTemp As String = ""

        objInvoiceFee.SetService(G_objService)
        objInvoAcc.SetService(G_objService)
        For intLoop = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
            intAccID = Val(G_objService.SB_SeperateGetItem(strAccIDs, intLoop, ","))
            With objInvoAcc
                .ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNoneLoad
                .AccountID = intAccID : .InvoiceID = -100
            End With
            strTemp = strTemp & objInvoAcc.GetInsertSQL & vbNewLine
            If intAccID > 0 Then
                strAttach = " And (AccountID=" & intAccID & ")"
                ' strFeeNote stays empty here, so every line built through this path gets an empty
                ' FeeNote.
                strTemp = strTemp & GetCombineFeeSQL(-100, strAttach, strFeeNote) & vbNewLine
            End If
        Next

        Return strTemp
    End Function

    ''' <summary>
    ''' Works like AddOBLFeeToInvoFee but returns the insert batch instead of running it. It also
    ''' joins SvcOrderBill, so each line's BLCode comes from OrderBillCode.
    ''' </summary>
    Private Function GetCombineFeeSQL(ByVal lInvoID As Integer, ByVal strAttach As String, Optional ByVal strFeeNote As String = "") As String
        Dim objInvoiceFee As New SvcInvoiceFee, rsTmp As New ADODB.Recordset
        Dim strSQL As String = "", strFeeCode As String, lOrderbillID As Integer

        objInvoiceFee.SetService(G_objService)
        Dim strSelSQL As String = G_objService.SB_AddSQLString("Select SvcOrderFee.*,SvcOrderBill.OrderBillCode from SvcOrderFee,SvcOrderBill Where SvcOrderFee.OrderBillID=SvcOrderBill.OrderBillID", strAttach) & " Order By SvcOrderFee.OrderBillID"
        rsTmp = G_objService.DB_ExecSelectSQL(strSelSQL, False)
        lOrderbillID = -1
        While rsTmp.EOF = False
            objInvoiceFee.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNoneLoad
            objInvoiceFee.ClearData(False)
            objInvoiceFee.InvoiceID = lInvoID
            objInvoiceFee.FeeTypeNo = G_objService.SB_MyTrim(rsTmp.Fields("FeeTypeNo").Value)
            objInvoiceFee.Unit = G_objService.SB_MyVal(rsTmp.Fields("Unit").Value)
            objInvoiceFee.UnitPrice = G_objService.SB_MyVal(rsTmp.Fields("UnitPrice").Value)
            objInvoiceFee.FeeAmount = G_objService.SB_MyVal(rsTmp.Fields("FeeAmount").Value)
            objInvoiceFee.CreditDebitType = G_objService.SB_MyVal(rsTmp.Fields("CreditDebitType").Value)
            objInvoiceFee.FeeNote = G_objService.SB_MyTrim(rsTmp.Fields("FeeNote").Value)
            objInvoiceFee.PrintAmount = G_objService.SB_MyVal(rsTmp.Fields("PrintAmount").Value)
            objInvoiceFee.MakingDate = Today : objInvoiceFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objInvoiceFee.TaxAmount = G_objService.SB_MyVal(rsTmp.Fields("TaxAmount").Value)
            objInvoiceFee.PrintFeeName = G_objService.SB_MyTrim(rsTmp.Fields("PrintFeeName").Value)
            objInvoiceFee.BLCode = G_objService.SB_MyTrim(rsTmp.Fields("OrderBillCode").Value)
            If lOrderbillID <> rsTmp.Fields("OrderBillID").Value Then
                lOrderbillID = rsTmp.Fields("OrderBillID").Value
            End If
            ' The row's own FeeNote, set a few lines above, is overwritten by the passed note,
            ' capped at 255 characters.
            objInvoiceFee.FeeNote = Left(strFeeNote, 255)
            strSQL = strSQL + objInvoiceFee.GetInsertSQL & vbNewLine
            rsTmp.MoveNext()
        End While
        rsTmp.Close()
        Return strSQL
    End Function

End Class
