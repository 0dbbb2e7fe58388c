''' <summary>
''' Attaches uninvoiced account records to a voucher, either directly by account ID or through order
''' fees. MakeAddFee reads each fee with its account and that account's invoice. For fees that have
''' a bill but no account, it creates an account through SvcOrderFee.MakeFeeToAcc, then passes the
''' eligible account IDs to MakeAddAcc. MakeAddAcc writes one SysAccOverLog entry and sets VoucherID
''' on each listed account whose InvoiceID is below 1. Both methods first load the voucher into a
''' separate instance and return False if it cannot be loaded; rejection texts are kept in
''' strErrorMsg for ErrorMessage.
''' </summary>
Public Class FinVoucher : Inherits LanleTec.FinVoucher
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Function MakeAddAcc(lMyVoucherID As Integer, strAccIDs As String) As Boolean
        Dim objAcc As New FinVoucher, objAccLog As New LanleTec.SysAccOverLog, rsTemp As ADODB.Recordset
        objAcc.SetService(G_objService) : objAccLog.SetService(G_objService)
        If objAcc.LoadFromDB(lMyVoucherID) = True Then
            Dim strSQL As String, strSearch As String = "", k1 As Integer
            ' Non-positive IDs are skipped, so "12,0,34" builds " Or SvcAccount.AccountID=12 Or
            ' SvcAccount.AccountID=34".
            For k1 = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
                Dim lMyLine As Integer
                lMyLine = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strAccIDs, k1, ","))
                If lMyLine > 0 Then strSearch = strSearch & " Or SvcAccount.AccountID=" & lMyLine
            Next k1
            ' Right drops the leading three-character " Or", so the example becomes " And (
            ' SvcAccount.AccountID=12 Or SvcAccount.AccountID=34)".
            If strSearch.Length > 0 Then strSearch = " And (" & Right(strSearch, strSearch.Length - 3) & ")"
            If strSearch.Length = 0 Then strErrorMsg = "不可没有AccountID值!" : Return False
            Dim strUpdate As String = ""
            ' Only accounts with InvoiceID below 1 are candidates; if none match, nothing is
            ' logged or updated.
            strSQL = "Select AccountID,AccountObjectNo,CreditDebitType,AccountType,CurrencyType,TotalFeeAmount,InvoiceID,AccExchRate,TotalFeeAmount,CheckAmount From SvcAccount Where InvoiceID<1 " & strSearch
            rsTemp = New ADODB.Recordset : G_objService.DB_GetRecordSet(rsTemp, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
            If rsTemp.EOF = True Then strErrorMsg = "未找到符合条件的账单!" : rsTemp.Close() : Return False
            rsTemp.MoveFirst()
            ' A single log row is written, and it carries only the first returned AccountID even
            ' when several accounts match.
            objAccLog.ClearData(False) : objAccLog.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Add
            objAccLog.AccountID = G_objService.SB_MyVal(rsTemp.Fields("AccountID").Value)
            rsTemp.Close()
            objAccLog.VoucherID = lMyVoucherID : objAccLog.SaveToDB()
            ' The update reuses the same filter, so invoiced accounts in the list keep their
            ' current VoucherID.
            strUpdate &= "Update SvcAccount Set VoucherID=" & lMyVoucherID & " Where InvoiceID<1 " & strSearch
            G_objService.DB_ExecUpdateSQL(strUpdate, False) : Return True
        End If : Return False
    End Function


    Public Function MakeAddFee(lMyVoucherID As Integer, strFeeIDs As String) As Boolean
        Dim objDetOrder As New SvcOrderFee : objDetOrder.SetService(G_objService)
        Dim objAcc As New FinVoucher : objAcc.SetService(G_objService)
        ' One row per fee is collected here so that a newly made account can replace AccountID
        ' before the accounts are filtered.
        Dim dt As New DataTable
        dt.Columns.Add("OrderFeeID", Type.GetType("System.Int32"))
        dt.Columns.Add("AccountID", Type.GetType("System.Int32"))
        dt.Columns.Add("OrderBillID", Type.GetType("System.Int32"))
        dt.Columns.Add("InvoiceID", Type.GetType("System.Int32"))
        If objAcc.LoadFromDB(lMyVoucherID) = True Then
            Dim strSQL As String, strSearch As String = "", k1 As Integer
            For k1 = 1 To G_objService.SB_SeperateGetCount(strFeeIDs, ",")
                Dim lMyLine As Integer
                lMyLine = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strFeeIDs, k1, ","))
                If lMyLine > 0 Then strSearch = strSearch & " Or SvcOrderFee.OrderFeeID=" & lMyLine
            Next k1
            If strSearch.Length > 0 Then strSearch = " And (" & Right(strSearch, strSearch.Length - 3) & ")"
            If strSearch.Length = 0 Then strErrorMsg = "不可没有FeeID值!" : Return False
            Dim strUpdate As String = ""
            ' The left join keeps fees that have no account row; their AccountID and InvoiceID are
            ' read through SB_MyVal like the other fields.
            strSQL = "Select SvcOrderFee.OrderFeeID,SvcOrderFee.AccountID,SvcAccount.InvoiceID,SvcOrderFee.OrderBillID From SvcOrderFee Left Join SvcAccount On SvcOrderFee.AccountID=SvcAccount.AccountID Where 1=1 " & strSearch
            Dim rsTemp As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
            While rsTemp.EOF = False
                Dim dr As DataRow = dt.NewRow
                dr("OrderFeeID") = G_objService.SB_MyVal(rsTemp.Fields("OrderFeeID").Value)
                dr("AccountID") = G_objService.SB_MyVal(rsTemp.Fields("AccountID").Value)
                dr("OrderBillID") = G_objService.SB_MyVal(rsTemp.Fields("OrderBillID").Value)
                dr("InvoiceID") = G_objService.SB_MyVal(rsTemp.Fields("InvoiceID").Value)
                ' Only a negative AccountID with a positive OrderBillID triggers account creation;
                ' an AccountID of 0 is left as is, and InvoiceID keeps the joined value.
                If dr("AccountID") < 0 AndAlso dr("OrderBillID") > 0 Then
                    Dim lAccID As Integer = objDetOrder.MakeFeeToAcc(rsTemp.Fields("OrderFeeID").Value)
                    If lAccID > 0 Then dr("AccountID") = lAccID
                End If
                rsTemp.MoveNext()
            End While
            rsTemp.Close()
            Dim j1 As Integer : j1 = 0
            Dim strAccIDs As String = ""
            For k1 = 0 To dt.Rows.Count - 1
                ' Example: fees on accounts 12, 12 and 30, where 30 has InvoiceID 8, yield
                ' "12,12,"; the repeated ID is harmless in the OR filter, and row index 2 gets an
                ' invoice message.
                If dt.Rows(k1)("AccountID") > 0 And dt.Rows(k1)("InvoiceID") < 1 Then
                    strAccIDs &= dt.Rows(k1)("AccountID") & ","
                    j1 = j1 + 1
                Else
                    ' k1 is the zero-based row index, and messages are appended to strErrorMsg
                    ' separated by <BR>.
                    If dt.Rows(k1)("InvoiceID") > 0 Then strErrorMsg &= "第" & k1 & "行已生成过发票!<BR>"
                    If dt.Rows(k1)("OrderBillID") < 1 Then strErrorMsg &= "第" & k1 & "没有对应托单!<BR>"
                End If
            Next k1
            If strAccIDs.Length > 0 Then
                strAccIDs = Left(strAccIDs, strAccIDs.Length - 1)
                Return MakeAddAcc(lMyVoucherID, strAccIDs)
            Else
                ' With no eligible account the result is False, and strErrorMsg holds any per-row
                ' reasons.
                Return False
            End If
        Else
            Return False
        End If
    End Function

End Class
