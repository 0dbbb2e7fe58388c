' Attaches accounts to an invoice, either from account ids or from order-fee ids. MakeAddFee
' resolves each fee to its account. When a fee has no account but has an order bill, it creates
' one through SvcOrderFee.MakeFeeToAcc. It then passes the eligible account ids as a comma list to
' MakeAddAcc. MakeAddAcc touches only accounts whose InvoiceID is below 1 and stamps the invoice
' id onto them.
Imports System.Console
Imports CalvoBex
Imports LanleTec


Public Class SvcInvoice
    Inherits LanleTec.SvcInvoice

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Private strErrorMsg As String

    ''' <summary>
    ''' Non-positive items in the comma list are skipped, and if none remain the call fails before
    ''' querying. The invoice is loaded into a separate instance only to confirm that it exists.
    ''' </summary>
    Public Function MakeAddAcc(ByVal lMyInoviceID As Integer, ByVal strAccIDs As String) As Boolean
        Dim svcI As New SvcInvoice
        svcI.SetService(G_objService)
        Dim svcI_A As New LanleTec.SvcInvoAcc
        svcI_A.SetService(G_objService)

        If svcI.LoadFromDB(lMyInoviceID) Then '加载发票信息
            Dim strSql As String
            Dim lTemp As Integer

            strSql = ""
            For i = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",") Step 1
                lTemp = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strAccIDs, i, ","))
                If lTemp > 0 Then
                    strSql = strSql & " Or SvcAccount.AccountID=" & lTemp
                End If
            Next
            ' Drops the leading three characters " Or". For example, ids "4,9" become " And (
            ' SvcAccount.AccountID=4 Or SvcAccount.AccountID=9)".
            If strSql.Length > 0 Then strSql = " And (" & Right(strSql, strSql.Length - 3) & ")"
            If strSql.Length = 0 Then
                strErrorMsg = "不可没有AccountID值!"
                Return False
            End If

            Dim strsql2 As String = ""
            Dim strSql3 As String = "Select AccountID,AccountObjectNo,CreditDebitType,AccountType,CurrencyType,TotalFeeAmount,InvoiceID,AccExchRate,TotalFeeAmount,CheckAmount From SvcAccount Where InvoiceID<1 " & strSql

            Dim oRS As New ADODB.Recordset
            G_objService.DB_GetRecordSet(oRS, strSql3, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)

            ' The cursor moves only when rows exist, so EOF alone then decides whether any
            ' unassigned account matched.
            If Not (oRS.BOF And oRS.EOF) Then oRS.MoveFirst()

            If Not oRS.EOF Then

                ' One SvcInvoAcc link is written, for the first returned row. The update below
                ' sets InvoiceID on every matched account still below 1.
                svcI_A.ClearData(False)
                svcI_A.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStateNew
                svcI_A.AccountID = G_objService.SB_MyVal(oRS.Fields("AccountID").Value)
                svcI_A.InvoiceID = lMyInoviceID
                svcI_A.SaveToDB()

                strsql2 = strSql2 & "Update SvcAccount Set InvoiceID=" & lMyInoviceID & " Where InvoiceID<1 " & strSql
                G_objService.DB_ExecUpdateSQL(strSql2, False)
                oRS.Close()

                Return True

            Else
                oRS.Close()
                strErrorMsg = "未找到符合条件的账单!"
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the result of MakeAddAcc, or False when no fee is eligible. Messages for skipped
    ''' rows accumulate in ErrorMessage, and each ends with an HTML line break.
    ''' </summary>
    Public Function MakeAddFee(ByVal lMyInoviceID As Integer, ByVal strFeeIDs As String) As Boolean
        Dim svcO As New SvcOrderFee
        svcO.SetService(G_objService)
        Dim svcC As New SvcCheckNote
        Dim DT As New DataTable

        svcC.SetService(G_objService)
        ' Buffers each fee's ids so that accounts can be created while reading, with eligibility
        ' judged in a second pass.
        DT.Columns.Add("OrderFeeID", Type.GetType("System.Int32"))
        DT.Columns.Add("AccountID", Type.GetType("System.Int32"))
        DT.Columns.Add("OrderBillID", Type.GetType("System.Int32"))
        DT.Columns.Add("InvoiceID", Type.GetType("System.Int32"))

        If svcC.LoadFromDB(lMyInoviceID) Then '加载对账单信息
            Dim strSql As String
            Dim lTemp As Integer

            strSql = ""
            For i = 1 To G_objService.SB_SeperateGetCount(strFeeIDs, ",") Step 1
                lTemp = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strFeeIDs, i, ","))
                If lTemp > 0 Then
                    strSql = strSql & " Or SvcOrderFee.OrderFeeID=" & lTemp
                End If
            Next
            If strSql.Length > 0 Then strSql = " And (" & Right(strSql, strSql.Length - 3) & ")"
            If strSql.Length = 0 Then
                strErrorMsg = "不可没有FeeID值!"
                Return False
            End If

            Dim strsql2 As String = ""
            ' This is a left join on AccountID. A fee without a matching SvcAccount row is
            ' still returned, with an empty InvoiceID.
            Dim strSql3 As String = "Select SvcOrderFee.OrderFeeID,SvcOrderFee.AccountID,SvcAccount.InvoiceID,SvcOrderFee.OrderBillID From SvcOrderFee Left Join SvcAccount On SvcOrderFee.AccountID=SvcAccount.AccountID Where 1=1 " & strSql

            Dim oRS As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSql3, False)

            '先处理新出来的费用，赋值AccountID
            Dim DR As DataRow
            While Not oRS.EOF
                DR = DT.NewRow
                DR.Item("OrderFeeID") = G_objService.SB_MyVal(oRS.Fields("OrderFeeID").Value)
                DR.Item("AccountID") = G_objService.SB_MyVal(oRS.Fields("AccountID").Value)
                DR.Item("OrderBillID") = G_objService.SB_MyVal(oRS.Fields("OrderBillID").Value)
                DR.Item("InvoiceID") = G_objService.SB_MyVal(oRS.Fields("InvoiceID").Value)
                ' A fee with no account but a positive OrderBillID gets an account created on the
                ' spot. If creation returns -1, the row keeps its old AccountID and is not added
                ' to the list below.
                If DR.Item("AccountID") < 1 AndAlso DR.Item("OrderBillID") > 0 Then
                    Dim lOrd As Integer = svcO.MakeFeeToAcc(oRS.Fields("OrderFeeID").Value)
                    If lOrd > 0 Then DR.Item("AccountID") = lOrd
                End If
                DT.Rows.Add(DR)
                oRS.MoveNext()
            End While
            oRS.Close()

            Dim iEffective As Integer = 0
            Dim strSql4 As String = ""
            For i = 0 To DT.Rows.Count - 1

                ' A row is eligible when it has an account and no invoice yet, and the message
                ' index i counts from 0. For example, rows (account 5, invoice 0) and (account 7,
                ' invoice 3) yield "5," plus one message for row 1.
                If DT.Rows(i).Item("AccountID") > 0 And DT.Rows(i).Item("InvoiceID") < 1 Then
                    strSql4 = strSql4 & DT.Rows(i).Item("AccountID") & ","
                    iEffective = iEffective + 1
                Else
                    If DT.Rows(i).Item("InvoiceID") > 0 Then
                        strErrorMsg = strErrorMsg & "第" & i & "行已生成过发票!<BR>"
                    End If
                    If DT.Rows(i).Item("OrderBillID") < 1 Then
                        strErrorMsg = strErrorMsg & "第" & i & "没有对应托单!<BR>"
                    End If

                End If

            Next

            If strSql4.Length > 0 Then
                ' Trims the trailing comma, so "5,12," becomes "5,12". Fees that share an account
                ' only repeat an OR term.
                strSql4 = Left(strSql4, strSql4.Length - 1)
                Return MakeAddAcc(lMyInoviceID, strSql4)
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

End Class
