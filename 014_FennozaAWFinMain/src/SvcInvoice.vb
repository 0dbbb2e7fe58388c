' Links fee accounts to invoice records, keeps invoice totals and printed fee lines in step with
' those links, and moves invoices through their apply, print, void, receive, transfer, review and
' reversal states. The usual path is: a method loads the target invoice into Me with the inherited
' LoadFromDB, checks its status flags, and changes SvcAccount or SvcOrderFee links, either through
' record objects or through SQL sent by G_objService. It then calls RecalculateInvoice and
' InvoiceAccToInvoiceFee, or its New variant, to rebuild totals and SvcInvoiceFee rows. Those
' helpers reload Me from the database, so any change to Me must be saved before they run. A failed
' step usually returns False or 0 and leaves text in strErrorMsg, and comma-separated ID lists are
' usually cleaned by FormatIDList before they go into SQL.
Imports ADODB
Imports Fennoza.CalvoBex
Imports Fennoza.LanleTec
''' <summary>
''' Each instance is itself an invoice record. Its inherited fields hold whichever invoice was last
''' loaded or cleared, so calling one method after another on the same instance replaces that state
''' rather than combining it.
''' </summary>
Public Class SvcInvoice
    Inherits LanleTec.SvcInvoice
    ''' <summary>
    ''' Error text for the last failed step. Most paths overwrite it, but MakeAddFee and
    ''' ChkFeeToInvo append to it, and successful paths do not clear it, so it can still hold an
    ''' older message after a True return.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Declared without Overrides, so it hides the base class property of the same name. Methods
    ''' that need the base class's own message after a failed LoadFromDB or SaveToDB read
    ''' MyBase.ErrorMessage instead.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' 暂不使用
    ''' </summary>
    <Obsolete("use AddAccItemToInvoice")>
    Public Function MakeAddAcc(ByVal lMyInoviceID As Integer, ByVal strAccIDs As String) As Boolean
        ' Links the listed accounts to an existing invoice by adding SvcInvoAcc rows and then
        ' setting SvcAccount.InvoID. The separate oInvo instance is used only to confirm that the
        ' invoice exists. Once the invoice loads and at least one positive ID is given, True is
        ' returned; the SvcInvoAcc saves and the update count do not change the result.
        Dim oInvo As Fennoza.AWFinMain.SvcInvoice
        Dim oInvoAcc As LanleTec.SvcInvoAcc
        Dim lRet As Integer
        Dim i As Integer
        Dim objRs As ADODB.Recordset
        Dim strSQL As String
        Dim strAccWhere As String
        Dim strUpSQL As String
        Dim lAccID As Integer
        Dim rcdCount As Integer

        oInvo = New Fennoza.AWFinMain.SvcInvoice
        oInvo.SetService(Me.G_objService)
        oInvoAcc = New LanleTec.SvcInvoAcc
        oInvoAcc.SetService(Me.G_objService)
        lRet = oInvo.LoadFromDB(lMyInoviceID)
        If lRet Then
            strAccWhere = ""
            ' Each item that SB_MyVal turns into a positive number adds an OR term, and every
            ' other item is skipped. For "5,0,7" the loop yields " Or SvcAccount.AccountID=5 Or
            ' SvcAccount.AccountID=7".
            For i = 1 To Me.G_objService.SB_SeperateGetCount(strAccIDs, ",")
                lAccID = Me.G_objService.SB_MyVal(Me.G_objService.SB_SeperateGetItem(strAccIDs, i, ","))
                lRet = lAccID > 0
                If lRet Then
                    strAccWhere = strAccWhere & " Or SvcAccount.AccountID=" & lAccID
                End If
            Next

            lRet = strAccWhere.Length > 0
            If lRet Then
                ' Right drops the first three characters, the leading " Or". The example then
                ' becomes " And ( SvcAccount.AccountID=5 Or SvcAccount.AccountID=7)", ready to
                ' follow another condition.
                strAccWhere = " And (" & Right(strAccWhere, strAccWhere.Length - 3) & ")"
            End If

            lRet = strAccWhere.Length = 0
            If lRet Then
                strErrorMsg = "不可没有AccountID值!"
                Return False
            End If
            strUpSQL = ""
            strSQL = "Select AccountID,AccountObjectNo,CreditDebitType,AccountType,CurrencyType,TotalFeeAmount,InvoID,AccExchRate,TotalFeeAmount,CheckAmount From SvcAccount Where " _
             & "isnull(InvoID,-1)<1 " & strAccWhere
            objRs = New ADODB.Recordset
            Me.G_objService.DB_GetRecordSet(objRs, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
            If Not objRs.EOF Then
                objRs.MoveFirst()
            End If
            lRet = False
            Do While Not objRs.EOF
                ' The one SvcInvoAcc object is reused. ClearData and the status reset before each
                ' row keep the previous account's values out of the next save.
                oInvoAcc.ClearData(False)
                oInvoAcc.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
                oInvoAcc.AccountID = Me.G_objService.SB_MyVal(objRs.Fields("AccountID").Value)
                oInvoAcc.InvoiceID = lMyInoviceID
                lRet = oInvoAcc.SaveToDB
                objRs.MoveNext()
            Loop
            objRs.Close()


            ' Uses the same filter as the select, so the accounts stamped with the invoice ID are
            ' the ones that were just given link rows.
            strUpSQL = "Update SvcAccount Set InvoID=" & lMyInoviceID & " Where " _
             & "isnull(InvoID,-1)<1 " & strAccWhere

            rcdCount = Me.G_objService.DB_ExecUpdateSQL(strUpSQL, False)
            Return True
        Else
            strErrorMsg = "未找到符合条件的账单!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' 暂不使用
    ''' </summary>
    <Obsolete("use AddAccItemToInvoice")>
    Public Function MakeAddFee(ByVal lMyInoviceID As Integer, ByVal strFeeIDs As String) As Boolean
        ' Turns order-fee IDs into account IDs and hands them to MakeAddAcc. A fee with no account
        ' but with an order bill first gets one from SvcOrderFee.MakeFeeToAcc. Rows that already
        ' have an invoice, or that lack an order bill, are reported in strErrorMsg and skipped,
        ' and the result is False when no usable account remains.
        Dim oInvoFee As Fennoza.AWFinMain.SvcOrderFee
        Dim oInvo As Fennoza.AWFinMain.SvcInvoice
        Dim obj As System.Data.DataTable

        Dim lRet As Integer
        Dim objRs As ADODB.Recordset
        Dim i As Integer

        Dim lAccID As Integer
        Dim strAccIDs As String
        Dim strSQL As String, strFeeWhere As String, strUpSQL As String
        Dim lFeeID As Integer
        Dim objRcd As System.Data.DataRow

        oInvoFee = New Fennoza.AWFinMain.SvcOrderFee
        oInvoFee.SetService(Me.G_objService)
        oInvo = New Fennoza.AWFinMain.SvcInvoice
        oInvo.SetService(Me.G_objService)

        ' The in-memory table holds one row per matched fee, so the account, order bill and
        ' current invoice can be tested together after the recordset is closed.
        obj = New System.Data.DataTable
        obj.Columns.Add("OrderFeeID", Type.GetType("System.Int32"))
        obj.Columns.Add("AccountID", Type.GetType("System.Int32"))
        obj.Columns.Add("OrderBillID", Type.GetType("System.Int32"))
        obj.Columns.Add("InvoiceID", Type.GetType("System.Int32"))

        lRet = oInvo.LoadFromDB(lMyInoviceID)
        If lRet Then
            strFeeWhere = ""
            For i = 1 To Me.G_objService.SB_SeperateGetCount(strFeeIDs, ",")
                lFeeID = Me.G_objService.SB_MyVal(Me.G_objService.SB_SeperateGetItem(strFeeIDs, i, ","))
                lRet = lFeeID > 0
                If lRet Then
                    ' Builds the OR list the same way as MakeAddAcc, keyed on OrderFeeID. "3,0,9"
                    ' becomes " And ( SvcOrderFee.OrderFeeID=3 Or SvcOrderFee.OrderFeeID=9)" after
                    ' the trim that follows.
                    strFeeWhere = strFeeWhere & " Or SvcOrderFee.OrderFeeID=" & lFeeID
                End If
            Next

            lRet = strFeeWhere.Length > 0
            If lRet Then
                strFeeWhere = " And (" & Right(strFeeWhere, strFeeWhere.Length - 3) & ")"
            End If

            lRet = strFeeWhere.Length = 0
            If lRet Then
                strErrorMsg = "不可没有FeeID值!"
                Return False
            End If
            strUpSQL = ""
            ' The left join keeps fees that have no account yet. For those fees the account and
            ' invoice columns come back null and are turned into numbers by SB_MyVal.
            strSQL = "Select SvcOrderFee.OrderFeeID,SvcOrderFee.AccountID,SvcAccount.InvoID,SvcOrderFee.OrderBillID From SvcOrderFee Left Join SvcAccount On SvcOrderFee.AccountID=SvcAccount.AccountID Where 1=1 " & strFeeWhere
            objRs = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
            Do While Not objRs.EOF
                objRcd = obj.NewRow
                objRcd.Item("OrderFeeID") = Me.G_objService.SB_MyVal(objRs.Fields("OrderFeeID").Value)
                objRcd.Item("AccountID") = Me.G_objService.SB_MyVal(objRs.Fields("AccountID").Value)
                objRcd.Item("OrderBillID") = Me.G_objService.SB_MyVal(objRs.Fields("OrderBillID").Value)
                objRcd.Item("InvoiceID") = Me.G_objService.SB_MyVal(objRs.Fields("InvoID").Value)
                ' Only a fee with no account (ID below 1) that belongs to an order bill is
                ' converted. When MakeFeeToAcc gives no positive ID, the row keeps its old account
                ' value and is reported below.
                If objRcd.Item("AccountID") < 1 Then
                    If objRcd.Item("OrderBillID") > 0 Then
                        lAccID = CInt(oInvoFee.MakeFeeToAcc(objRs.Fields("OrderFeeID").Value))
                        If lAccID > 0 Then
                            objRcd.Item("AccountID") = lAccID
                        End If
                    End If
                End If
                obj.Rows.Add(objRcd)
                objRs.MoveNext()
            Loop
            objRs.Close()
            lRet = 0
            strAccIDs = ""
            For i = 0 To obj.Rows.Count - 1
                ' A row is used only when it has an account and no invoice. The number in the
                ' messages is the zero-based row position in obj, not the fee ID, so the first fee
                ' is reported as row 0.
                If obj.Rows(i).Item("AccountID") > 0 And obj.Rows(i).Item("InvoiceID") < 1 Then
                    strAccIDs = strAccIDs & obj.Rows(i).Item("AccountID") & ","
                    lRet = lRet + 1
                Else
                    If obj.Rows(i).Item("InvoiceID") > 0 Then
                        strErrorMsg = strErrorMsg & "第" & i & "行已生成过发票!<BR>"
                    End If
                    If obj.Rows(i).Item("OrderBillID") < 1 Then
                        strErrorMsg = strErrorMsg & "第" & i & "没有对应托单!<BR>"
                    End If
                End If
            Next
            If strAccIDs.Length > 0 Then
                ' Drops the trailing comma, so "12,15," becomes "12,15" before the call.
                ' MakeAddAcc then checks the invoice again, and also the InvoID of each account.
                strAccIDs = Left(strAccIDs, strAccIDs.Length - 1)
                Return Me.MakeAddAcc(lMyInoviceID, strAccIDs)
            Else
                Return False
            End If

        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Adds one confirmed account to an invoice. The invoice must load, and none of its apply,
    ''' print, void, receive, transfer or first-review flags may be 1. The account must be
    ''' confirmed, match the invoice currency, match its direction for invoice types 0 and 1, and
    ''' have no invoice. All checks run before any write, so a refusal changes nothing; after
    ''' linking, header fields are filled from the cargo bill, totals are recalculated and, except
    ''' for type 2, the printed lines are rebuilt.
    ''' </summary>
    Public Function AddAccItemToInvoice(ByVal lMyInvoiceID As Integer, ByVal lMyAccountID As Integer) As Boolean
        Dim oAccount As LanleTec.SvcAccount
        Dim oCargoBill As DorneZo.SvcCBPartBill, lRet As Integer
        oCargoBill = New DorneZo.SvcCBPartBill

        oAccount = New LanleTec.SvcAccount
        oCargoBill.SetService(Me.G_objService)
        oAccount.SetService(Me.G_objService)

        Dim oFinMAccount As Fennoza.AWFinMain.SvcAccount
        lRet = Me.LoadFromDB(lMyInvoiceID)
        If Not lRet Then
            strErrorMsg = "发票数据加载失败！"
            Return False
        End If

        If Me.ApplyFlag = 1 Then
            strErrorMsg = "发票已提交申请,当前阶段不能添加明细！"
            Return False
        End If
        If Me.PrintFlag = 1 Then
            strErrorMsg = "发票已打印,当前阶段不能添加明细！"
            Return False
        End If
        If Me.DeleteFlag = 1 Then
            strErrorMsg = "发票已作废,当前阶段不能添加明细！"
            Return False
        End If
        If Me.ReceiveFlag = 1 Then
            strErrorMsg = "发票已签收,当前阶段不能添加明细！"
            Return False
        End If
        If Me.TransFlag = 1 Then
            strErrorMsg = "发票已传输,当前阶段不能添加明细！"
            Return False
        End If
        If Me.FirstSHFlag = 1 Then
            strErrorMsg = "发票已审核,当前阶段不能添加明细！"
            Return False
        End If

        oFinMAccount = New Fennoza.AWFinMain.SvcAccount
        oFinMAccount.SetService(Me.G_objService)
        lRet = oFinMAccount.LoadFromDB(lMyAccountID)
        If Not lRet Then
            strErrorMsg = "费用数据加载失败！"
            Return False
        End If

        If oFinMAccount.ConfirmFlag = 0 Then
            strErrorMsg = "未确认费用，不能新增费用明细"
            Return False
        End If

        ' Direction must match only for invoice types 0 and 1. Other types may mix directions, and
        ' RecalculateInvoice then subtracts the accounts whose direction is opposite.
        If (Me.InvoiceType = 0 Or Me.InvoiceType = 1) Then
            If Me.CreditDebitType <> oFinMAccount.CreditDebitType Then
                strErrorMsg = "国内发票收付方向需和发票收付方向一致！"
                Return False
            End If
        End If

        If Me.CurrencyType <> oFinMAccount.CurrencyType Then
            strErrorMsg = "同一张发票只能添加相同的币种的费用！"
            Return False
        End If

        If oFinMAccount.InvoID > 0 Then
            strErrorMsg = "当前费用已经添加到发票中,不能够重复添加！"
            Return False
        End If

        Dim strSQL As String, objRs As ADODB.Recordset
        strSQL = "select InvoiceID from svcorderfee where accountid=" & lMyAccountID
        objRs = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        ' For InnerType 170 the link is kept on svcorderfee.InvoiceID rather than on
        ' SvcAccount.InvoID, and a fee that already holds a positive InvoiceID is refused. When
        ' the account has no svcorderfee row, no link is written on this path.
        If Not objRs.EOF And Me.InnerType = 170 Then
            If Val(objRs.Fields("InvoiceID").Value) > 0 Then
                strErrorMsg = "当前费用已经添加到收据中,不能够重复添加！"
                Return False
            End If

            strSQL = "Update svcorderfee set InvoiceID=" & lMyInvoiceID & " where accountID =" & lMyAccountID
            lRet = Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
            If lRet = False Then
                strErrorMsg = "收据添加费用失败！"
                Return False
            End If

        End If

        ' Other invoice types link through SvcAccount.InvoID, which is the column
        ' RecalculateInvoice and InvoiceAccToInvoiceFee read for those types.
        If Me.InnerType <> 170 Then
            oFinMAccount.InvoID = lMyInvoiceID
            lRet = oFinMAccount.SaveToDB()
            If Not lRet Then
                strErrorMsg = "费用数据保存失败！"
                Return False
            End If
        End If

        ' The account is saved again on every path. This includes InnerType 170, where the object
        ' was loaded but not changed.
        lRet = oFinMAccount.SaveToDB
        If Not lRet Then
            strErrorMsg = "费用数据保存失败！"
            Return False
        End If

        ' Saved at once because RecalculateInvoice below reloads Me from the database, and an
        ' unsaved HBillID would be lost at that point.
        If Me.HBillID <= 0 Then
            Me.HBillID = oFinMAccount.HBillID
            Me.SaveToDB()
        End If


        '如果发票JOBNO为空，则找第一条SVCACCUONT中的FEE中的JOBNO
        If oAccount.LoadFromDB(lMyAccountID) = True Then
            If oCargoBill.LoadFromDB(oAccount.HBillID) = True Then
                If Me.JOBNO = "" Then
                    Me.VessleName = oCargoBill.Obj_OrderBill.VessleName
                    Me.Voyage = oCargoBill.Obj_OrderBill.Voyage
                    Me.VoyageDate = oCargoBill.Obj_OrderBill.ShippingDate
                    Me.DRCode = oCargoBill.Obj_OrderBill.DRCode
                    Me.LoadingPortName = oCargoBill.Obj_Port.LoadingPortName
                    Me.DeliveryPortName = oCargoBill.Obj_Port.DeliveryPortName
                    Me.JOBNO = oCargoBill.Obj_HBill.MasterCode
                    Me.InvoSales = oCargoBill.Obj_HBill.HBLSalesNo
                    Me.InvoHBLCode = oCargoBill.Obj_HBill.BLCode

                    Me.SaveToDB()
                End If

            End If
        End If
        ' Recalculation reloads Me and rewrites the three totals from every linked account, not
        ' only the one added here. If it fails, the link stays in place and False is returned with
        ' the message from that call.
        lRet = Me.RecalculateInvoice(lMyInvoiceID)
        If Not lRet Then
            Return False
        End If

        ' Type 2 invoices keep their printed fee lines as they are. Other types have those lines
        ' deleted and rebuilt from the linked accounts.
        If Me.InvoiceType <> 2 Then
            lRet = Me.InvoiceAccToInvoiceFee(lMyInvoiceID)
            If Not lRet Then
                Return False
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Runs the same checks, linking and header filling as AddAccItemToInvoice, with two
    ''' differences. The account is saved only on the path that is not InnerType 170, and the
    ''' printed lines are rebuilt by InvoiceAccToInvoiceFeeNew, which groups accounts into fewer
    ''' lines instead of writing one line per account.
    ''' </summary>
    Public Function AddAccItemToInvoiceNew(ByVal lMyInvoiceID As Integer, ByVal lMyAccountID As Integer) As Boolean
        Dim oAccount As LanleTec.SvcAccount

        Dim oCargoBill As DorneZo.SvcCBPartBill, lRet As Integer
        oCargoBill = New DorneZo.SvcCBPartBill

        oAccount = New LanleTec.SvcAccount
        oCargoBill.SetService(Me.G_objService)
        oAccount.SetService(Me.G_objService)

        Dim oFinMAccount As Fennoza.AWFinMain.SvcAccount
        lRet = Me.LoadFromDB(lMyInvoiceID)
        If Not lRet Then
            strErrorMsg = "发票数据加载失败！"
            Return False
        End If

        If Me.ApplyFlag = 1 Then
            strErrorMsg = "发票已提交申请,当前阶段不能添加明细！"
            Return False
        End If
        If Me.PrintFlag = 1 Then
            strErrorMsg = "发票已打印,当前阶段不能添加明细！"
            Return False
        End If
        If Me.DeleteFlag = 1 Then
            strErrorMsg = "发票已作废,当前阶段不能添加明细！"
            Return False
        End If
        If Me.ReceiveFlag = 1 Then
            strErrorMsg = "发票已签收,当前阶段不能添加明细！"
            Return False
        End If
        If Me.TransFlag = 1 Then
            strErrorMsg = "发票已传输,当前阶段不能添加明细！"
            Return False
        End If
        If Me.FirstSHFlag = 1 Then
            strErrorMsg = "发票已审核,当前阶段不能添加明细！"
            Return False
        End If

        oFinMAccount = New Fennoza.AWFinMain.SvcAccount
        oFinMAccount.SetService(Me.G_objService)
        lRet = oFinMAccount.LoadFromDB(lMyAccountID)
        If Not lRet Then
            strErrorMsg = "费用数据加载失败！"
            Return False
        End If

        If oFinMAccount.ConfirmFlag = 0 Then
            strErrorMsg = "未确认费用，不能新增费用明细"
            Return False
        End If

        If (Me.InvoiceType = 0 Or Me.InvoiceType = 1) Then
            If Me.CreditDebitType <> oFinMAccount.CreditDebitType Then
                strErrorMsg = "国内发票收付方向需和发票收付方向一致！"
                Return False
            End If
        End If

        If Me.CurrencyType <> oFinMAccount.CurrencyType Then
            strErrorMsg = "同一张发票只能添加相同的币种的费用！"
            Return False
        End If

        If oFinMAccount.InvoID > 0 Then
            strErrorMsg = "当前费用已经添加到发票中,不能够重复添加！"
            Return False
        End If

        Dim strSQL As String, objRs As ADODB.Recordset
        strSQL = "select InvoiceID from svcorderfee where accountid=" & lMyAccountID
        objRs = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not objRs.EOF And Me.InnerType = 170 Then
            If Val(objRs.Fields("InvoiceID").Value) > 0 Then
                strErrorMsg = "当前费用已经添加到收据中,不能够重复添加！"
                Return False
            End If

            strSQL = "Update svcorderfee set InvoiceID=" & lMyInvoiceID & " where accountID =" & lMyAccountID
            lRet = Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
            If lRet = False Then
                strErrorMsg = "收据添加费用失败！"
                Return False
            End If

        End If

        If Me.InnerType <> 170 Then
            oFinMAccount.InvoID = lMyInvoiceID
            lRet = oFinMAccount.SaveToDB()
            If Not lRet Then
                strErrorMsg = "费用数据保存失败！"
                Return False
            End If
        End If

        If Me.HBillID <= 0 Then
            Me.HBillID = oFinMAccount.HBillID
            Me.SaveToDB()
        End If


        '如果发票JOBNO为空，则找第一条SVCACCUONT中的FEE中的JOBNO
        If oAccount.LoadFromDB(lMyAccountID) = True Then
            If oCargoBill.LoadFromDB(oAccount.HBillID) = True Then
                If Me.JOBNO = "" Then
                    Me.VessleName = oCargoBill.Obj_OrderBill.VessleName
                    Me.Voyage = oCargoBill.Obj_OrderBill.Voyage
                    Me.VoyageDate = oCargoBill.Obj_OrderBill.ShippingDate
                    Me.DRCode = oCargoBill.Obj_OrderBill.DRCode
                    Me.LoadingPortName = oCargoBill.Obj_Port.LoadingPortName
                    Me.DeliveryPortName = oCargoBill.Obj_Port.DeliveryPortName
                    Me.JOBNO = oCargoBill.Obj_HBill.MasterCode
                    Me.InvoSales = oCargoBill.Obj_HBill.HBLSalesNo
                    Me.InvoHBLCode = oCargoBill.Obj_HBill.BLCode

                    Me.SaveToDB()
                End If

            End If
        End If
        lRet = Me.RecalculateInvoice(lMyInvoiceID)
        If Not lRet Then
            Return False
        End If

        If Me.InvoiceType <> 2 Then
            ' InvoiceAccToInvoiceFeeNew reads links only from SvcAccount.InvoID, so it does not
            ' see the svcorderfee link written above for InnerType 170.
            lRet = Me.InvoiceAccToInvoiceFeeNew(lMyInvoiceID)
            If Not lRet Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Creates a new applied invoice for the given fees and links them. ChkFeeToInvo runs first
    ''' with account type 0, currency 0 and rate 1; if it refuses, 0 is returned and nothing is
    ''' written. Otherwise the return value is the InvoiceID held after saving, whether or not
    ''' MakInvoice then succeeds.
    ''' </summary>
    Public Function ManyAccountInInvoice(ByVal strKeyIDs As String, ByVal straccountobj As String, ByVal strinvobj As String, ByVal lInvoModeFlag As Integer, ByVal cTax As Decimal) As Integer

        Dim lRet As Integer, CreditDebitType As Integer, strOKMsg As String
        strOKMsg = ""
        lRet = 0
        CreditDebitType = 1

        Dim lReturn As Integer

        lReturn = Me.ChkFeeToInvo(strKeyIDs, 0, 0, 1)
        If lReturn = False Then
            Return 0
        End If
        ' ClearData resets Me, so nothing from a previously loaded invoice carries into the new
        ' record.
        Me.ClearData(False)
        Me.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
        ' TaxRate is set to 1000 here and then replaced by cTax below, so the value written is
        ' cTax.
        Me.TaxRate = 1000
        Me.InvoiceCode = FlowNo()
        Me.CreditDebitType = CreditDebitType
        Me.InvoiceType = 0
        Me.AccountObjectNo = straccountobj
        Me.OverObject = strinvobj
        ' GetMTObjectName supplies the display name: the object's customcode when it has one,
        ' otherwise its ObjectNameC.
        Me.ObjectName = GetMTObjectName(strinvobj)
        ' Parameter 100 supplies the department number and parameter 101 the acting person number,
        ' as in the other methods of this class.
        Me.DepartmentNo = G_objService.LG_GetParaStr(100)
        Me.MakingPersonNo = G_objService.LG_GetParaStr(101)
        Me.MakingDate = Now()
        Me.LatestDate = Now()
        Me.LatestPersonNo = G_objService.LG_GetParaStr(101)
        Me.ApplyFlag = 1
        Me.ApplyDate = Now()
        Me.ApplyPersonNo = G_objService.LG_GetParaStr(101)
        Me.TaxRate = cTax
        lReturn = Me.SaveToDB()

        If lReturn = True Then
            ' The invoice is saved first so that it has an InvoiceID for MakInvoice to stamp on
            ' the accounts. CreditDebitType is passed as MakInvoice's third argument.
            lReturn = Me.MakInvoice(strKeyIDs, Me.InvoiceID, CreditDebitType)
        End If
        Return Me.InvoiceID
    End Function


    ''' <summary>
    ''' Creates one invoice header for each house bill in strHBLIDs that still has qualifying
    ''' accounts, copying vessel, voyage, ports, sales and bill code from that house bill. No
    ''' account is linked here. The code of each saved invoice is appended to strOKMsg.
    ''' </summary>
    Public Sub KPByJob(ByVal strHBLIDs As String, ByVal OverObjNo As String, ByVal lCurrencyType As Integer, ByVal cExchRate As Decimal, _
    ByVal lFeeNameType As Integer, ByVal InvoModeFlag As Integer, ByVal cTax As Decimal, ByRef strOKMsg As String)
        Dim lRet As Integer, CreditDebitType As Integer
        Dim sqlstr As String, dt As DataTable
        Dim iRow As Integer


        CreditDebitType = 1
        sqlstr = ""
        sqlstr = "select SvcHBill.HBillID,SvcHBill.MasterCode,SvcAccount.CreditDebitType"
        sqlstr = sqlstr & " ,isnull(sum(TotalFeeAmount),0) as SumTotalFe "
        sqlstr = sqlstr & " ,SvcOrderBill.VessleName,SvcOrderBill.Voyage,SvcOrderBill.ShippingDate"
        sqlstr = sqlstr & " ,SvcOrderBill.DRCode,SvcHBill.HBLSalesNo,SvcHBill.BLCode"
        sqlstr = sqlstr & " ,SvcOrderPort.LoadingPortName,SvcOrderPort.DeliveryPortName"
        sqlstr = sqlstr & " from SvcAccount "
        sqlstr = sqlstr & " inner join SvcHBill on  SvcAccount.HBillID =SvcHBill.HBillID "
        sqlstr = sqlstr & " inner join SvcOrderBill on SvcOrderBill.OrderBillID =SvcHBill.OrderBillID"
        sqlstr = sqlstr & " inner join SvcOrderPort on SvcHBill.OrderPortID=SvcOrderPort.OrderPortID "

        ' These filters are appended to the ON clause of the last inner join, where they limit
        ' rows the same way a WHERE would. Only accounts with InvoID below 0, direction 1,
        ' currency 0, confirmed, account type 0 and inner fee type 0 are kept, so a house bill
        ' whose accounts all fail these tests yields no row and no invoice.
        sqlstr = sqlstr & " And  InvoID<0 and CreditDebitType=1 and CurrencyType =0 and ConfirmFlag=1 and AccountType=0 and InnerFeeType=0 "

        ' FormatIDList keeps only whole numbers, so "3, 8,abc" becomes "3,8" in the IN list.
        sqlstr = sqlstr & " And SvcHBill.HBillID in(" & FormatIDList(strHBLIDs) & ")"
        sqlstr = sqlstr & " group by SvcHBill.HBillID,SvcHBill.MasterCode,SvcAccount.CreditDebitType,SvcOrderBill.VessleName,SvcOrderBill.Voyage,SvcOrderBill.ShippingDate,SvcOrderBill.DRCode,SvcHBill.HBLSalesNo,SvcHBill.BLCode,SvcOrderPort.LoadingPortName,SvcOrderPort.DeliveryPortName"
        dt = Me.G_objService.DB_ExecSelectSQLTable(sqlstr, False)

        ' Me is cleared and refilled for every row. The code of each saved invoice is added to
        ' strOKMsg as the code followed by ";", and a failed save only leaves its code out.
        For iRow = 0 To dt.Rows.Count - 1
            Me.ClearData(False)
            Me.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
            Me.HBillID = Me.G_objService.SB_MyVal(dt.Rows(iRow).Item("HBillID"))
            Me.InvoiceCode = FlowNo()
            Me.CreditDebitType = CreditDebitType '财务设置,可制定单款
            Me.InvoiceType = 0 '国内业务相关默认|因发票默认类型有业务类型+发票类型传来的创建功能|传来0|1
            Me.CurrencyType = lCurrencyType
            Me.TaxRate = cTax
            Me.InvoModeFlag = InvoModeFlag
            Me.AccountObjectNo = OverObjNo
            Me.OverObject = OverObjNo
            Me.ObjectName = GetMTObjectName(OverObjNo)
            ' The house bill's MasterCode becomes the invoice note.
            Me.InvoiceNote = Me.G_objService.SB_MyTrim(dt.Rows(iRow).Item("MasterCode"))
            Me.USDExchangeRate = cExchRate
            Me.DepartmentNo = G_objService.LG_GetParaStr(100)
            Me.MakingPersonNo = G_objService.LG_GetParaStr(101)
            Me.MakingDate = Now()
            Me.LatestDate = Now()
            Me.LatestPersonNo = G_objService.LG_GetParaStr(101)
            Me.VessleName = Me.G_objService.SB_MyTrim(dt.Rows(iRow).Item("VessleName"))
            Me.Voyage = Me.G_objService.SB_MyTrim(dt.Rows(iRow).Item("Voyage"))
            Me.VoyageDate = Me.G_objService.DB_MyDate(dt.Rows(iRow).Item("ShippingDate"))
            Me.DRCode = Me.G_objService.SB_MyTrim(dt.Rows(iRow).Item("DRCode"))
            Me.LoadingPortName = Me.G_objService.SB_MyTrim(dt.Rows(iRow).Item("LoadingPortName"))
            Me.DeliveryPortName = Me.G_objService.SB_MyTrim(dt.Rows(iRow).Item("DeliveryPortName"))
            Me.InvoSales = Me.G_objService.SB_MyTrim(dt.Rows(iRow).Item("HBLSalesNo"))
            Me.InvoHBLCode = Me.G_objService.SB_MyTrim(dt.Rows(iRow).Item("BLCode"))

            lRet = Me.SaveToDB
            If lRet = True Then
                strOKMsg = strOKMsg & Me.InvoiceCode & ";"
            End If

        Next

    End Sub
    ''' <summary>
    ''' Returns the object's customcode when it is not empty, otherwise ObjectNameC. A null
    ''' customcode fails the &lt;&gt;'' test and also falls through to ObjectNameC. An unknown
    ''' ObjectNo or a null table gives "". Quotes in strNo are doubled so that the value stays one
    ''' string literal.
    ''' </summary>
    Public Function GetMTObjectName(ByVal strNo As String) As String
        Dim sqlstr As String, dt As DataTable
        Dim dtRow As DataRow
        GetMTObjectName = ""
        sqlstr = "select (case when customcode <>'' then customcode else ObjectNameC end ) as ObjectNameC from MTObject where ObjectNo='" & Replace(strNo, "'", "''") & "'"
        dt = Me.G_objService.DB_ExecSelectSQLTable(sqlstr, False)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                dtRow = dt.Rows(0)
                GetMTObjectName = Me.G_objService.SB_MyTrim(dtRow.Item("ObjectNameC"))
            End If
        End If


    End Function
    ''' <summary>
    ''' Detaches one account from an invoice and recomputes. For InnerType 170, the svcorderfee link
    ''' is reset to -1 with no status checks. Other types are first refused when the apply, print,
    ''' void, receive or transfer flag is 1, and then the account's InvoID is set to -1. Totals and,
    ''' except for type 2, the printed lines are then rebuilt, and when no account is left linked
    ''' the header's voyage fields are blanked.
    ''' </summary>
    Public Function DeleteAccItemFromInvoice(ByVal lMyInvoiceID As Integer, ByVal lMyAccountID As Integer) As Boolean
        Dim oAccount As SvcAccount
        Dim lRet As Integer
        lRet = Me.LoadFromDB(lMyInvoiceID)
        If Not lRet Then
            strErrorMsg = "发票数据加载失败！"
            Return False
        End If

        If Me.InnerType = 170 Then
            Dim strSQLfee As String
            ' -1 is the "no invoice" value in this class, and the link checks elsewhere treat any
            ' value below 1 as unlinked.
            strSQLfee = "Update svcOrderfee set InvoiceID=-1 where accountID=" & lMyAccountID
            lRet = Me.G_objService.DB_ExecUpdateSQL(strSQLfee, False)
            If lRet = False Then
                strErrorMsg = "费用明细脱离失败,请记住当前发票流水,联系系统管理员！" + strSQLfee
                Return False
            End If
        Else

            If Me.ApplyFlag = 1 Then
                strErrorMsg = "发票已提交申请,当前阶段不能添加明细！"
                Return False
            End If
            If Me.PrintFlag = 1 Then
                strErrorMsg = "发票已打印,当前阶段不能添加明细！"
                Return False
            End If
            If Me.DeleteFlag = 1 Then
                strErrorMsg = "发票已作废,当前阶段不能添加明细！"
                Return False
            End If
            If Me.ReceiveFlag = 1 Then
                strErrorMsg = "发票已签收,当前阶段不能添加明细！"
                Return False
            End If
            If Me.TransFlag = 1 Then
                strErrorMsg = "发票已传输,当前阶段不能添加明细！"
                Return False
            End If

            oAccount = New SvcAccount
            oAccount.SetService(Me.G_objService)
            lRet = oAccount.LoadFromDB(lMyAccountID)
            If Not lRet Then
                strErrorMsg = "费用数据加载失败！"
                Return False
            End If

            oAccount.InvoID = -1
            lRet = oAccount.SaveToDB()
            If Not lRet Then
                strErrorMsg = "费用数据保存失败！"
                Return False
            End If

        End If

        ' Recalculation runs after the unlink, so the removed account's amount drops out of the
        ' totals.
        lRet = Me.RecalculateInvoice(lMyInvoiceID)
        If Not lRet Then
            Return False
        End If

        If Not Me.InvoiceType = 2 Then
            lRet = Me.InvoiceAccToInvoiceFee(lMyInvoiceID)
            If Not lRet Then
                Return False
            End If
        End If

        Dim strSQL As String
        Dim dt As DataTable
        '判断相关联的费用是否已全部脱离当前发票
        strSQL = "select SvcInvoice.InvoiceID from SvcInvoice,SvcAccount where SvcAccount.InvoID =SvcInvoice.InvoiceID AND SvcInvoice.InvoiceID =" & lMyInvoiceID
        ' When no SvcAccount row still points at the invoice, the header fields that
        ' AddAccItemToInvoice copied in are cleared. The next account added then fills them again
        ' through its empty-JOBNO check.
        dt = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then

            Else
                '当发票下的所有账单单款都已删除，则将发票相关单号更新为空

                Me.VessleName = ""
                Me.Voyage = ""
                ' "1900-01-01" serves as the empty date value here and in the other field resets
                ' of this class.
                Me.VoyageDate = "1900-01-01"
                Me.DRCode = ""
                Me.LoadingPortName = ""
                Me.DeliveryPortName = ""
                Me.JOBNO = ""
                Me.InvoSales = ""
                Me.SaveToDB()
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same as DeleteAccItemFromInvoice, except that the printed lines are rebuilt by
    ''' InvoiceAccToInvoiceFeeNew, the grouped form.
    ''' </summary>
    Public Function DeleteAccItemFromInvoiceNew(ByVal lMyInvoiceID As Integer, ByVal lMyAccountID As Integer) As Boolean
        Dim oAccount As SvcAccount
        Dim lRet As Integer
        lRet = Me.LoadFromDB(lMyInvoiceID)
        If Not lRet Then
            strErrorMsg = "发票数据加载失败！"
            Return False
        End If

        If Me.InnerType = 170 Then
            Dim strSQLfee As String
            strSQLfee = "Update svcOrderfee set InvoiceID=-1 where accountID=" & lMyAccountID
            lRet = Me.G_objService.DB_ExecUpdateSQL(strSQLfee, False)
            If lRet = False Then
                strErrorMsg = "费用明细脱离失败,请记住当前发票流水,联系系统管理员！" + strSQLfee
                Return False
            End If
        Else

            If Me.ApplyFlag = 1 Then
                strErrorMsg = "发票已提交申请,当前阶段不能添加明细！"
                Return False
            End If
            If Me.PrintFlag = 1 Then
                strErrorMsg = "发票已打印,当前阶段不能添加明细！"
                Return False
            End If
            If Me.DeleteFlag = 1 Then
                strErrorMsg = "发票已作废,当前阶段不能添加明细！"
                Return False
            End If
            If Me.ReceiveFlag = 1 Then
                strErrorMsg = "发票已签收,当前阶段不能添加明细！"
                Return False
            End If
            If Me.TransFlag = 1 Then
                strErrorMsg = "发票已传输,当前阶段不能添加明细！"
                Return False
            End If

            oAccount = New SvcAccount
            oAccount.SetService(Me.G_objService)
            lRet = oAccount.LoadFromDB(lMyAccountID)
            If Not lRet Then
                strErrorMsg = "费用数据加载失败！"
                Return False
            End If

            oAccount.InvoID = -1
            lRet = oAccount.SaveToDB()
            If Not lRet Then
                strErrorMsg = "费用数据保存失败！"
                Return False
            End If

        End If

        lRet = Me.RecalculateInvoice(lMyInvoiceID)
        If Not lRet Then
            Return False
        End If

        If Not Me.InvoiceType = 2 Then
            lRet = Me.InvoiceAccToInvoiceFeeNew(lMyInvoiceID)
            If Not lRet Then
                Return False
            End If
        End If

        Dim strSQL As String
        Dim dt As DataTable
        '判断相关联的费用是否已全部脱离当前发票
        strSQL = "select SvcInvoice.InvoiceID from SvcInvoice,SvcAccount where SvcAccount.InvoID =SvcInvoice.InvoiceID AND SvcInvoice.InvoiceID =" & lMyInvoiceID
        dt = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then

            Else
                '当发票下的所有账单单款都已删除，则将发票相关单号更新为空

                Me.VessleName = ""
                Me.Voyage = ""
                Me.VoyageDate = "1900-01-01"
                Me.DRCode = ""
                Me.LoadingPortName = ""
                Me.DeliveryPortName = ""
                Me.JOBNO = ""
                Me.InvoSales = ""
                Me.SaveToDB()
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Rebuilds TotalFeeAmount, TotalTaxAmount and OverFeeAmount from the accounts linked to the
    ''' invoice, then saves Me. Me is reloaded first, so any change held in memory but not saved is
    ''' discarded. Accounts in the invoice's own direction add to the totals and all others
    ''' subtract.
    ''' </summary>
    Public Function RecalculateInvoice(ByVal lMyInvoiceID As Integer, Optional ByVal lChangeDirectFlag As Integer = 0) As Boolean
        Dim lRet As Integer
        Dim dt As DataTable
        Dim strAccSQL As String
        lRet = Me.LoadFromDB(lMyInvoiceID)
        If Not lRet Then
            strErrorMsg = "发票数据加载失败！"
            Return False
        End If
        strAccSQL = ""
        ' InnerType 170 invoices find their accounts through svcorderfee.InvoiceID; all other
        ' types find them through SvcAccount.InvoID.
        If (Me.InnerType = 170) Then
            strAccSQL = "select SvcAccount.* from SvcAccount inner join svcorderfee on svcorderfee.accountid=svcaccount.accountID where  InvoiceID=" & lMyInvoiceID
        Else
            strAccSQL = "select * from SvcAccount where InvoID=" & lMyInvoiceID
        End If

        dt = Me.G_objService.DB_ExecSelectSQLTable(strAccSQL, False)

        ' These queries are deferred, so Count and ToList each run the filter over dt again.
        ' Field(Of Integer) and Field(Of Decimal) throw on DBNull, so the direction, amount, tax
        ' and exchange-rate columns must be non-null in every linked row.
        Dim rowsToProcess2 = From row In dt
                         Where row.Field(Of Integer)("CreditDebitType") = Me.CreditDebitType
                         Select row

        ' The totals start at zero, so repeated calls give the same result instead of adding onto
        ' earlier values.
        Me.TotalFeeAmount = 0
        Me.TotalTaxAmount = 0
        Me.OverFeeAmount = 0
        ' For type 2 the tax total stays in the account currency; the other branch converts tax by
        ' the exchange rate. OverFeeAmount is converted in both branches, and a rate of 0 or less
        ' counts as 1. Example, invoice direction 1, account A (direction 1, fee 100, tax 6, rate
        ' 7) and account B (direction 0, fee 20, tax 1, rate 0): both branches give TotalFeeAmount
        ' 80 and OverFeeAmount 680, while tax is 5 for type 2 and 41 otherwise.
        If Me.InvoiceType = 2 Then
            '@20180803外代收/付的需要即收即付，发票创建的时候已做判断
            If rowsToProcess2.Count > 0 Then

                rowsToProcess2.ToList().ForEach(Sub(x)

                                                    Me.TotalFeeAmount = Me.TotalFeeAmount + x.Field(Of Decimal)("TotalFeeAmount")
                                                    Me.TotalTaxAmount = Me.TotalTaxAmount + x.Field(Of Decimal)("TaxAmount")

                                                    Me.OverFeeAmount = Me.OverFeeAmount + x.Field(Of Decimal)("TotalFeeAmount") * IIf(x.Field(Of Decimal)("ExchangeRate") > 0, x.Field(Of Decimal)("ExchangeRate"), 1)

                                                End Sub)

            End If

            Dim rowsToProcess3 = From row In dt
                         Where Not row.Field(Of Integer)("CreditDebitType") = Me.CreditDebitType
                         Select row

            If rowsToProcess3.Count > 0 Then

                rowsToProcess3.ToList().ForEach(Sub(x)

                                                    Me.TotalFeeAmount = Me.TotalFeeAmount - x.Field(Of Decimal)("TotalFeeAmount")
                                                    Me.TotalTaxAmount = Me.TotalTaxAmount - x.Field(Of Decimal)("TaxAmount")

                                                    Me.OverFeeAmount = Me.OverFeeAmount - x.Field(Of Decimal)("TotalFeeAmount") * IIf(x.Field(Of Decimal)("ExchangeRate") > 0, x.Field(Of Decimal)("ExchangeRate"), 1)

                                                End Sub)

            End If
        Else

            If rowsToProcess2.Count > 0 Then

                rowsToProcess2.ToList().ForEach(Sub(x)

                                                    Me.TotalFeeAmount = Me.TotalFeeAmount + x.Field(Of Decimal)("TotalFeeAmount")
                                                    Me.TotalTaxAmount = Me.TotalTaxAmount + x.Field(Of Decimal)("TaxAmount") * IIf(x.Field(Of Decimal)("ExchangeRate") > 0, x.Field(Of Decimal)("ExchangeRate"), 1)
                                                    Me.OverFeeAmount = Me.OverFeeAmount + x.Field(Of Decimal)("TotalFeeAmount") * IIf(x.Field(Of Decimal)("ExchangeRate") > 0, x.Field(Of Decimal)("ExchangeRate"), 1)

                                                End Sub)

            End If

            Dim rowsToProcess4 = From row In dt
                        Where Not row.Field(Of Integer)("CreditDebitType") = Me.CreditDebitType
                        Select row

            If rowsToProcess4.Count > 0 Then

                rowsToProcess4.ToList().ForEach(Sub(x)

                                                    Me.TotalFeeAmount = Me.TotalFeeAmount - x.Field(Of Decimal)("TotalFeeAmount")
                                                    Me.TotalTaxAmount = Me.TotalTaxAmount - x.Field(Of Decimal)("TaxAmount") * IIf(x.Field(Of Decimal)("ExchangeRate") > 0, x.Field(Of Decimal)("ExchangeRate"), 1)
                                                    Me.OverFeeAmount = Me.OverFeeAmount - x.Field(Of Decimal)("TotalFeeAmount") * IIf(x.Field(Of Decimal)("ExchangeRate") > 0, x.Field(Of Decimal)("ExchangeRate"), 1)
                                                End Sub)

            End If
        End If
        ' A failed save replaces any earlier message with the calculation-save error.
        lRet = Me.SaveToDB

        If Not lRet Then
            strErrorMsg = "计算保存出错！"
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Deletes every SvcInvoiceFee row of the invoice, then writes one row per linked account that
    ''' has a SvcOrderFee row, so repeated calls rebuild the same set instead of adding to it. An
    ''' account joined to several SvcOrderFee rows gets one line for each. FeeAmount and PrintAmount
    ''' are the account amount times its exchange rate, or 0 when either is null, and TaxAmount is
    ''' copied without conversion. A non-empty strFeeName replaces the print name on every row.
    ''' </summary>
    Public Function InvoiceAccToInvoiceFee(ByVal lMyInvoiceID As Integer, Optional ByVal strFeeName As String = "") As Boolean
        Me.SetService(Me.G_objService)

        Dim lRet As Integer, strSQL As String, dt As DataTable, objRow As DataRow
        ' Reloaded so that the InnerType test below sees the stored invoice rather than whatever
        ' Me held.
        lRet = Me.LoadFromDB(lMyInvoiceID)
        If Not lRet Then
            strErrorMsg = "发票数据加载失败！"
            Return False
        End If

        Dim oInvoiceFee As SvcInvoiceFee

        ' The old rows are removed before the new ones are written, so a failure part way through
        ' leaves only the rows saved so far.
        strSQL = "Delete SvcInvoiceFee where InvoiceID=" & lMyInvoiceID

        Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
        strSQL = ""

        ' Both branches select the same columns and differ only in the link they follow, matching
        ' RecalculateInvoice.
        If (Me.InnerType = 170) Then

            strSQL = strSQL & " select SvcAccount.CreditDebitType,isnull(SvcAccount.UnitType,0) UnitType ,"
            strSQL = strSQL & " isnull(SvcAccount.TotalFeeAmount,0) TotalFeeAmount,isnull(SvcAccount.TaxAmount,0)TaxAmount  ,"
            strSQL = strSQL & " isnull(SvcAccount.Unit,0) Unit,isnull(SvcAccount.UnitPrice,0) UnitPrice ,isnull(SvcOrderFee.FeeTypeNo,'') FeeTypeNo ,"
            strSQL = strSQL & " isnull(MTFeeType.FeeTypeNameC,'') FeeTypeNameC, isnull(SvcAccount.ExchangeRate*SvcAccount.TotalFeeAmount,0) TotalAmount"
            strSQL = strSQL & " from SvcAccount"
            strSQL = strSQL & " inner join SvcOrderFee on SvcOrderFee.AccountID =  SvcAccount.AccountID"
            strSQL = strSQL & " left join MTFeeType on MTFeeType.FeeTypeNo =SvcAccount.FeeTypeNo "
            strSQL = strSQL & " where SvcOrderFee.InvoiceID= " & lMyInvoiceID

        Else

            strSQL = strSQL & " select SvcAccount.CreditDebitType,isnull(SvcAccount.UnitType,0) UnitType ,"
            strSQL = strSQL & " isnull(SvcAccount.TotalFeeAmount,0) TotalFeeAmount,isnull(SvcAccount.TaxAmount,0)TaxAmount  ,"
            strSQL = strSQL & " isnull(SvcAccount.Unit,0) Unit,isnull(SvcAccount.UnitPrice,0) UnitPrice ,isnull(SvcOrderFee.FeeTypeNo,'') FeeTypeNo ,"
            strSQL = strSQL & " isnull(MTFeeType.FeeTypeNameC,'') FeeTypeNameC, isnull(SvcAccount.ExchangeRate*SvcAccount.TotalFeeAmount,0) TotalAmount"
            strSQL = strSQL & " from SvcAccount"
            strSQL = strSQL & " inner join SvcOrderFee on SvcOrderFee.AccountID =  SvcAccount.AccountID"
            strSQL = strSQL & " left join MTFeeType on MTFeeType.FeeTypeNo =SvcAccount.FeeTypeNo "
            strSQL = strSQL & " where SvcAccount.InvoID= " & lMyInvoiceID

        End If

        dt = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        For Each objRow In dt.Rows
            ' A new object is made for each row, and its status is set and ClearData called before
            ' any field is filled, so each save carries only this row's values.
            oInvoiceFee = New SvcInvoiceFee
            oInvoiceFee.SetService(Me.G_objService)
            oInvoiceFee.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
            oInvoiceFee.ClearData(False)
            oInvoiceFee.CreditDebitType = objRow.Item("CreditDebitType")
            oInvoiceFee.UnitType = objRow.Item("UnitType")
            oInvoiceFee.FeeAmount = objRow.Item("TotalAmount")
            oInvoiceFee.TaxAmount = objRow.Item("TaxAmount")
            oInvoiceFee.InvoiceID = lMyInvoiceID
            oInvoiceFee.PrintAmount = objRow.Item("TotalAmount")
            oInvoiceFee.UnitPrice = objRow.Item("UnitPrice")
            oInvoiceFee.Unit = objRow.Item("Unit")
            oInvoiceFee.BLCode = ""
            oInvoiceFee.FeeNote = ""
            oInvoiceFee.FeeTypeNo = objRow.Item("FeeTypeNo")
            oInvoiceFee.LatestDate = Now()
            oInvoiceFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
            oInvoiceFee.MakingDate = Now()
            oInvoiceFee.MakingPersonNo = G_objService.LG_GetParaStr(101)

            If Not strFeeName = "" Then
                oInvoiceFee.PrintFeeName = strFeeName
            Else
                oInvoiceFee.PrintFeeName = objRow.Item("FeeTypeNameC")
            End If

            lRet = oInvoiceFee.SaveToDB()
            If Not lRet Then
                strErrorMsg = "合并数据保存失败,请尝试重新操作！"
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Grouped form of InvoiceAccToInvoiceFee. After deleting the invoice's SvcInvoiceFee rows, it
    ''' writes one row for each combination of direction, TaxRateType, fee type OPSubjectCode and
    ''' UnitPrice among the accounts linked by SvcAccount.InvoID. Me is not reloaded. TotalAmount
    ''' sums each amount times its rate, with a null or zero rate read as 1, and Unit is the summed
    ''' amount divided by the shared UnitPrice.
    ''' </summary>
    Public Function InvoiceAccToInvoiceFeeNew(ByVal lMyInvoiceID As Integer, Optional ByVal strFeeName As String = "") As Boolean
        Dim lRet As Integer, strSQL As String, dt As DataTable, objRow As DataRow

        Dim oInvoiceFee As SvcInvoiceFee

        strSQL = "Delete SvcInvoiceFee where InvoiceID=" & lMyInvoiceID
        Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
        strSQL = ""

        strSQL = strSQL & "    select SvcAccount.CreditDebitType,SvcAccount.TaxRateType,"
        strSQL = strSQL & "  sum(isnull(SvcAccount.TotalFeeAmount,0)) TotalFeeAmount,isnull(SvcAccount.TaxRateType,0)TaxAmount  ,"
        strSQL = strSQL & "     SvcAccount.UnitPrice,(sum(isnull(SvcAccount.TotalFeeAmount,0))/SvcAccount.UnitPrice) Unit ,"
        ' Example: two linked accounts in one group, UnitPrice 50, amounts 100 and 150, rates 0
        ' and 1, give TotalFeeAmount 250, Unit 250 / 50 = 5 and TotalAmount 100×1 + 150×1 = 250.
        ' OPSubjectCode comes back under the name FeeTypeNameC, so it becomes the default print
        ' name.
        strSQL = strSQL & " isnull(MTFeeType.OPSubjectCode,'') FeeTypeNameC, sum(isnull(( case when isnull(SvcAccount.ExchangeRate,1) =0 then 1 else isnull(SvcAccount.ExchangeRate,1) end) *SvcAccount.TotalFeeAmount,0)) TotalAmount"
        strSQL = strSQL & " from SvcAccount"
        strSQL = strSQL & " inner join SvcOrderFee on SvcOrderFee.AccountID =  SvcAccount.AccountID"
        strSQL = strSQL & " left join MTFeeType on MTFeeType.FeeTypeNo =SvcAccount.FeeTypeNo "
        strSQL = strSQL & " where  SvcAccount.InvoID= " & lMyInvoiceID
        strSQL = strSQL & "  group by SvcAccount.CreditDebitType,SvcAccount.TaxRateType,isnull(MTFeeType.OPSubjectCode,''),SvcAccount.UnitPrice "

        dt = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        For Each objRow In dt.Rows
            oInvoiceFee = New SvcInvoiceFee
            oInvoiceFee.SetService(Me.G_objService)
            oInvoiceFee.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
            oInvoiceFee.ClearData(False)
            oInvoiceFee.CreditDebitType = objRow.Item("CreditDebitType")
            oInvoiceFee.FeeAmount = objRow.Item("TotalAmount")
            oInvoiceFee.TaxAmount = objRow.Item("TaxAmount")
            oInvoiceFee.InvoiceID = lMyInvoiceID
            oInvoiceFee.PrintAmount = objRow.Item("TotalAmount")
            oInvoiceFee.UnitPrice = objRow.Item("UnitPrice")
            oInvoiceFee.Unit = objRow.Item("Unit")
            ' Both assignments to TaxAmount take the group's TaxRateType, which the query also
            ' returned in its TaxAmount column.
            oInvoiceFee.TaxAmount = objRow.Item("TaxRateType")
            oInvoiceFee.BLCode = ""
            oInvoiceFee.FeeNote = ""
            oInvoiceFee.LatestDate = Now()
            oInvoiceFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
            oInvoiceFee.MakingDate = Now()
            oInvoiceFee.MakingPersonNo = G_objService.LG_GetParaStr(101)

            If Not strFeeName = "" Then
                oInvoiceFee.PrintFeeName = strFeeName
            Else
                oInvoiceFee.PrintFeeName = objRow.Item("FeeTypeNameC")
            End If

            lRet = oInvoiceFee.SaveToDB()
            If Not lRet Then
                strErrorMsg = "合并数据保存失败,请尝试重新操作！"
                Return False
            End If
        Next

        Return True
    End Function
    ''' <summary>
    ''' 将相同科目的金额合并，注意处理方向
    ''' </summary>
    Public Function MergeInvoiceFeeBySameName(ByVal strMyInvoiceFeeIDs As String) As Boolean
        ' Signs each listed line against its invoice direction and sums by print name. The listed
        ' lines are then deleted. Example, invoice direction 1 with lines A 100 (direction 1), A
        ' 30 (direction 0) and B 50 (direction 1): the result is A 70 and B 50, each in the
        ' invoice's direction with Unit 1 and UnitPrice equal to the amount.
        Dim dt As DataTable
        Dim strSQL As String
        ' Cleaning drops items that are not numbers. If none are left, the method stops before
        ' touching any row.
        strMyInvoiceFeeIDs = FormatIDList(strMyInvoiceFeeIDs)
        If strMyInvoiceFeeIDs.Length = 0 Then
            strErrorMsg = "无有效参数,无法完成相关操作！"
            Return False
        End If
        Dim lRet As Integer
        Dim objRow As DataRow
        Dim oInvoiceFee As Fennoza.AWFinMain.SvcInvoiceFee
        strSQL = ""
        strSQL = "Select sum( Case When SvcInvoice.CreditDebitType=SvcInvoiceFee.CreditDebitType "
        strSQL = strSQL & " Then Isnull(FeeAmount,0) else Isnull(FeeAmount,0)*-1 end )  as Amount"
        strSQL = strSQL & " ,sum( Case When SvcInvoice.CreditDebitType=SvcInvoiceFee.CreditDebitType "
        strSQL = strSQL & " Then Isnull(SvcInvoiceFee.TaxAmount,0) else Isnull(SvcInvoiceFee.TaxAmount,0)*-1 end )as Tax"
        strSQL = strSQL & " ,SvcInvoice.CreditDebitType,SvcInvoiceFee.InvoiceID,SvcInvoiceFee.PrintFeeName "

        strSQL = strSQL & " from SvcInvoiceFee"
        strSQL = strSQL & " inner join SvcInvoice on SvcInvoice.InvoiceID =SvcInvoiceFee.InvoiceID"
        ' The ID filter sits in the inner join's ON clause, which limits rows as a WHERE would.
        ' Lines from several invoices may be listed, and the grouping keeps each invoice apart.
        strSQL = strSQL & "  and SvcInvoiceFee.InvoiceFeeID in (" & strMyInvoiceFeeIDs & ")"

        strSQL = strSQL & " group by SvcInvoiceFee.InvoiceID,SvcInvoiceFee.PrintFeeName,SvcInvoice.CreditDebitType"

        dt = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)

        If dt Is Nothing Then
            strErrorMsg = "未找到相关数据,无法完成相关操作！"
            Return False
        Else
            For Each objRow In dt.Rows
                oInvoiceFee = New Fennoza.AWFinMain.SvcInvoiceFee
                oInvoiceFee.SetService(Me.G_objService)
                oInvoiceFee.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
                oInvoiceFee.ClearData(False)
                '根据发票类型，原金额如果与发票收付不统一，则反向添加
                oInvoiceFee.CreditDebitType = objRow("CreditDebitType")
                oInvoiceFee.UnitType = 0
                oInvoiceFee.FeeAmount = objRow("Amount")
                oInvoiceFee.TaxAmount = objRow("Tax")
                oInvoiceFee.InvoiceID = objRow.Item("InvoiceID")
                oInvoiceFee.PrintFeeName = objRow.Item("PrintFeeName")
                oInvoiceFee.PrintAmount = oInvoiceFee.FeeAmount
                oInvoiceFee.UnitPrice = oInvoiceFee.FeeAmount
                oInvoiceFee.Unit = 1
                oInvoiceFee.BLCode = ""
                oInvoiceFee.FeeNote = ""
                oInvoiceFee.FeeTypeNo = ""

                oInvoiceFee.LatestDate = Now()
                oInvoiceFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
                oInvoiceFee.MakingDate = Now()
                oInvoiceFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ' New rows are saved before the old ones are deleted, so a failed save leaves the
                ' original lines in place; rows already saved in this loop remain as well.
                lRet = oInvoiceFee.SaveToDB()
                If Not lRet Then
                    strErrorMsg = "合并数据保存失败,请尝试重新操作！"
                    Return False
                End If
            Next
        End If
        '删除老数据
        strSQL = "Delete SvcInvoiceFee where SvcInvoiceFee.InvoiceFeeID in (" & strMyInvoiceFeeIDs & ")"
        ' The delete uses the same ID list, so the merged rows, which have new IDs, are kept.
        lRet = Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
        If Not lRet Then
            strErrorMsg = "操作执行失败！"
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Like MergeInvoiceFeeBySameName, but tax is not summed. The tax value is part of the
    ''' grouping, so lines with the same name and different tax stay separate. Example: A 100 tax 6,
    ''' A 20 tax 6 and A 40 tax 9 give A 120 with tax 6 and A 40 with tax 9, with amounts still
    ''' signed against the invoice direction.
    ''' </summary>
    Public Function MergeInvoiceFeeBySameNameNew(ByVal strMyInvoiceFeeIDs As String) As Boolean
        Dim dt As DataTable
        Dim strSQL As String
        strMyInvoiceFeeIDs = FormatIDList(strMyInvoiceFeeIDs)
        If strMyInvoiceFeeIDs.Length = 0 Then
            strErrorMsg = "无有效参数,无法完成相关操作！"
            Return False
        End If
        Dim lRet As Integer
        Dim objRow As DataRow
        Dim oInvoiceFee As Fennoza.AWFinMain.SvcInvoiceFee

        strSQL = ""
        strSQL = "Select sum( Case When SvcInvoice.CreditDebitType=SvcInvoiceFee.CreditDebitType "
        strSQL = strSQL & " Then Isnull(FeeAmount,0) else Isnull(FeeAmount,0)*-1 end )  as Amount"
        strSQL = strSQL & " ,Isnull(SvcInvoiceFee.TaxAmount,0) as Tax"
        strSQL = strSQL & " ,SvcInvoice.CreditDebitType,SvcInvoiceFee.InvoiceID,SvcInvoiceFee.PrintFeeName "


        strSQL = strSQL & " from SvcInvoiceFee"
        strSQL = strSQL & " inner join SvcInvoice on SvcInvoice.InvoiceID =SvcInvoiceFee.InvoiceID"
        strSQL = strSQL & "  and SvcInvoiceFee.InvoiceFeeID in (" & strMyInvoiceFeeIDs & ")"
        strSQL = strSQL & " group by SvcInvoiceFee.InvoiceID,SvcInvoiceFee.PrintFeeName,SvcInvoice.CreditDebitType,Isnull(SvcInvoiceFee.TaxAmount,0)"
        dt = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)

        If dt Is Nothing Then
            strErrorMsg = "未找到相关数据,无法完成相关操作！"
            Return False
        Else
            For Each objRow In dt.Rows
                oInvoiceFee = New Fennoza.AWFinMain.SvcInvoiceFee
                oInvoiceFee.SetService(Me.G_objService)
                oInvoiceFee.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
                oInvoiceFee.ClearData(False)
                '根据发票类型，原金额如果与发票收付不统一，则反向添加
                oInvoiceFee.CreditDebitType = objRow("CreditDebitType")
                oInvoiceFee.UnitType = 0
                oInvoiceFee.FeeAmount = objRow("Amount")
                oInvoiceFee.TaxAmount = objRow("Tax")
                oInvoiceFee.InvoiceID = objRow.Item("InvoiceID")
                oInvoiceFee.PrintFeeName = objRow.Item("PrintFeeName")
                oInvoiceFee.PrintAmount = oInvoiceFee.FeeAmount
                oInvoiceFee.UnitPrice = oInvoiceFee.FeeAmount
                oInvoiceFee.Unit = 1
                oInvoiceFee.BLCode = ""
                oInvoiceFee.FeeNote = ""
                oInvoiceFee.FeeTypeNo = ""

                oInvoiceFee.LatestDate = Now()
                oInvoiceFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
                oInvoiceFee.MakingDate = Now()
                oInvoiceFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                lRet = oInvoiceFee.SaveToDB()
                If Not lRet Then
                    strErrorMsg = "合并数据保存失败,请尝试重新操作！"
                    Return False
                End If
            Next
        End If
        '删除老数据
        strSQL = "Delete SvcInvoiceFee where SvcInvoiceFee.InvoiceFeeID in (" & strMyInvoiceFeeIDs & ")"
        lRet = Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
        If Not lRet Then
            strErrorMsg = "操作执行失败！"
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Collapses the listed printed lines into one line named strMyFeeName. Both CASE branches
    ''' return the same value, so amounts and taxes are summed as stored with no change of sign:
    ''' lines of 100 and 50 give one line of 150 with Unit 1 and UnitPrice 150. Only Rows(0) is
    ''' written, and it is read without a count check, so the listed lines should exist and belong
    ''' to one invoice.
    ''' </summary>
    Public Function MergeInviceFeeAllAsOne(ByVal strMyInvoiceFeeIDs As String, Optional ByVal strMyFeeName As String = "服务费", Optional ByVal lInvoiceID As Integer = -1) As Boolean
        Dim dt As DataTable
        Dim strSQL As String
        strMyInvoiceFeeIDs = FormatIDList(strMyInvoiceFeeIDs)
        If strMyInvoiceFeeIDs.Length = 0 Then
            strErrorMsg = "无有效参数,无法完成相关操作！"
            Return False
        End If
        Dim lRet As Integer
        Dim oInvoiceFee As Fennoza.AWFinMain.SvcInvoiceFee
        strSQL = ""
        strSQL = "Select  sum( Case When SvcInvoice.CreditDebitType=SvcInvoiceFee.CreditDebitType "
        strSQL = strSQL & " Then Isnull(FeeAmount,0) else Isnull(FeeAmount,0) end )  as Amount"
        strSQL = strSQL & " ,sum( Case When SvcInvoice.CreditDebitType=SvcInvoiceFee.CreditDebitType "
        strSQL = strSQL & " Then Isnull(SvcInvoiceFee.TaxAmount,0) else Isnull(SvcInvoiceFee.TaxAmount,0) end )as Tax"
        strSQL = strSQL & " ,SvcInvoiceFee.InvoiceID,SvcInvoice.CreditDebitType "

        strSQL = strSQL & " from SvcInvoiceFee"
        strSQL = strSQL & " inner join SvcInvoice on SvcInvoice.InvoiceID =SvcInvoiceFee.InvoiceID"
        strSQL = strSQL & " And SvcInvoiceFee.InvoiceFeeID in (" & strMyInvoiceFeeIDs & ")"

        strSQL = strSQL & " group by SvcInvoiceFee.InvoiceID,SvcInvoice.CreditDebitType"

        dt = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)


        If dt Is Nothing Then
            strErrorMsg = "未找到相关数据,无法完成相关操作！"
            Return False
        Else

            oInvoiceFee = New Fennoza.AWFinMain.SvcInvoiceFee
            oInvoiceFee.SetService(Me.G_objService)
            oInvoiceFee.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
            oInvoiceFee.ClearData(False)
            ' The merged line takes its direction from the joined SvcInvoice row.
            oInvoiceFee.CreditDebitType = dt.Rows(0).Item("CreditDebitType")
            oInvoiceFee.UnitType = 0
            oInvoiceFee.FeeAmount = dt.Rows(0).Item("Amount")
            oInvoiceFee.TaxAmount = dt.Rows(0).Item("Tax")
            oInvoiceFee.InvoiceID = dt.Rows(0).Item("InvoiceID")
            oInvoiceFee.PrintAmount = oInvoiceFee.FeeAmount
            oInvoiceFee.UnitPrice = oInvoiceFee.FeeAmount
            oInvoiceFee.Unit = 1
            oInvoiceFee.BLCode = ""
            oInvoiceFee.FeeNote = ""
            oInvoiceFee.FeeTypeNo = ""
            oInvoiceFee.LatestDate = Now()
            oInvoiceFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
            oInvoiceFee.MakingDate = Now()
            oInvoiceFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oInvoiceFee.PrintFeeName = strMyFeeName
            lRet = oInvoiceFee.SaveToDB()
            If Not lRet Then
                strErrorMsg = "合并数据保存失败,请尝试重新操作！"
                Return False
            End If

        End If
        '删除老数据
        strSQL = "Delete SvcInvoiceFee where SvcInvoiceFee.InvoiceFeeID in (" & strMyInvoiceFeeIDs & ")"
        lRet = Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
        If Not lRet Then
            strErrorMsg = "操作执行失败！"
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Variant of MergeInviceFeeAllAsOne that reads tax per group instead of summing it. Grouping
    ''' by the tax value gives one result row per distinct tax, and only Rows(0) is written.
    ''' </summary>
    Public Function MergeInviceFeeAllAsOneNew(ByVal strMyInvoiceFeeIDs As String, Optional ByVal strMyFeeName As String = "服务费", Optional ByVal lInvoiceID As Integer = -1) As Boolean
        Dim dt As DataTable
        Dim strSQL As String
        strMyInvoiceFeeIDs = FormatIDList(strMyInvoiceFeeIDs)
        If strMyInvoiceFeeIDs.Length = 0 Then
            strErrorMsg = "无有效参数,无法完成相关操作！"
            Return False
        End If
        Dim lRet As Integer
        Dim oInvoiceFee As Fennoza.AWFinMain.SvcInvoiceFee
        strSQL = ""
        strSQL = "Select  sum( Case When SvcInvoice.CreditDebitType=SvcInvoiceFee.CreditDebitType "
        strSQL = strSQL & " Then Isnull(FeeAmount,0) else Isnull(FeeAmount,0) end )  as Amount"
        strSQL = strSQL & " ,Isnull(SvcInvoiceFee.TaxAmount,0) as Tax"
        strSQL = strSQL & " ,SvcInvoiceFee.InvoiceID,SvcInvoice.CreditDebitType "

        strSQL = strSQL & " from SvcInvoiceFee"
        strSQL = strSQL & " inner join SvcInvoice on SvcInvoice.InvoiceID =SvcInvoiceFee.InvoiceID"
        strSQL = strSQL & " And SvcInvoiceFee.InvoiceFeeID in (" & strMyInvoiceFeeIDs & ")"

        strSQL = strSQL & " group by SvcInvoiceFee.InvoiceID,SvcInvoice.CreditDebitType,Isnull(SvcInvoiceFee.TaxAmount,0)"

        dt = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)


        If dt Is Nothing Then
            strErrorMsg = "未找到相关数据,无法完成相关操作！"
            Return False
        Else

            oInvoiceFee = New Fennoza.AWFinMain.SvcInvoiceFee
            oInvoiceFee.SetService(Me.G_objService)
            oInvoiceFee.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
            oInvoiceFee.ClearData(False)
            oInvoiceFee.CreditDebitType = dt.Rows(0).Item("CreditDebitType")
            oInvoiceFee.UnitType = 0
            oInvoiceFee.FeeAmount = dt.Rows(0).Item("Amount")
            oInvoiceFee.TaxAmount = dt.Rows(0).Item("Tax")
            oInvoiceFee.InvoiceID = dt.Rows(0).Item("InvoiceID")
            oInvoiceFee.PrintAmount = oInvoiceFee.FeeAmount
            oInvoiceFee.UnitPrice = oInvoiceFee.FeeAmount
            oInvoiceFee.Unit = 1
            oInvoiceFee.BLCode = ""
            oInvoiceFee.FeeNote = ""
            oInvoiceFee.FeeTypeNo = ""
            oInvoiceFee.LatestDate = Now()
            oInvoiceFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
            oInvoiceFee.MakingDate = Now()
            oInvoiceFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oInvoiceFee.PrintFeeName = strMyFeeName
            lRet = oInvoiceFee.SaveToDB()
            If Not lRet Then
                strErrorMsg = "合并数据保存失败,请尝试重新操作！"
                Return False
            End If

        End If
        '删除老数据
        strSQL = "Delete SvcInvoiceFee where SvcInvoiceFee.InvoiceFeeID in (" & strMyInvoiceFeeIDs & ")"
        lRet = Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
        If Not lRet Then
            strErrorMsg = "操作执行失败！"
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Renames one printed line. The ID arrives as a string and CInt converts it, so a value that
    ''' is not a number throws InvalidCastException before any load.
    ''' </summary>
    Public Function ChangeInvoiceFeeName(ByVal lMyInvoiceFeeID As String, ByVal strMyFeeName As String) As Boolean
        Dim lRet As Integer
        Dim oInvoiceFee As Fennoza.AWFinMain.SvcInvoiceFee
        oInvoiceFee = New Fennoza.AWFinMain.SvcInvoiceFee
        oInvoiceFee.SetService(Me.G_objService)
        lRet = oInvoiceFee.LoadFromDB(CInt(lMyInvoiceFeeID))
        If Not lRet Then
            strErrorMsg = "发票打印费用加载失败！"
            Return False
        End If
        oInvoiceFee.PrintFeeName = strMyFeeName
        lRet = oInvoiceFee.SaveToDB()
        If Not lRet Then
            strErrorMsg = "发票打印费用保存失败！"
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same pattern as ChangeInvoiceFeeName, but writes the integer lTAXName into TaxName.
    ''' </summary>
    Public Function ChangeInvoiceTax(ByVal lMyInvoiceFeeID As String, ByVal lTAXName As Integer) As Boolean
        Dim lRet As Integer
        Dim oInvoiceFee As Fennoza.AWFinMain.SvcInvoiceFee
        oInvoiceFee = New Fennoza.AWFinMain.SvcInvoiceFee
        oInvoiceFee.SetService(Me.G_objService)
        lRet = oInvoiceFee.LoadFromDB(CInt(lMyInvoiceFeeID))
        If Not lRet Then
            strErrorMsg = "发票打印费用加载失败！"
            Return False
        End If
        oInvoiceFee.TaxName = lTAXName
        lRet = oInvoiceFee.SaveToDB()
        If Not lRet Then
            strErrorMsg = "发票打印费用保存失败！"
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds the next invoice code. "INV" plus the current yyMMdd forms a 9-character prefix, and
    ''' SB_GetNextIndex looks at existing 12-character codes with that prefix, using "001" as the
    ''' starting value. A return longer than three characters is taken as the whole code; otherwise
    ''' it is appended, so a 3-digit suffix gives a 12-character code that the same length filter
    ''' will find next time. Any error is written to the debug log under "FlowNo" and thrown again.
    ''' </summary>
    Public Function FlowNo() As String
        Dim strHead As String
        strHead = "INV"
        Try
            strHead = strHead & Format(Now(), "yyMMdd")
            Dim tmpStr As String = Me.G_objService.SB_GetNextIndex("SvcInvoice", "InvoiceCode", "substring(InvoiceCode,1,9)='" & strHead & "'" & "and len(InvoiceCode)=12", "001")
            If tmpStr.Length > 3 Then
                strHead = tmpStr
            Else
                strHead = strHead & tmpStr

            End If
            Return strHead
        Catch ex As Exception
            Me.G_objService.Sys_WriteDebug("FlowNo", ex.Message)
            Throw ex

        End Try
    End Function
    ''' <summary>
    ''' Sets the apply flag to lMyApplyFlag and writes a log entry. It refuses to apply an invoice
    ''' that is already applied, and it refuses when TransFlag is 1 or more or the first review is
    ''' done. Setting the flag to 0 on an applied invoice is allowed within the same transfer and
    ''' review limits. The log shows N for 0 and Y for any other value.
    ''' </summary>
    Public Function ChangeAppFlag(ByVal lMyInvoiceID As Integer, ByVal lMyApplyFlag As Integer) As Boolean

        Dim lRet As Integer
        lRet = Me.LoadFromDB(lMyInvoiceID)
        If Not lRet Then
            strErrorMsg = "发票信息加载失败！"
            Return False
        End If
        If Me.ApplyFlag = 1 And lMyApplyFlag = 1 Then
            strErrorMsg = "发票已提交，不可重复操作！"
            Return False
        End If
        If Me.TransFlag >= 1 Then
            strErrorMsg = "发票已锁定不可操作！"
            Return False
        End If
        If Me.FirstSHFlag = 1 Then
            strErrorMsg = "发票已审核，不可操作！"
            Return False
        End If

        Me.ApplyFlag = lMyApplyFlag
        Me.ApplyDate = Now()
        Me.ApplyPersonNo = G_objService.LG_GetParaStr(101)

        lRet = Me.SaveToDB
        If Not lRet Then
            strErrorMsg = "发票信息保存失败！"
            Return False
        End If

        SysAccLog.InvoiceLog(Me.G_objService, lMyInvoiceID, "将提交标志修改为" & IIf(lMyApplyFlag = 0, "N", "Y"))
        Return True
    End Function
    ''' <summary>
    ''' Sets the print flag and stamps the print date, invoice date and person. A user whose group
    ''' row has UserGroupNo 38 is refused, and so is an invoice with TransFlag 1 or more. A user
    ''' with no group row passes the group test.
    ''' </summary>
    Public Function ChangePrintFlag(ByVal lMyInvoiceID As Integer, ByVal lMyPrintFlag As Integer) As Boolean

        Dim lRet As Integer
        Dim objRsTemp As ADODB.Recordset
        Dim strSQL As String
        lRet = Me.LoadFromDB(lMyInvoiceID)
        If Not lRet Then
            strErrorMsg = "发票信息加载失败！"
            Return False
        End If

        strSQL = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & G_objService.LG_GetParaStr(101) & "' "
        objRsTemp = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not objRsTemp.EOF Then
            If G_objService.SB_MyVal(objRsTemp.Fields("UserGroupNo").Value) = 38 Then
                strErrorMsg = "对不起，你的权限只读无法操作哦，喵~"
                Return False
            End If
        End If

        If Me.TransFlag >= 1 Then
            strErrorMsg = "发票已锁定不可操作！"
            Return False
        End If

        ' ChangeAppFlag reloads and saves Me, so it has to run before the print fields are set
        ' below, or the reload would overwrite them. Its refusal does not stop the print change,
        ' but its message stays in strErrorMsg even when this method returns True.
        If Me.AccountType = 2 Then
            '寄售直接
            ChangeAppFlag(lMyInvoiceID, 1)
        End If

        Me.PrintFlag = lMyPrintFlag
        Me.PrintDate = Now()
        Me.InvoiceDate = Now()
        Me.PrintPersonNo = G_objService.LG_GetParaStr(101)

        lRet = Me.SaveToDB
        If Not lRet Then
            strErrorMsg = "发票信息保存失败！"
            Return False
        End If

        SysAccLog.InvoiceLog(Me.G_objService, lMyInvoiceID, "将打印标志修改为" & IIf(lMyPrintFlag = 0, "N", "Y"))
        Return True
    End Function
    ''' <summary>
    ''' 发票作废
    ''' </summary>
    Public Function ChangeDeleteFlag(ByVal lMyInvoiceID As Integer, ByVal lMyDeleteFlag As Integer) As Boolean
        ' Sets the void flag. It refuses when the invoice is transferred, when the user is in
        ' group 38, after first review, after apply, when the invoice is already void, or when any
        ' linked account has OverFlag 1 or more. Once the flag is saved, each linked account's
        ' print flag is reset and logged, and every link is set to -1. Because the flag is saved
        ' before the detach, a detach failure returns False with the flag already stored.
        Dim lRet As Integer
        lRet = Me.LoadFromDB(lMyInvoiceID)
        If Not lRet Then
            strErrorMsg = "发票信息加载失败！"
            Return False
        End If
        If Me.TransFlag >= 1 Then
            strErrorMsg = "发票已传输,不可操作！"
            Return False
        End If
        Dim objRs As ADODB.Recordset, sql As String
        sql = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & G_objService.LG_GetParaStr(101) & "' "
        objRs = Me.G_objService.DB_ExecSelectSQL(sql, False)
        If Not objRs.EOF Then
            If G_objService.SB_MyVal(objRs.Fields("UserGroupNo").Value) = 38 Then
                strErrorMsg = "只允许038(财务组),执行此动作"
                Return False
            End If
        End If
        If Me.FirstSHFlag = 1 Then
            strErrorMsg = "发票已审核,不能直接作废处理！"
            Return False
        End If
        If Me.ApplyFlag = 1 Then
            strErrorMsg = "发票已提交,不能直接作废处理！"
            Return False
        End If
        If Me.DeleteFlag = 1 Then
            strErrorMsg = "发票已作废,相关费用已被移除,不可直接恢复为有效"
            Return False
        End If

        Dim strSQL As String, rds As DataTable

        ' Any linked account with OverFlag at 1 or more blocks the void before anything is
        ' written.
        sql = "select  AccountID from svcAccount where OverFlag>=1 And invoID =" & lMyInvoiceID
        rds = Me.G_objService.DB_ExecSelectSQLTable(sql, False)
        If Not rds Is Nothing Then
            If rds.Rows.Count > 0 Then
                strErrorMsg = "所选中单子包含已销账费用，不允许作废，如数据问题，请联系财务处理！"
                Return False
            End If
        End If

        Me.DeleteFlag = lMyDeleteFlag
        Me.DeleteDate = Now()
        Me.DeletePersonNo = G_objService.LG_GetParaStr(101)

        lRet = Me.SaveToDB
        If Not lRet Then
            strErrorMsg = "发票信息保存失败！"
            Return False
        End If

        '发票作废,费用发票标志回到N
        strSQL = "select distinct AccountID from svcAccount where invoID =" & lMyInvoiceID
        rds = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)

        If Not rds Is Nothing Then
            ' Each account is loaded and saved separately. A failed load or save skips that
            ' account's log entry but does not stop the loop or the method.
            For I As Integer = 0 To rds.Rows.Count - 1
                Dim Acc As SvcAccount = New SvcAccount
                Acc.SetService(Me.G_objService)
                If Acc.LoadFromDB(Me.G_objService.SB_MyVal(rds.Rows(I).Item("AccountID").ToString)) Then
                    Acc.PrintFlag = 0
                    Acc.PrintDate = "1900-01-01 00:00:00.000"
                    Acc.PrintPersonNo = ""
                    If Acc.SaveToDB Then
                        SysAccLog.AccountLog(Me.G_objService, Me.G_objService.SB_MyVal(rds.Rows(I).Item("AccountID").ToString), "发票作废将费用开票标志修改为N")
                    End If
                End If

            Next
        End If

        Dim strRTN As String
        strRTN = ""
        ' The detach follows the same link choice as RecalculateInvoice: svcOrderfee.InvoiceID for
        ' InnerType 170, SvcAccount.InvoID for other types. The invoice totals are not
        ' recalculated here.
        If Me.InnerType = 170 Then
            strRTN = "Update svcOrderfee set InvoiceID=-1 where InvoiceID=" & lMyInvoiceID
            lRet = Me.G_objService.DB_ExecUpdateSQL(strRTN, False)
            If lRet = False Then
                strErrorMsg = "费用明细脱离失败,请记住当前发票流水,联系系统管理员！"
                Return False
            End If
        Else
            strRTN = "Update SvcAccount set InvoID=-1 where InvoID=" & lMyInvoiceID
            lRet = Me.G_objService.DB_ExecUpdateSQL(strRTN, False)
            If lRet = False Then
                strErrorMsg = "费用明细脱离失败,请记住当前发票流水,联系系统管理员！"
                Return False
            End If
        End If


        SysAccLog.InvoiceLog(Me.G_objService, lMyInvoiceID, "将作废标志修改为" & IIf(lMyDeleteFlag = 0, "N", "Y"))
        Return True
    End Function
    ''' <summary>
    ''' Sets the receive flag, with the same group-38 and transfer checks as ChangePrintFlag. No
    ''' apply or print state is required.
    ''' </summary>
    Public Function ChangeReceiveFlag(ByVal lMyInvoiceID As Integer, ByVal lMyReceiveFlag As Integer) As Boolean

        Dim lRet As Integer
        Dim objRsTemp As ADODB.Recordset
        Dim strSQL As String
        lRet = Me.LoadFromDB(lMyInvoiceID)
        If Not lRet Then
            strErrorMsg = "发票信息加载失败！"
            Return False
        End If

        strSQL = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & G_objService.LG_GetParaStr(101) & "' "
        objRsTemp = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not objRsTemp.EOF Then
            If G_objService.SB_MyVal(objRsTemp.Fields("UserGroupNo").Value) = 38 Then
                strErrorMsg = "对不起，你的权限只读无法操作哦，喵~"
                Return False
            End If
        End If
        If Me.TransFlag >= 1 Then
            strErrorMsg = "发票已锁定不可操作！"
            Return False
        End If
        Me.ReceiveFlag = lMyReceiveFlag
        Me.ReceiveDate = Now()
        Me.ReceivePersonNo = G_objService.LG_GetParaStr(101)

        lRet = Me.SaveToDB
        If Not lRet Then
            strErrorMsg = "发票信息保存失败！"
            Return False
        End If

        SysAccLog.InvoiceLog(Me.G_objService, lMyInvoiceID, "将签收标志修改为" & IIf(lMyReceiveFlag = 0, "N", "Y"))
        Return True
    End Function
    ''' <summary>
    ''' Sets the transfer flag. Only the group-38 test applies, so the flag can be changed in any
    ''' other invoice state, including back to 0.
    ''' </summary>
    Public Function ChangeTransFlag(ByVal lMyInvoiceID As Integer, ByVal lMyTransFlag As Integer) As Boolean

        Dim lRet As Integer
        Dim objRsTemp As ADODB.Recordset
        Dim strSQL As String
        lRet = Me.LoadFromDB(lMyInvoiceID)
        If Not lRet Then
            strErrorMsg = "发票信息加载失败！"
            Return False
        End If
        strSQL = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & G_objService.LG_GetParaStr(101) & "' "
        objRsTemp = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not objRsTemp.EOF Then
            If G_objService.SB_MyVal(objRsTemp.Fields("UserGroupNo").Value) = 38 Then
                strErrorMsg = "对不起，你的权限只读无法操作哦，喵~"
                Return False
            End If
        End If

        Me.TransFlag = lMyTransFlag
        Me.TransDate = Now()
        Me.TransPersonNo = G_objService.LG_GetParaStr(101)

        lRet = Me.SaveToDB
        If Not lRet Then
            strErrorMsg = "发票信息保存失败！"
            Return False
        End If

        SysAccLog.InvoiceLog(Me.G_objService, lMyInvoiceID, "将传输标志修改为" & IIf(lMyTransFlag = 0, "N", "Y"))
        Return True
    End Function
    ''' <summary>
    ''' Returns False when another non-void invoice already uses the given number in AccountCode.
    ''' Stored codes are right-trimmed, and nulls read as "", before the comparison. A positive
    ''' lmyinvID excludes that invoice, so it can keep its own number. An empty code always passes,
    ''' and rows with a null DeleteFlag fail the &lt;&gt;1 test and are not counted.
    ''' </summary>
    Public Function invCode(ByVal code As String, ByVal lmyinvID As Integer) As Boolean
        Dim rs As DataTable
        Dim SQL As String

        If lmyinvID > 0 Then
            SQL = "select AccountCode from SvcInvoice where DeleteFlag<>1 and ISNULL(RTRIM(accountcode),'')='" & Replace(code, "'", "''") & "' and InvoiceID <>" & lmyinvID
            rs = Me.G_objService.DB_ExecSelectSQLTable(SQL, False)
        Else
            SQL = "select AccountCode from SvcInvoice where DeleteFlag<>1 and ISNULL(RTRIM(accountcode),'')='" & Replace(code, "'", "''") & "' "
            rs = Me.G_objService.DB_ExecSelectSQLTable(SQL, False)
        End If
        If rs.Rows.Count > 0 Then
            Me.G_objService.Sys_WriteDebug("x", 1)
            If code <> "" Then
                Me.strErrorMsg = "发票号填写重复，请仔细检查"
                Return False
            End If

        End If

        Return True

    End Function
    ''' <summary>
    ''' Creates a reversal from lMyInvoiceID. Me is loaded, given a new code, negated totals,
    ''' OldInvoID and lTransFlag, and saved. The printed lines are copied to the new ID with negated
    ''' amounts, and each linked fee is saved once as a negated, confirmed item on the new ID
    ''' (category 1) and once as an open, unconfirmed item (category 2). Returns the new ID, 0 when
    ''' the load fails or TransFlag is already 2, and -1 when the save fails, in which case nothing
    ''' else is written.
    ''' </summary>
    Public Function MakeReverseInvo(ByVal lMyInvoiceID As Integer, Optional ByVal lTransFlag As Integer = 2) As Integer
        Dim lRet As Integer
        Dim curInvoiceID As Integer = -1
        lRet = Me.LoadFromDB(lMyInvoiceID)
        If Not lRet Then
            strErrorMsg = "发票信息加载失败！"
            Return 0
        End If

        If Me.TransFlag = 2 Then
            strErrorMsg = "发票已经红冲，不可操作！"
            Return 0
        End If

        ' Me still holds the source invoice's values here, so the saved record inherits its
        ' object, currency, direction and header, and only the listed fields change. Example:
        ' totals of 500, 3500 and 30 become -500, -3500 and -30.
        Me.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
        Me.InvoiceCode = FlowNo()
        Me.LatestPersonNo = G_objService.LG_GetParaStr(101)
        Me.AccountCode = ""
        Me.LatestDate = System.DateTime.Now
        Me.InvoiceDate = System.DateTime.Now
        Me.TotalFeeAmount = Me.TotalFeeAmount * -1
        Me.OverFeeAmount = Me.OverFeeAmount * -1
        Me.TotalTaxAmount = Me.TotalTaxAmount * -1
        Me.ConNote = ""
        Me.OldInvoID = lMyInvoiceID
        Me.TransFlag = lTransFlag
        Me.ChkNoteFlowCode = ""
        '先创建新发票Begin
        lRet = Me.SaveToDB
        If lRet = True Then
            curInvoiceID = Me.InvoiceID
        End If
        '新发票创建完毕End

        '添加旧发票费用Begin
        If curInvoiceID > 0 Then
            ' One SvcInvoiceFee object serves every row. Each LoadFromDB replaces its contents,
            ' and the invoice ID and signs are changed before each save. Example: FeeAmount 200,
            ' Unit 4, PrintAmount 200 and TaxAmount 12 are saved as -200, -4, -200 and -12.
            Dim oNewInvoiceFee As SvcInvoiceFee = New SvcInvoiceFee
            Dim strSQLInvoiceFee As String = "select InvoiceFeeID from SvcInvoiceFee where InvoiceID=" & lMyInvoiceID, dt As DataTable

            Dim dr As DataRow, lInvoiceFeeID As Integer

            dt = Me.G_objService.DB_ExecSelectSQLTable(strSQLInvoiceFee, False)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    oNewInvoiceFee.SetService(Me.G_objService)

                    For Each dr In dt.Rows
                        lInvoiceFeeID = Me.G_objService.SB_MyVal(dr("InvoiceFeeID"))
                        If oNewInvoiceFee.LoadFromDB(lInvoiceFeeID) Then

                            oNewInvoiceFee.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
                            oNewInvoiceFee.InvoiceID = curInvoiceID
                            oNewInvoiceFee.FeeAmount = oNewInvoiceFee.FeeAmount * -1
                            oNewInvoiceFee.Unit = oNewInvoiceFee.Unit * -1
                            oNewInvoiceFee.PrintAmount = oNewInvoiceFee.PrintAmount * -1
                            oNewInvoiceFee.TaxAmount = oNewInvoiceFee.TaxAmount * -1
                            oNewInvoiceFee.MakingDate = Now()
                            oNewInvoiceFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                            oNewInvoiceFee.SaveToDB()
                        End If
                    Next
                End If
            End If

            Dim oAccountOld As FinFee, oAccountNew As FinFee
            oAccountOld = New FinFee
            oAccountNew = New FinFee
            ' The query returns OrderFeeID values. Both FinFee objects are loaded by those IDs, as
            ' MakeChkNote also does.
            Dim strSqlAcc As String = "select SvcOrderFee.OrderFeeID from SvcAccount inner join SvcOrderFee on SvcOrderFee.AccountID =SvcAccount.AccountID and InvoID =" & lMyInvoiceID
            Dim dtAcc As DataTable
            Dim lOldAccountID As Integer
            Dim tRowAcc As DataRow
            dtAcc = Me.G_objService.DB_ExecSelectSQLTable(strSqlAcc, False)
            If Not dtAcc Is Nothing Then
                If dtAcc.Rows.Count > 0 Then
                    oAccountOld.SetService(Me.G_objService)
                    oAccountNew.SetService(Me.G_objService)
                    For Each tRowAcc In dtAcc.Rows
                        lOldAccountID = Me.G_objService.SB_MyVal(tRowAcc("OrderFeeID"))

                        ' AccFeeCategoryType is set to 1 through SQL before the record objects
                        ' load the account, and it is set again on oAccountOld below.
                        Me.G_objService.DB_ExecUpdateSQL("update SvcAccount set AccFeeCategoryType =1 from  SvcOrderFee inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID and SvcOrderFee.OrderFeeID =" & lOldAccountID, False)


                        If oAccountOld.LoadFromDB(lOldAccountID) Then

                            ' The negated item goes on the new invoice as confirmed and printed.
                            ' Its payment, settlement, check-number and lock fields are reset, and
                            ' OldInvoID points to the source invoice.
                            oAccountOld.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
                            oAccountOld.Obj_Acc.InvoID = curInvoiceID
                            oAccountOld.Obj_Acc.TotalFeeAmount = oAccountOld.Obj_Acc.TotalFeeAmount * -1
                            oAccountOld.Obj_Acc.UnitPrice = oAccountOld.Obj_Acc.UnitPrice * -1
                            oAccountOld.Obj_Acc.OverFeeAmount = 0
                            oAccountOld.Obj_Acc.AccVoucherID = -1
                            oAccountOld.Obj_Acc.MakingDate = Now()
                            oAccountOld.Obj_Acc.ConfirmFlag = 1
                            oAccountOld.Obj_Acc.ConfirmPersonNo = G_objService.LG_GetParaStr(101)
                            oAccountOld.Obj_Acc.ConfirmDate = Now()

                            oAccountOld.Obj_Acc.CHKNumber = ""
                            oAccountOld.Obj_Acc.PayFlag = 0
                            oAccountOld.Obj_Acc.PayPersonNo = ""
                            oAccountOld.Obj_Acc.PayDate = "1900-01-01"
                            oAccountOld.Obj_Acc.PaidAmount = 0
                            oAccountOld.Obj_Acc.APANumber = ""
                            oAccountOld.Obj_Acc.PrintFlag = 1
                            oAccountOld.Obj_Acc.PrintPersonNo = G_objService.LG_GetParaStr(101)
                            oAccountOld.Obj_Acc.PrintDate = Now()
                            oAccountOld.Obj_Acc.OverFlag = 0
                            oAccountOld.Obj_Acc.OverPersonNo = ""
                            oAccountOld.Obj_Acc.OverDate = "1900-01-01"
                            oAccountOld.Obj_Acc.LockFeeDate = "1900-01-01"
                            oAccountOld.Obj_Acc.FinOverFlag = 0
                            oAccountOld.Obj_Acc.FinOverPersonNo = ""
                            oAccountOld.Obj_Acc.FinOverDate = "1900-01-01"
                            oAccountOld.Obj_Acc.AccFeeCategoryType = 1
                            oAccountOld.Obj_Acc.OldInvoID = lMyInvoiceID
                            oAccountOld.SaveToDBNew()
                        End If

                        ' Loaded after oAccountOld was saved, then reset to an open state: no
                        ' invoice, and not confirmed, printed, checked, paid or settled. It gets
                        ' category 2 and OldInvoID set to the source invoice, while TotalFeeAmount
                        ' and UnitPrice are left as loaded.
                        If oAccountNew.LoadFromDB(lOldAccountID) Then

                            '创建一笔新的费用
                            oAccountNew.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
                            oAccountNew.Obj_Acc.InvoID = -1
                            oAccountNew.Obj_Acc.AccVoucherID = -1
                            oAccountNew.Obj_Acc.OverFeeAmount = 0
                            oAccountNew.Obj_Acc.ConfirmFlag = 0
                            oAccountNew.Obj_Acc.ConfirmPersonNo = ""
                            oAccountNew.Obj_Acc.ConfirmDate = "1900-01-01"
                            oAccountNew.Obj_Acc.PrintFlag = 0
                            oAccountNew.Obj_Acc.PrintPersonNo = ""
                            oAccountNew.Obj_Acc.PrintDate = "1900-01-01"
                            oAccountNew.Obj_Acc.OverFlag = 0
                            oAccountNew.Obj_Acc.OverPersonNo = ""
                            oAccountNew.Obj_Acc.OverDate = "1900-01-01"
                            oAccountNew.Obj_Acc.LockFeeDate = "1900-01-01"
                            oAccountNew.Obj_Acc.CHKNumber = ""
                            oAccountNew.Obj_Acc.CheckFlag = 0
                            oAccountNew.Obj_Acc.CheckPersonNo = ""
                            oAccountNew.Obj_Acc.CheckDate = "1900-01-01"
                            oAccountNew.Obj_Acc.PayFlag = 0
                            oAccountNew.Obj_Acc.PayPersonNo = ""
                            oAccountNew.Obj_Acc.PayDate = "1900-01-01"
                            oAccountNew.Obj_Acc.PaidAmount = 0
                            oAccountNew.Obj_Acc.MakingDate = Now()
                            oAccountNew.Obj_Acc.APANumber = ""
                            oAccountNew.Obj_Acc.FinOverFlag = 0
                            oAccountNew.Obj_Acc.FinOverPersonNo = ""
                            oAccountNew.Obj_Acc.FinOverDate = "1900-01-01"
                            oAccountNew.Obj_Acc.AccFeeCategoryType = 2
                            oAccountNew.Obj_Acc.OldInvoID = lMyInvoiceID
                            oAccountNew.SaveToDBNew()

                        End If
                    Next
                End If
            End If


        End If
        Return curInvoiceID

    End Function

    ''' <summary>
    ''' Checks whether the invoice allows the operation given by lOPType: 0 for sending, any other
    ''' value for the second operation. The reason is returned in strErrMsg, not in strErrorMsg.
    ''' </summary>
    Public Function ChkSend(ByVal lMyInvoiceID As Integer, ByVal lOPType As Integer, Optional ByRef strErrMsg As String = "") As Boolean
        Dim lRet As Integer, lngAccountID As Integer

        lngAccountID = -1

        lRet = Me.LoadFromDB(lMyInvoiceID)
        If Not lRet Then
            strErrMsg = "发票信息加载失败！"
            Return False
        End If

        ' Both conditions must hold for a refusal. Type 1 with direction 1 passes, type 1 with
        ' direction 0 is refused, and any type-0 invoice passes whatever its direction.
        If Not Me.InvoiceType = 0 And Not Me.CreditDebitType = 1 Then
            strErrMsg = "发票类型(收付标志不符合要求, 请检查)!"
            Return False
        End If

        If Me.ApplyFlag = 0 Then
            strErrMsg = "未开票！"
            Return False
        End If

        If Me.DeleteFlag = 1 Then
            strErrMsg = "发票已作废！"
            Return False
        End If


        ' For lOPType 0, only an invoice with TransFlag 1 and SendType 1 is refused. For any other
        ' lOPType, TransFlag 0 is refused, and so is TransFlag 2 with SendType 1.
        If lOPType = 0 Then
            If Me.TransFlag = 1 And Me.SendType = 1 Then
                strErrMsg = "发票已发送成功！"
                Return False
            End If
        Else
            If Me.TransFlag = 0 Then
                strErrMsg = "未发送税金报文！"
                Return False
            End If
            If Me.TransFlag = 2 And Me.SendType = 1 Then
                strErrMsg = "已发送红冲！"
                Return False
            End If

        End If
        Return True
    End Function

    ''' <summary>
    ''' For lOPType 0, splits a large invoice's amount into SvcInvoiceDtl rows of at most 99000
    ''' each. For any other value, copies the rows of the invoice named by OldInvoID with negated
    ''' amounts. Amounts below 100000 in absolute value are refused.
    ''' </summary>
    Public Function LargeBillToDtl(ByVal oInvo As Fennoza.AWFinMain.SvcInvoice, ByVal lOPType As Integer) As Boolean
        Dim lNum As Integer, i As Integer, oInvoiceDtl As SvcInvoiceDtl, dt As DataTable, strSQL As String
        oInvoiceDtl = New SvcInvoiceDtl
        oInvoiceDtl.SetService(Me.G_objService)

        If Math.Abs(oInvo.TotalFeeAmount) < 100000 Then
            strErrorMsg = "金额小于10w!"
            Return False
        End If

        ' Example: 250000 gives lNum = Fix(250000 / 99000) = 2. The loop runs for i = 0, 1 and 2
        ' and writes 52000 (250000 Mod 99000) and then 99000 twice, 250000 in all. At exactly
        ' 100000, lNum is 1 and the rows are 1000 and 99000; when the amount is an exact multiple
        ' of 99000, the i = 0 row is 0.
        lNum = CInt(Fix((System.Math.Abs(oInvo.TotalFeeAmount)) / 99000))

        If lOPType = 0 Then
            '蓝发票
            For i = 0 To lNum
                ' The same detail object is reused for every row. The invoice, flow number,
                ' currency and amount are set again each time, and GetDtlFlowNo is asked for a
                ' number for each row.
                oInvoiceDtl.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
                oInvoiceDtl.InvoiceID = oInvo.InvoiceID
                oInvoiceDtl.InvoiceDtlFlowNo = oInvoiceDtl.GetDtlFlowNo
                oInvoiceDtl.DtlCurrencyType = oInvo.CurrencyType

                If i = 0 Then
                    oInvoiceDtl.DtlFeeAmount = System.Math.Abs(oInvo.TotalFeeAmount) Mod 99000
                Else
                    oInvoiceDtl.DtlFeeAmount = 99000
                End If

                ' The print name comes from the invoice's first SvcInvoiceFee row, read through
                ' Rows(0), so at least one such row must exist. The fixed name is used only when
                ' the query returns no table.
                strSQL = "select PrintFeeName from SvcInvoiceFee where InvoiceID =" & oInvo.InvoiceID
                dt = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
                If Not dt Is Nothing Then
                    oInvoiceDtl.DtlFeeTypeName = Me.G_objService.SB_MyTrim(dt.Rows(0)("PrintFeeName"))
                Else
                    oInvoiceDtl.DtlFeeTypeName = "*经纪代理服务*代理国际运费"
                End If

                oInvoiceDtl.SaveToDB()
            Next
        Else
            '红发票
            If oInvo.OldInvoID < 0 Then
                strErrorMsg = "红冲发票明细生成失败"
                Return False
            End If
            strSQL = "select  * from  SvcInvoiceDtl where InvoiceID =" & oInvo.OldInvoID

            dt = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)

            If Not dt Is Nothing Then
                For i = 0 To dt.Rows.Count - 1
                    If oInvoiceDtl.LoadFromDB(Me.G_objService.SB_MyVal(dt.Rows(i)("InvoiceDtlID").ToString)) = True Then
                        oInvoiceDtl.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
                        oInvoiceDtl.InvoiceID = oInvo.InvoiceID
                        oInvoiceDtl.InvoiceDtlFlowNo = oInvoiceDtl.GetDtlFlowNo
                        oInvoiceDtl.DtlCurrencyType = oInvo.CurrencyType
                        ' The amount is negated. The source row's FPDM and FPHM move to YFPDM and
                        ' YFPHM, and FPDM and FPHM are cleared for the new row.
                        oInvoiceDtl.DtlFeeAmount = oInvoiceDtl.DtlFeeAmount * -1
                        oInvoiceDtl.YFPDM = oInvoiceDtl.FPDM
                        oInvoiceDtl.YFPHM = oInvoiceDtl.FPHM
                        oInvoiceDtl.FPDM = ""
                        oInvoiceDtl.FPHM = ""
                        oInvoiceDtl.SaveToDB()
                    End If
                Next
            End If

        End If

        Return True
    End Function
    ''' <summary>
    ''' Stamps the invoice ID on the accounts of the listed order fees, rebuilds the printed lines
    ''' one per account, and then recalculates the totals. lDBType is passed on as
    ''' RecalculateInvoice's lChangeDirectFlag. Accounts that already have an invoice are not
    ''' filtered here; ManyAccountInInvoice runs ChkFeeToInvo first, which refuses them.
    ''' </summary>
    Public Function MakInvoice(ByVal strFeeIDs As String, ByVal lMyInvoID As Integer, ByVal lDBType As Integer) As Boolean
        Dim strUpdateSQL As String, lRet As Integer
        strFeeIDs = FormatIDList(strFeeIDs)
        strUpdateSQL = "update SvcAccount set  SvcAccount.InvoID =" & lMyInvoID & " from SvcOrderFee "
        strUpdateSQL = strUpdateSQL & " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID "
        strUpdateSQL = strUpdateSQL & " And  SvcOrderFee.OrderFeeID in (" & strFeeIDs & ")"
        Me.G_objService.DB_ExecUpdateSQL(strUpdateSQL, False)

        lRet = Me.InvoiceAccToInvoiceFee(lMyInvoID)
        If Not lRet Then
            strErrorMsg = "生成打印明细失败"
            Return False
        End If

        lRet = Me.RecalculateInvoice(lMyInvoID, lDBType)
        If Not lRet Then
            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' Same as MakInvoice, but the printed lines are built by InvoiceAccToInvoiceFeeNew, grouped
    ''' instead of one per account.
    ''' </summary>
    Public Function MakInvoiceNew(ByVal strFeeIDs As String, ByVal lMyInvoID As Integer, ByVal lDBType As Integer) As Boolean
        Dim strUpdateSQL As String, lRet As Integer
        strFeeIDs = FormatIDList(strFeeIDs)
        strUpdateSQL = "update SvcAccount set  SvcAccount.InvoID =" & lMyInvoID & " from SvcOrderFee "
        strUpdateSQL = strUpdateSQL & " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID "
        strUpdateSQL = strUpdateSQL & " And  SvcOrderFee.OrderFeeID in (" & strFeeIDs & ")"
        Me.G_objService.DB_ExecUpdateSQL(strUpdateSQL, False)

        lRet = Me.InvoiceAccToInvoiceFeeNew(lMyInvoID)
        If Not lRet Then
            strErrorMsg = "生成打印明细失败"
            Return False
        End If

        lRet = Me.RecalculateInvoice(lMyInvoID, lDBType)
        If Not lRet Then
            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' Checks order fees before invoicing and collects every rule that fails: exchange rate 0, more
    ''' than one currency, more than one fee object, any non-zero InnerFeeType, or any account that
    ''' already has an invoice. Each reason ends in &lt;BR&gt;, and a common heading is put in front
    ''' when any were found, so one call reports all problems. Fees whose AccountID is -1 or lower
    ''' are not looked at by the queries.
    ''' </summary>
    Public Function ChkFeeToInvo(ByVal strFeeIDs As String, ByVal lAccountType As Integer, ByVal lCurrtype As Integer, ByVal ExchRate As Decimal) As Boolean
        Dim strSQL As String, objRs As ADODB.Recordset
        strFeeIDs = FormatIDList(strFeeIDs)
        If strFeeIDs.Length <= 0 Then
            strErrorMsg = "无有效费用，不能开票"
            Return False
        End If
        strSQL = ""
        strErrorMsg = ""
        If ExchRate = 0 Then
            strErrorMsg = strErrorMsg & "汇率不能为0<BR>"
        End If

        strSQL = "select SvcAccount.CurrencyType from SvcOrderFee "
        strSQL = strSQL & " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID"
        strSQL = strSQL & " And SvcOrderFee.AccountID>-1 "
        strSQL = strSQL & " And  SvcOrderFee.OrderFeeID in (" & strFeeIDs & ")"
        strSQL = strSQL & " Group By SvcAccount.CurrencyType "
        objRs = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Grouping by currency returns one row per distinct value, so a count above 1 means the
        ' fees mix currencies. The FeeObjectNo check below works the same way.
        If objRs.RecordCount > 1 Then
            strErrorMsg = strErrorMsg & "费用币制不一致<BR>"
        End If
        strSQL = "select SvcAccount.FeeObjectNo from SvcOrderFee "
        strSQL = strSQL & " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID"
        strSQL = strSQL & " And SvcOrderFee.AccountID>-1 "
        strSQL = strSQL & " And  SvcOrderFee.OrderFeeID in (" & strFeeIDs & ")"
        strSQL = strSQL & " Group By SvcAccount.FeeObjectNo "
        objRs = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRs.RecordCount > 1 Then
            strErrorMsg = strErrorMsg & "费用对象未统一<BR>"
        End If
        strSQL = "select SvcAccount.InnerFeeType from SvcOrderFee "
        strSQL = strSQL & " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID"
        strSQL = strSQL & " And SvcOrderFee.AccountID>-1 And SvcAccount.InnerFeeType<>0 "
        strSQL = strSQL & " And  SvcOrderFee.OrderFeeID in (" & strFeeIDs & ")"
        objRs = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRs.RecordCount > 0 Then
            strErrorMsg = strErrorMsg & "费用不是外部结算类型<BR>"
        End If

        strSQL = "select SvcAccount.InvoID from SvcOrderFee "
        strSQL = strSQL & " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID"
        strSQL = strSQL & " And SvcOrderFee.AccountID>-1 And SvcAccount.InvoID>0 "
        strSQL = strSQL & " And  SvcOrderFee.OrderFeeID in (" & strFeeIDs & ")"
        objRs = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRs.RecordCount > 0 Then
            strErrorMsg = strErrorMsg & "费用已开票<BR>"
        End If
        If strErrorMsg.Length > 0 Then
            strErrorMsg = "请检查所选费用！<BR>" & strErrorMsg
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Dsv开票
    ''' </summary>
    Public Function DSVsetInvoice(ByVal strFeeIDs As String, ByVal ObjectNo As String, Optional ByRef lInvoID As Integer = -1) As Boolean
        ' BRIVEVIO invoicing in one pass. It refuses if any fee is already invoiced, creates or reuses
        ' a reconciliation statement, and creates a submitted invoice for ObjectNo. It then marks
        ' the house bills, links the accounts, computes totals and collapses the printed lines
        ' into one line with a fixed name.
        Dim drs As ADODB.Recordset, strSQL As String
        ' The customer record supplies the name, tax code and bank details, and its EMail3 field
        ' is used as the tax address.
        Dim objMT As LanleTec.MTObject = New LanleTec.MTObject
        strFeeIDs = FormatIDList(strFeeIDs)

        objMT.SetService(Me.G_objService)
        '客户信息加载
        If Not objMT.LoadFromDB(ObjectNo) Then
            strErrorMsg = objMT.ErrorMessage
            Return False
        End If
        '查看是否开具过发票
        strSQL = ""
        strSQL = "select InvoID from SvcAccount "
        strSQL = strSQL & " inner join SvcOrderFee on SvcOrderFee.AccountID=SvcAccount.AccountID "
        strSQL = strSQL & " and SvcAccount.InvoID >0"
        strSQL = strSQL & " and SvcOrderFee.OrderFeeID in(" & strFeeIDs & ")"
        drs = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        ' When any selected fee already has an invoice, that invoice's ID is handed back through
        ' lInvoID along with the failure.
        If Not drs.EOF Then
            lInvoID = Me.G_objService.SB_MyVal(drs.Fields("InvoID").Value)
            strErrorMsg = "当前费用已生成发票"
            Return False
        End If

        '生成对账单
        Dim strCkhlowNo As String
        strCkhlowNo = ""
        ' Called with currency 0 and rate 1. MakeChkNote hands back the existing statement number
        ' when any selected fee is already checked, otherwise a new one, and that number is stored
        ' on the invoice below.
        If MakeChkNote(strFeeIDs, 0, 1, ObjectNo, strCkhlowNo) = False Then
            strErrorMsg = "生成对账单失败！"
            Return False
        End If

        Dim lHblID As Integer
        ' GetHBLID gives -1 unless every fee shares one house bill, and in that case HBillID is
        ' stored as -1.
        lHblID = GetHBLID(strFeeIDs)
        Me.ClearData(False)
        Me.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
        Me.TaxRate = 1000
        Me.InvoiceCode = FlowNo()
        Me.HBillID = lHblID
        Me.CreditDebitType = 1
        Me.InvoiceType = 0
        Me.USDExchangeRate = 1
        Me.AccountObjectNo = ObjectNo
        Me.OverObject = ObjectNo
        Me.ObjectName = objMT.ObjectNameC
        Me.TaxCode = objMT.TaxCode
        Me.TaxAddress = objMT.EMail3
        Me.RMBBankCode = objMT.RMBBankCode
        Me.RMBBankName = objMT.RMBBankName
        Me.CurrencyType = 0
        Me.DepartmentNo = "UTC"
        Me.MakingPersonNo = G_objService.LG_GetParaStr(101)
        Me.MakingDate = Now()
        Me.LatestPersonNo = G_objService.LG_GetParaStr(101)
        Me.LatestDate = Now()
        Me.BRIVEVIOType = 1
        Me.ChkNoteFlowCode = strCkhlowNo
        Me.InvoModeFlag = 2
        Me.ApplyFlag = 1
        Me.ApplyDate = Now()
        Me.ApplyPersonNo = G_objService.LG_GetParaStr(101)

        Dim objHBL As DorneZo.SvcHBill = New DorneZo.SvcHBill
        objHBL.SetService(Me.G_objService)
        ' Header fields come from the house bill only when it loads; otherwise they stay as
        ' ClearData left them.
        If objHBL.LoadFromDB(lHblID) Then
            Me.VessleName = objHBL.VessleName
            Me.Voyage = objHBL.Voyage
            Me.VoyageDate = objHBL.ATADate
            Me.DRCode = objHBL.MBLCode
            Me.JOBNO = objHBL.MasterCode
            Me.InvoHBLCode = objHBL.CusBLCode
            Me.InvoiceNote = objHBL.CusBLCode
        End If

        ' The invoice must be saved before the batch update below, so that Me.InvoiceID is there
        ' to stamp on the accounts.
        If Not Me.SaveToDB Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If

        objHBL.AllowInvoFlag = 1
        objHBL.AllowInvoDate = Now()
        objHBL.AllowInvoPersonNo = G_objService.LG_GetParaStr(101)
        objHBL.ShipperNo = ObjectNo
        objHBL.SaveToDB()
        Dim strUpdateSQL As String
        ' One batch sends two statements separated by a line break. The first sets FeeObjectNo and
        ' InvoID on the selected accounts; the second sets ShipperNo and the allow-invoice fields
        ' on every house bill those accounts belong to. Quotes in ObjectNo are doubled, and the
        ' fee IDs were already cleaned by FormatIDList.
        strUpdateSQL = "update SvcAccount set SvcAccount.FeeObjectNo='" + Replace(ObjectNo, "'", "''") & "',SvcAccount.InvoID =" & Me.InvoiceID & " from SvcOrderFee "
        strUpdateSQL = strUpdateSQL & " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID "
        strUpdateSQL = strUpdateSQL & " And  SvcOrderFee.OrderFeeID in (" & strFeeIDs & ")" & vbCrLf
        strUpdateSQL = strUpdateSQL & " Update SvcHBill set ShipperNo='" & Replace(ObjectNo, "'", "''") & "',AllowInvoFlag=1,AllowInvoDate='" & Now() & "',AllowInvoPersonNo='" & G_objService.LG_GetParaStr(101) & "'"
        strUpdateSQL = strUpdateSQL & " from SvcOrderFee "
        strUpdateSQL = strUpdateSQL & " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID"
        strUpdateSQL = strUpdateSQL & " inner join SvcHBill on SvcHBill.HBillID =SvcAccount.HBillID "
        strUpdateSQL = strUpdateSQL & " And  SvcOrderFee.OrderFeeID in (" & strFeeIDs & ")" & vbCrLf
        G_objService.DB_ExecUpdateSQL(strUpdateSQL, False)
        '以下是金额写入
        If Not RecalculateInvoice(Me.InvoiceID, 1) Then
            Return False
        End If
        ' Lines are first built one per account with the fixed print name, then collected by ID
        ' and merged.
        If Not InvoiceAccToInvoiceFee(Me.InvoiceID, "*经纪代理服务*代理国际运费") Then
            strErrorMsg = "生成打印明细失败"
            Return False
        End If


        strSQL = ""
        strSQL = "select InvoiceFeeID,InvoiceID from SvcInvoiceFee where InvoiceID=" & Me.InvoiceID
        Dim lRs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL, False), lIDStr As String
        lIDStr = ""
        ' Collects the new line IDs as "a,b,c," and trims the last comma. MergeInviceFeeAllAsOne
        ' then sums those lines into one and deletes the originals.
        While Not lRs.EOF
            lIDStr = lIDStr & Me.G_objService.SB_MyVal(lRs.Fields("InvoiceFeeID").Value) & ","
            lRs.MoveNext()
        End While
        If lIDStr.Length > 0 Then
            lIDStr = Left(lIDStr, lIDStr.Length - 1)
            If Not MergeInviceFeeAllAsOne(lIDStr, "*经纪代理服务*代理国际运费") Then
                strErrorMsg = "生成打印明细合并失败"
                Return False
            End If
        End If

        ' With no lines, the ID list is empty, and MergeInviceFeeAllAsOne returns False at its
        ' first check. This branch therefore ends the method with False whenever
        ' InvoiceAccToInvoiceFee produced no line.
        If lIDStr.Length = 0 AndAlso Not MergeInviceFeeAllAsOne("", "*经纪代理服务*代理国际运费", Me.InvoiceID) Then
            strErrorMsg = "生成打印明细失败"
            Return False
        End If
        lInvoID = Me.InvoiceID

        Return True
    End Function
    ''' <summary>
    ''' Returns the house bill shared by all listed order fees, or -1 when they span several house
    ''' bills or none match. Fees from bills 10 and 10 give 10; fees from bills 10 and 11 give -1.
    ''' </summary>
    Private Function GetHBLID(ByVal strFeeIDs As String) As Integer
        Dim dt As DataTable, dr As DataRow
        GetHBLID = -1
        Dim strSQL As String
        strSQL = "select distinct HBillID from SvcOrderFee where OrderFeeID in(" & FormatIDList(strFeeIDs) & ")"
        dt = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not dt Is Nothing Then
            If dt.Rows.Count = 1 Then
                dr = dt.Rows(0)
                GetHBLID = Me.G_objService.SB_MyVal(dr("HBillID"))
            End If
        End If
    End Function

    ''' <summary>
    ''' Turns a comma list into a clean list of integers for SQL IN clauses. Each item is trimmed
    ''' and kept only if Integer.TryParse accepts it, then written back in invariant form. " 12, x,3
    ''' ,-4" becomes "12,3,-4", while Nothing, "" or a list with no valid number becomes "". It is
    ''' Shared, so the Shared helpers can use it too.
    ''' </summary>
    Private Shared Function FormatIDList(ByVal strIDs As String) As String
        Dim lstIDs As New System.Collections.Generic.List(Of String)
        Dim lID As Integer
        If strIDs Is Nothing Then
            Return ""
        End If
        For Each strItem As String In strIDs.Split(","c)
            If Integer.TryParse(strItem.Trim(), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, lID) Then
                lstIDs.Add(lID.ToString(System.Globalization.CultureInfo.InvariantCulture))
            End If
        Next
        Return String.Join(",", lstIDs)
    End Function

    ''' <summary>
    ''' Lists the order-fee IDs of every account on a statement, joined by commas with no trailing
    ''' comma. A statement with no matching rows gives "". The method is Shared, so the caller
    ''' passes the service in instead of relying on an instance.
    ''' </summary>
    Public Shared Function GetGetFeeIDsByChkID(ByVal G_objService As SysServer, ByVal lChkID As Integer) As String
        Dim objRs As ADODB.Recordset, lRet As Integer
        Dim strSQL As String, strReturnFeeIDs As String
        strReturnFeeIDs = ""
        strSQL = "select SvcOrderFee.OrderFeeID from SvcCheckNoteDetail "
        strSQL = strSQL & " inner JOIN SvcAccount on SvcCheckNoteDetail.AccountID =SvcAccount.AccountID"
        strSQL = strSQL & " and  SvcCheckNoteDetail.CheckNoteID =" & lChkID
        strSQL = strSQL & " inner JOIN SvcOrderFee on SvcAccount.AccountID=SvcOrderFee.AccountID "
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not objRs.EOF
            strReturnFeeIDs = strReturnFeeIDs & G_objService.SB_MyTrim(objRs.Fields("OrderFeeID").Value) & ","
            objRs.MoveNext()
        Loop
        ' Any non-empty result is at least one digit plus a comma, so a length above 1 means there
        ' is a trailing comma to drop: "5,9," becomes "5,9".
        lRet = strReturnFeeIDs.Length > 1
        If lRet Then
            strReturnFeeIDs = Left(strReturnFeeIDs, strReturnFeeIDs.Length - 1)
        End If
        Return strReturnFeeIDs

    End Function


    ''' <summary>
    ''' 暂不使用
    ''' </summary>
    Public Function CancelInvo(ByVal linvoID As Integer)

        ' Deletes the invoice and its printed lines in one batch, then sets InvoID to -1 on its
        ' accounts. No status flag is checked, and True is returned whatever the statements did.
        ' The function has no As clause, so it returns Object.
        Dim strRTN As String
        strRTN = "Delete SvcInvoiceFee  where InvoiceID=" & linvoID & vbCrLf
        strRTN = strRTN & " Delete SvcInvoice  where InvoiceID=" & linvoID
        Me.G_objService.DB_ExecUpdateSQL(strRTN, False)
        '发票撤销,费用发票标志回到N
        strRTN = "Update SvcAccount set InvoID=-1 Where InvoID=" & linvoID

        Me.G_objService.DB_ExecUpdateSQL(strRTN, False)

        Return True

    End Function

    ''' <summary>
    ''' First-level review. The invoice must be applied and not yet reviewed; the reviewer and time
    ''' are then stamped. When a load or save fails, the base class's message is copied through
    ''' MyBase.ErrorMessage.
    ''' </summary>
    Public Function FirstSH(ByVal lInvoID As Integer) As Boolean
        Dim bln As Boolean
        bln = Me.LoadFromDB(lInvoID)
        If bln = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If Me.ApplyFlag = 0 Then
            strErrorMsg = "未提交开票，不能进行审核操作"
            Return False
        End If

        If Me.FirstSHFlag = 1 Then
            strErrorMsg = "已审核，请勿重复操作"
            Return False
        End If
        Me.FirstSHFlag = 1
        Me.FirstSHPersonNo = G_objService.LG_GetParaStr(101)
        Me.FirstSHTime = Now
        bln = Me.SaveToDB
        If bln = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sets the first review (SHflag 1) or cancels it (SHflag 0), then copies that state to the
    ''' print flag of every linked account. Each account also gets the person, the time, and the
    ''' invoice's AccountCode as its InvoiceCode. Asking for the state the invoice already has is
    ''' refused in both directions.
    ''' </summary>
    Public Function FirstInvSH(ByVal lInvoID As Integer, ByVal SHflag As Integer) As Boolean
        Dim bln As Boolean, I As Integer
        bln = Me.LoadFromDB(lInvoID)
        If bln = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If Me.ApplyFlag = 0 Then
            strErrorMsg = "未提交开票，不能进行审核操作"
            Return False
        End If

        If Me.FirstSHFlag = 1 And SHflag = 1 Then
            strErrorMsg = "已审核，请勿重复操作"
            Return False
        End If
        If Me.FirstSHFlag = 0 And SHflag = 0 Then
            strErrorMsg = "已取消审核，请勿重复操作"
            Return False
        End If

        Dim Acc As SvcAccount
        Dim sql As String, AccData As DataTable

        If SHflag = 1 Then
            Me.FirstSHFlag = 1
            Me.FirstSHPersonNo = G_objService.LG_GetParaStr(101)
            Me.FirstSHTime = Now
            ' InvoiceDate is replaced with the current time only when it is on or before the
            ' cutoff in the CDate literal; later dates are kept.
            If Me.InvoiceDate > CDate("2020-01-01") Then
            Else '台账修改不改制单日期，批量审核时再修改
                Me.InvoiceDate = Now
            End If
        Else
            ' Cancelling is allowed to the user who did the review and to three fixed user
            ' numbers. On cancel, the reviewer fields are overwritten with the cancelling user and
            ' time.
            If Me.FirstSHPersonNo = G_objService.LG_GetParaStr(101) Or G_objService.LG_GetParaStr(101) = "USR-A01" Or G_objService.LG_GetParaStr(101) = "USR-B02" Or G_objService.LG_GetParaStr(101) = "USR-C03" Then

                Me.FirstSHFlag = 0
                Me.FirstSHPersonNo = G_objService.LG_GetParaStr(101)
                Me.FirstSHTime = Now
            Else
                strErrorMsg = "你无权取消审核，请联系相应审核人进行取消审核！"
                Return False
            End If

        End If

        bln = Me.SaveToDB
        If bln = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If

        sql = "select distinct AccountID from svcAccount where invoID =" & lInvoID
        AccData = Me.G_objService.DB_ExecSelectSQLTable(sql, False)

        If Not AccData Is Nothing Then
            ' Each account is saved and logged separately. A failed load or save skips that
            ' account without stopping the loop or changing the return value.
            For I = 0 To AccData.Rows.Count - 1
                Acc = New SvcAccount
                Acc.SetService(Me.G_objService)
                If Acc.LoadFromDB(Me.G_objService.SB_MyVal(AccData.Rows(I).Item("AccountID").ToString)) Then
                    Acc.PrintFlag = SHflag
                    Acc.PrintPersonNo = Me.G_objService.LG_GetParaStr(101)
                    Acc.PrintDate = Now
                    Acc.InvoiceCode = Me.AccountCode
                    If Acc.SaveToDB Then
                        SysAccLog.AccountLog(Me.G_objService, Me.G_objService.SB_MyVal(AccData.Rows(I).Item("AccountID").ToString), "将费用开票标志修改为" & IIf(SHflag = 0, "N", "Y"))
                    End If
                End If
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Second-level review. The first review must be done and a repeat is refused; the reviewer and
    ''' time are then stamped.
    ''' </summary>
    Public Function SecondSH(ByVal lInvoID As Integer) As Boolean
        Dim bln As Boolean
        bln = Me.LoadFromDB(lInvoID)
        If bln = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If Me.FirstSHFlag = 0 Then
            strErrorMsg = "未进行一级审核，不能进行二级审核操作"
            Return False
        End If
        If Me.SecondSHFlag = 1 Then
            strErrorMsg = "已审核，请勿重复操作"
            Return False
        End If
        Me.SecondSHFlag = 1
        Me.SecondSHPersonNo = G_objService.LG_GetParaStr(101)
        Me.SecondSHTime = Now
        bln = Me.SaveToDB
        If bln = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Clears both review flags without any state or permission check. The reviewer names and times
    ''' are left as they were.
    ''' </summary>
    Public Function ReturnSH(ByVal lInvoID As Integer) As Boolean '返回
        Dim bln As Boolean
        bln = Me.LoadFromDB(lInvoID)
        If bln = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Me.FirstSHFlag = 0
        Me.SecondSHFlag = 0
        bln = Me.SaveToDB
        If bln = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Return True
    End Function
    '生成对账单
    Public Function MakeChkNote(ByVal strFeeIDs As String, ByVal lCurrencyType As Integer, ByVal cExchRate As Decimal,
                                ByVal strObjNo As String, ByRef strCheckFlowNo As String) As Boolean

        ' Hands back, through strCheckFlowNo, the statement number for the listed fees. When any
        ' of their accounts already has CheckFlag 1, the first row's number from Fun_FMSCheckNote
        ' is returned and nothing is created. Otherwise a new statement is saved; each fee whose
        ' account is not yet checked gets a detail row, and its account is confirmed and stamped
        ' with the statement number. The statement is then recalculated, and False is returned,
        ' with strCheckFlowNo unchanged, when the statement cannot be saved or recalculated.
        Dim oNewChkNote As SvcCheckNote
        Dim strSQL As String, objRs As ADODB.Recordset
        strFeeIDs = FormatIDList(strFeeIDs)
        strSQL = ""
        '判断是否存在对账单
        strSQL = "select dbo.[Fun_FMSCheckNote](SvcAccount.AccountID,0) CHKNumber from SvcAccount "
        strSQL = strSQL & " inner join SvcOrderFee on SvcOrderFee.AccountID =SvcAccount.AccountID "
        strSQL = strSQL & " and SvcAccount.CheckFlag =1 "
        strSQL = strSQL & " and SvcOrderFee.OrderFeeID in(" & strFeeIDs & ")"
        objRs = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not objRs.EOF Then
            strCheckFlowNo = Me.G_objService.SB_MyTrim(objRs.Fields("CHKNumber").Value)
            Return True
        End If

        oNewChkNote = New SvcCheckNote
        oNewChkNote.SetService(Me.G_objService)
        oNewChkNote.ClearData(False)
        oNewChkNote.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
        oNewChkNote.CheckNoteFlowCode = oNewChkNote.FlowNo(0)
        oNewChkNote.MakingPersonNo = G_objService.LG_GetParaStr(101)
        oNewChkNote.MakingDate = Now()

        ' An empty parameter 100 falls back to "UTC" as the department, the same value
        ' DSVsetInvoice puts on its invoices.
        If Not G_objService.LG_GetParaStr(100) = "" Then
            oNewChkNote.DepartmentNo = G_objService.LG_GetParaStr(100)
        Else
            oNewChkNote.DepartmentNo = "UTC"
        End If

        oNewChkNote.AirSeaType = 0
        oNewChkNote.ImExType = 0
        oNewChkNote.ChkCurrType = lCurrencyType
        oNewChkNote.ChkCdtDbtType = 0
        oNewChkNote.CheckNoteType = 0
        oNewChkNote.CheckObjectNo = strObjNo
        oNewChkNote.ISFMSFlag = 1
        If oNewChkNote.SaveToDB = True Then

            Dim oAcc As SvcCheckNoteDetail
            Dim lFeeID As Integer
            Dim oFinAcc As FinFee
            Dim lRet As Integer
            For i As Integer = 1 To G_objService.SB_SeperateGetCount(strFeeIDs, ",")

                ' SB_SeperateGetItem returns text, which is converted to Integer implicitly on
                ' assignment. The list was cleaned by FormatIDList, so each item is a plain
                ' number.
                lFeeID = G_objService.SB_SeperateGetItem(strFeeIDs, i, ",")
                oFinAcc = New FinFee
                oFinAcc.SetService(G_objService)
                lRet = oFinAcc.LoadFromDB(lFeeID)
                If lRet Then
                    oAcc = New SvcCheckNoteDetail
                    oAcc.SetService(G_objService)
                    oAcc.ClearData(False)
                    oAcc.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatNoChanged
                    oAcc.AccountID = oFinAcc.Obj_Acc.AccountID
                    oAcc.CheckNoteID = oNewChkNote.CheckNoteID
                    oAcc.CurrencyType = oFinAcc.Obj_Acc.CurrencyType
                    oAcc.ExchRate = cExchRate
                    oAcc.MakingDate = Now()
                    oAcc.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    oAcc.FeeAmount = oFinAcc.Obj_Acc.TotalFeeAmount
                    If Not oFinAcc.Obj_Acc.CheckFlag = 1 Then

                        ' The detail row is saved first; only after that is the account confirmed
                        ' and given the statement number, and RecalculateAccount updates the
                        ' statement for that account. A failed detail save leaves the account
                        ' untouched.
                        If oAcc.SaveToDB = True Then
                            oFinAcc.Obj_Acc.CHKNumber = oNewChkNote.CheckNoteFlowCode
                            oFinAcc.Obj_Acc.ConfirmFlag = 1
                            oFinAcc.Obj_Acc.ConfirmPersonNo = G_objService.LG_GetParaStr(101)
                            oFinAcc.Obj_Acc.ConfirmDate = Now()
                            oFinAcc.SaveToDB()
                            '更新客户帐
                            oNewChkNote.RecalculateAccount(oNewChkNote.CheckNoteID, oFinAcc.Obj_Acc.AccountID)
                        End If
                    End If
                End If
            Next
            ' The statement totals are recalculated once, after all detail rows. On failure the
            ' statement ID is written to the debug log.
            If Not oNewChkNote.RecalculateCheckNote(oNewChkNote.CheckNoteID) Then
                G_objService.Sys_WriteDebug("收付标志修改错误！", oNewChkNote.CheckNoteID)
                Return False
            End If
        Else
            Return False
        End If
        strCheckFlowNo = oNewChkNote.CheckNoteFlowCode


        Return True
    End Function

    ''' <summary>
    ''' Lists the order-fee IDs for one or more statements given as a comma list. When TaxRate is 0
    ''' or more, only accounts whose TaxRateType matches it are listed; a negative TaxRate removes
    ''' that filter. The trailing comma is trimmed as in GetGetFeeIDsByChkID.
    ''' </summary>
    Public Shared Function GetChkBreakFeeIDs(ByVal G_objService As SysServer, ByVal lChkID As String, ByVal TaxRate As Integer) As String
        Dim objRs As ADODB.Recordset, lRet As Integer
        Dim strSQL As String, strReturnFeeIDs As String
        strReturnFeeIDs = ""
        strSQL = "select SvcOrderFee.OrderFeeID from SvcCheckNoteDetail "
        strSQL = strSQL & " inner JOIN SvcAccount on SvcCheckNoteDetail.AccountID =SvcAccount.AccountID"
        ' FormatIDList cleans the statement list, so "4, 7" becomes "4,7" inside IN(...).
        strSQL = strSQL & " and  SvcCheckNoteDetail.CheckNoteID in( " & FormatIDList(lChkID) & ")"
        If TaxRate >= 0 Then
            strSQL = strSQL & "   and SvcAccount.TaxRateType=' " & TaxRate & "' "
        End If
        strSQL = strSQL & " inner JOIN SvcOrderFee on SvcAccount.AccountID=SvcOrderFee.AccountID "
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not objRs.EOF
            strReturnFeeIDs = strReturnFeeIDs & G_objService.SB_MyTrim(objRs.Fields("OrderFeeID").Value) & ","
            objRs.MoveNext()
        Loop
        lRet = strReturnFeeIDs.Length > 1
        If lRet Then
            strReturnFeeIDs = Left(strReturnFeeIDs, strReturnFeeIDs.Length - 1)
        End If
        Return strReturnFeeIDs

    End Function

End Class
