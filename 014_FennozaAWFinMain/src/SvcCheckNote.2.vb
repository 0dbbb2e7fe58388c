''' <summary>
''' Extends the base check note with flow-code numbering, adding accounts or order fees as detail
''' lines, recomputing the note's credit, debit and net totals, and cancelling. Fees are first
''' turned into accounts through MakeFeeToAcc. They then flow into the comma-list MakeAddAcc, which
''' writes one SvcCheckNoteDetail per unlinked account, stamps the note's ID onto
''' SvcAccount.CheckNoteID and calls MakeCheckTotal. Several methods reload this same instance
''' through MyBase.LoadFromDB before working, so unsaved field values on it are replaced. The
''' private strErrorMsg holds the latest failure text and is read through ErrorMessage.
''' </summary>
Public Class SvcCheckNote
    Inherits LanleTec.SvcCheckNote
    ''' <summary>
    ''' Latest failure text from any method here; no method clears it, so after a success it may
    ''' still hold an earlier message.
    ''' </summary>
    Dim strErrorMsg As String

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Declared without Overrides, so it shadows the base SaveToDB: a call through a
    ''' LanleTec.SvcCheckNote reference runs the base version and skips numbering and totals. After
    ''' a base save, MakeCheckTotal reloads the note and writes recomputed totals; its result is not
    ''' checked, so a failed total still returns True here.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        SaveToDB = False
        If G_objService.DB_IsConnect() Then
            Select Case Me.ObjStatus
                Case 0
                    ' A new note gets its flow code before its first insert; status 2 keeps its
                    ' existing code.
                    Me.CheckNoteFlowCode = SubMakeFlowNo()
                    If MyBase.SaveToDB() Then
                        MakeCheckTotal(Me.CheckNoteID)
                    Else
                        strErrorMsg = MyBase.ErrorMessage()
                        Exit Function
                    End If
                Case 2
                    If MyBase.SaveToDB() Then
                        MakeCheckTotal(Me.CheckNoteID)
                    Else
                        strErrorMsg = MyBase.ErrorMessage()
                        Exit Function
                    End If
                ' Status 1 writes nothing and reports success.
                Case 1
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Exit Function
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If

        Return True
    End Function
    ''' <summary>
    ''' Builds the prefix "CK" plus the six-digit yyMMdd date, eight characters in all, and asks
    ''' SB_GetNextIndex for the next value among existing 12-character codes with that prefix,
    ''' starting from "0001". A result of four characters or fewer is treated as a bare sequence and
    ''' joined to the prefix, so "0001" gives a 12-character code ending in 0001; a longer result is
    ''' used unchanged.
    ''' </summary>
    Private Function SubMakeFlowNo() As String
        Dim strPreCheckNoteFlowCode As String

        strPreCheckNoteFlowCode = "CK" & Format(Now, "yyMMdd")
        SubMakeFlowNo = G_objService.SB_GetNextIndex("SvcCheckNote", "CheckNoteFlowCode", "substring(CheckNoteFlowCode,1,8)='" & strPreCheckNoteFlowCode & "'and len(CheckNoteFlowCode)=12", "0001")
        If SubMakeFlowNo.Length > 4 Then
        Else
            SubMakeFlowNo = strPreCheckNoteFlowCode & SubMakeFlowNo
        End If
    End Function
    ''' <summary>
    ''' If the account does not load, the result stays False and no detail is written.
    ''' </summary>
    Public Function MakeAddAcc(ByVal lMyCheckNoteID As Integer, ByVal lMyAccID As Integer) As Boolean
        MakeAddAcc = False
        Try
            Dim oAcc As New SvcAccount()
            oAcc.SetService(G_objService)
            If oAcc.LoadFromDB(lMyAccID) Then
                MakeAddAcc = SubMakeAddAccToCheckNote(lMyCheckNoteID, oAcc)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Reloads this instance as the target note and refuses when its CheckStatus is above 0.
    ''' </summary>
    Private Function SubMakeAddAccToCheckNote(ByVal lMyCheckNoteID As Integer, ByVal oMyAcc As SvcAccount) As Boolean
        SubMakeAddAccToCheckNote = False
        Try
            Dim oDetail As New SvcCheckNoteDetail()
            oDetail.SetService(G_objService)

            MyBase.LoadFromDB(lMyCheckNoteID)
            If Me.CheckStatus > 0 Then
                strErrorMsg = "当前对账单的状态非初始,不能添加费用！"
                Return False
            End If

            Dim oAcc As New SvcAccount()
            oAcc.SetService(G_objService)

            oDetail.ClearData(False)
            oDetail.ObjStatus = 0
            oDetail.AccountID = oMyAcc.AccountID
            oDetail.CheckNoteID = lMyCheckNoteID
            oDetail.CurrencyType = oMyAcc.CurrencyType
            ' An exchange rate of 0 is stored as 1, so the rate-weighted sums in MakeCheckTotal
            ' keep the line's amount.
            oDetail.ExchRate = IIf(oMyAcc.AccExchRate = 0, 1, oMyAcc.AccExchRate)
            ' The line carries only the unchecked part, e.g. a total of 500 with 200 already
            ' checked gives 300.
            oDetail.FeeAmount = oMyAcc.TotalFeeAmount - oMyAcc.CheckAmount
            oDetail.MakingDate = Now()
            oDetail.MakingPersonNo = G_objService.LG_GetParaStr(101)

            If oDetail.SaveToDB() Then
                Dim strSQL As String
                ' The account is linked only after its detail saved, so an account without a line
                ' never shows this note's ID.
                strSQL = "Update SvcAccount Set CheckNoteID=" & CStr(lMyCheckNoteID) & " Where AccountID=" & CStr(oMyAcc.AccountID)
                G_objService.DB_ExecUpdateSQL(strSQL)

                ' Runs after the link update; the note totals are then recomputed from all of its
                ' details.
                oAcc.MakeReCalculateCheckAmount(oDetail.AccountID)

                MakeCheckTotal(lMyCheckNoteID)
                Return True
            Else
                ' On failure the result stays False and the account is not linked.
                strErrorMsg = "SvcCheckNoteDetail保存出错！" & oDetail.ErrorMessage

                G_objService.Sys_WriteDebug("AWFinMain.SvcCheckNote.MakeAddAccToCheckNote-2", strErrorMsg)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Checks through a separate instance that the note exists, builds an OR condition from the
    ''' positive IDs, then adds a detail for each matching account not yet on a note (CheckNoteID
    ''' below 1). Accounts already on a note are left out by the query. It returns True only when
    ''' every selected account got its line.
    ''' </summary>
    Public Function MakeAddAcc(ByVal lMyCheckNoteID As Integer, ByVal strAccIDs As String) As Boolean
        Dim oCheckNote As New SvcCheckNote()
        oCheckNote.SetService(G_objService)

        Dim oDetail As New SvcCheckNoteDetail()
        oDetail.SetService(G_objService)

        If oCheckNote.LoadFromDB(lMyCheckNoteID) Then
            Dim i As Integer

            Dim strAccMatchCondition As String = ""
            For i = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
                Dim lMyAccID As Integer = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strAccIDs, i, ","))
                ' Entries that parse to zero or less are skipped.
                If lMyAccID > 0 Then
                    strAccMatchCondition = strAccMatchCondition & " Or SvcAccount.AccountID=" & CStr(lMyAccID)
                End If
            Next
            ' Right drops the leading " Or" (three characters): "5,0,7" gives " Or
            ' SvcAccount.AccountID=5 Or SvcAccount.AccountID=7", which becomes " And (
            ' SvcAccount.AccountID=5 Or SvcAccount.AccountID=7)".
            If strAccMatchCondition.Length > 0 Then
                ''有数据更新，自动加入前面的空白条件链接符号“ Or ”
                strAccMatchCondition = " And (" & Microsoft.VisualBasic.Right(strAccMatchCondition, strAccMatchCondition.Length - 3) & ")"
            End If
            If strAccMatchCondition.Length = 0 Then
                strErrorMsg = "不可没有AccountID值!"
                Return False
            End If

            ' The status check reads this instance, so it is reloaded even though oCheckNote
            ' already showed the note exists.
            MyBase.LoadFromDB(lMyCheckNoteID)
            If Me.CheckStatus > 0 Then
                strErrorMsg = "当前对账单的状态非初始,不能添加费用！"
                Return False
            End If

            Dim strSqlUpdate As String = ""
            Dim strSqlSelect As String = "Select AccountID,AccountObjectNo,CreditDebitType,AccountType,CurrencyType,TotalFeeAmount,CheckNoteID,AccExchRate,TotalFeeAmount,CheckAmount From SvcAccount" _
                & " Where CheckNoteID<1 " & strAccMatchCondition

            Dim recSource As New ADODB.Recordset()
            G_objService.DB_GetRecordSet(recSource, strSqlSelect, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)

            Dim strFailCondition As String = ""
            If Not recSource.EOF Then
                recSource.MoveFirst()
                Do While Not recSource.EOF
                    ' One detail object is reused; ClearData and ObjStatus 0 reset it to a fresh
                    ' insert for each row.
                    oDetail.ClearData(False)
                    oDetail.ObjStatus = 0
                    oDetail.AccountID = G_objService.SB_MyVal(recSource("AccountID").Value)
                    oDetail.CheckNoteID = lMyCheckNoteID
                    oDetail.CurrencyType = G_objService.SB_MyVal(recSource("CurrencyType").Value)
                    oDetail.ExchRate = IIf(G_objService.SB_MyVal(recSource("AccExchRate").Value) = 0, 1, G_objService.SB_MyVal(recSource("AccExchRate").Value))
                    oDetail.FeeAmount = G_objService.SB_MyVal(recSource("TotalFeeAmount").Value) - G_objService.SB_MyVal(recSource("CheckAmount").Value)
                    oDetail.MakingDate = Now()
                    oDetail.MakingPersonNo = G_objService.LG_GetParaStr(101)

                    If Not oDetail.SaveToDB() Then
                        strErrorMsg = "SvcCheckNoteDetail保存出错！" & oDetail.ErrorMessage
                        ' The loop goes on after a failed line; that account is excluded from the
                        ' link update, and the message keeps only the last failure.
                        strFailCondition = strFailCondition & " And SvcAccount.AccountID<>" & CStr(oDetail.AccountID)
                    End If
                    recSource.MoveNext()
                Loop
                ' The update uses the select's condition, less any account whose line failed to
                ' save, so it links the accounts that just got detail lines.
                strSqlUpdate += "Update SvcAccount Set CheckNoteID=" & CStr(lMyCheckNoteID) & " Where CheckNoteID<1 " & strAccMatchCondition & strFailCondition
                G_objService.DB_ExecUpdateSQL(strSqlUpdate)
                ' Totals are recomputed even when some lines failed.
                MakeCheckTotal(lMyCheckNoteID)
                Return strFailCondition.Length = 0
            Else
                strErrorMsg = "未找到符合条件的账单!"
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Only a positive account ID from MakeFeeToAcc leads on to the single-account MakeAddAcc;
    ''' otherwise the result stays False.
    ''' </summary>
    Public Function MakeAddFee(ByVal lMyCheckNoteID As Integer, ByVal lMyOrderFeeID As Integer) As Boolean
        MakeAddFee = False
        Try
            Dim oFee As New SvcOrderFee()
            oFee.SetService(G_objService)

            Dim lMyAccID As Integer = oFee.MakeFeeToAcc(lMyOrderFeeID)
            If lMyAccID > 0 Then
                MakeAddFee = MakeAddAcc(lMyCheckNoteID, lMyAccID)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Collects each requested fee with its account, bill and that account's current note in a
    ''' DataTable. It creates accounts for fees that have a bill but no account, then passes the
    ''' accounts not yet on a note to the comma-list MakeAddAcc.
    ''' </summary>
    Public Function MakeAddFee(ByVal lMyCheckNoteID As Integer, ByVal strFeeIDs As String) As Boolean
        Dim oFee As New SvcOrderFee()
        oFee.SetService(G_objService)

        Dim oCheckNote As New SvcCheckNote()
        oCheckNote.SetService(G_objService)

        Dim oTable As New DataTable()
        oTable.Columns.Add("OrderFeeID", Type.GetType("System.Int32"))
        oTable.Columns.Add("AccountID", Type.GetType("System.Int32"))
        oTable.Columns.Add("OrderBillID", Type.GetType("System.Int32"))
        oTable.Columns.Add("CheckNoteID", Type.GetType("System.Int32"))

        If oCheckNote.LoadFromDB(lMyCheckNoteID) Then
            Dim i As Integer
            Dim strFeeMatchCondition As String = ""
            For i = 1 To G_objService.SB_SeperateGetCount(strFeeIDs, ",")
                Dim lMyFeeID As Integer = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strFeeIDs, i, ","))
                If lMyFeeID > 0 Then
                    strFeeMatchCondition = strFeeMatchCondition & " Or SvcOrderFee.OrderFeeID=" & CStr(lMyFeeID)
                End If
            Next
            If strFeeMatchCondition.Length > 0 Then
                ''有数据更新，自动加入前面的空白条件链接符号“ And ”
                strFeeMatchCondition = " And (" & Microsoft.VisualBasic.Right(strFeeMatchCondition, strFeeMatchCondition.Length - 3) & ")"
            End If
            If strFeeMatchCondition.Length = 0 Then
                strErrorMsg = "不可没有FeeID值!"
                Return False
            End If

            Dim strSqlUpdate As String = ""
            ' The left join keeps fees with no account, so their AccountID and CheckNoteID come
            ' back null before SB_MyVal.
            Dim strSqlSelect As String = "Select SvcOrderFee.OrderFeeID,SvcOrderFee.AccountID,SvcAccount.CheckNoteID,SvcOrderFee.OrderBillID From SvcOrderFee left join SvcAccount on SvcOrderFee.AccountID=SvcAccount.AccountID Where 1=1 " _
                & strFeeMatchCondition
            Dim recSource As ADODB.Recordset
            recSource = G_objService.DB_ExecSelectSQL(strSqlSelect)
            Do While Not recSource.EOF
                Dim oRow As DataRow = oTable.NewRow()
                oRow("OrderFeeID") = G_objService.SB_MyVal(recSource("OrderFeeID").Value)
                oRow("AccountID") = G_objService.SB_MyVal(recSource("AccountID").Value)
                oRow("OrderBillID") = G_objService.SB_MyVal(recSource("OrderBillID").Value)
                oRow("CheckNoteID") = G_objService.SB_MyVal(recSource("CheckNoteID").Value)
                ''现有数据处理
                If oRow("AccountID") < 1 AndAlso oRow("OrderBillID") > 0 Then
                    ' A fee with a bill but no account gets one here; if that fails, AccountID
                    ' stays below 1 and the row is skipped later.
                    Dim lMyAccID As Integer = oFee.MakeFeeToAcc(recSource("OrderFeeID").Value)
                    If lMyAccID > 0 Then
                        oRow("AccountID") = lMyAccID
                    End If
                End If
                recSource.MoveNext()
            Loop
            Dim iIDX As Integer = 0
            Dim strAccIDs As String = ""
            For i = 0 To oTable.Rows.Count - 1
                ' A skipped row adds text to strErrorMsg with its zero-based row index, one
                ' message if its account is already on a note and another if it has no bill.
                If oTable.Rows(i)("AccountID") > 0 And oTable.Rows(i)("CheckNoteID") < 1 Then
                    strAccIDs = strAccIDs & oTable.Rows(i)("AccountID") & ","
                    iIDX += 1
                Else
                    If oTable.Rows(i)("CheckNoteID") > 0 Then
                        strErrorMsg = strErrorMsg & "第" & CStr(i) & "行已生成过对账单!<BR>"
                    End If
                    If oTable.Rows(i)("OrderBillID") < 1 Then
                        strErrorMsg = strErrorMsg & "第" & CStr(i) & "没有对应托单!<BR>"
                    End If
                End If
            Next
            ' The trailing comma is cut; with no eligible account the method returns False and
            ' keeps any row messages.
            If strAccIDs.Length > 0 Then
                strAccIDs = Microsoft.VisualBasic.Left(strAccIDs, strAccIDs.Length - 1)
            Else
                Return False
            End If
            ' A failing MakeAddAcc may overwrite the accumulated row messages.
            Return MakeAddAcc(lMyCheckNoteID, strAccIDs)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reloads the note, sums its detail amounts weighted by ExchRate into credit (CreditDebitType
    ''' 0) and debit (1), and turns the net into the note's currency.
    ''' </summary>
    Public Function MakeCheckTotal(ByVal lMyCheckNoteID As Integer) As Boolean
        MakeCheckTotal = False
        ' A non-positive ID returns False without touching the database.
        If lMyCheckNoteID <= 0 Then
            Exit Function
        End If

        Try

            If MyBase.LoadFromDB(lMyCheckNoteID) Then
                Dim strSql As String = ""
                strSql = "select SUM(Case when SvcAccount.CreditDebitType=0 then SvcCheckNoteDetail.FeeAmount *SvcCheckNoteDetail.ExchRate else 0 end) as Credit,"
                strSql = strSql + " sum(Case when SvcAccount.CreditDebitType=1 then  SvcCheckNoteDetail.FeeAmount *SvcCheckNoteDetail.ExchRate else 0 end) as Debit"
                strSql = strSql + " from SvcCheckNoteDetail "
                ' The inner join drops detail lines whose AccountID matches no account row.
                strSql = strSql + " inner join SvcAccount on SvcAccount.AccountID =SvcCheckNoteDetail.AccountID"
                strSql += " where SvcCheckNoteDetail.CheckNoteID=" & lMyCheckNoteID

                Dim rec As ADODB.Recordset
                rec = G_objService.DB_ExecSelectSQL(strSql)
                ' If no row comes back, the totals loaded with the note are kept.
                If Not rec.EOF Then
                    Me.ChkTotalCreditRMB = G_objService.SB_MyVal(rec("Credit").Value)
                    Me.ChkTotalDebitRMB = G_objService.SB_MyVal(rec("Debit").Value)
                End If
                ' Net is debit minus credit divided by ChkExchRate, with 0 used as 1, and negated
                ' when ChkCdtDbtType is 0: debit 1000, credit 300 and rate 7 give 100, or -100.
                Me.ChkTotalAmount = (Me.ChkTotalDebitRMB - Me.ChkTotalCreditRMB) / IIf(Me.ChkExchRate = 0, 1, Me.ChkExchRate)
                If Me.ChkCdtDbtType = 0 Then
                    Me.ChkTotalAmount = Me.ChkTotalAmount * -1
                End If

                Me.LatestDate = Now()
                Me.LatestPersonNo = G_objService.LG_GetParaStr(101)

                ' MyBase.SaveToDB is used because this class's SaveToDB calls MakeCheckTotal, so
                ' calling it here would recurse.
                If MyBase.SaveToDB() Then
                    MakeCheckTotal = True
                Else
                    strErrorMsg = "SvcCheckNote保存出错了" & MyBase.ErrorMessage()
                    G_objService.Sys_WriteDebug("AWFinMain.SvcCheckNote.MakeReCalculateCheckNote", strErrorMsg)
                End If
            Else
                strErrorMsg = "SvcCheckNote加载出错了" & MyBase.ErrorMessage()
                G_objService.Sys_WriteDebug("AWFinMain.SvcCheckNote.MakeReCalculateCheckNote", strErrorMsg)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Creates and inserts an empty note with a new flow code, then adds each listed account by
    ''' passing that single ID as a string, which selects the comma-list MakeAddAcc. Those results
    ''' are ignored, so True only means the note was created.
    ''' </summary>
    Public Function MakeFromAcc(ByVal strMyAccIDs As String) As Boolean
        MakeFromAcc = False

        Try
            MyBase.ClearData(False)
            Me.ObjStatus = 0
            Me.CheckNoteFlowCode = SubMakeFlowNo()
            ' No total is computed at insert; each MakeAddAcc call recomputes it.
            If MyBase.SaveToDB() Then
                Dim strAcc() As String = strMyAccIDs.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                For Each strMyID As String In strAcc
                    MakeAddAcc(Me.CheckNoteID, strMyID)
                Next
                MakeFromAcc = True
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Turns each fee into an account ID, using the fee's own account or creating one, then builds
    ''' a new note from those IDs through MakeFromAcc.
    ''' </summary>
    Public Function MakeFromFee(ByVal strMyOrderFeeIDs As String) As Boolean
        MakeFromFee = False
        Try
            Dim oFee As New SvcOrderFee()
            oFee.SetService(G_objService)

            Dim strFee() As String = strMyOrderFeeIDs.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim strAccIDs As String = ""
            For Each strMyFeeID As String In strFee
                oFee.LoadFromDB(G_objService.SB_MyVal(strMyFeeID))
                Dim lMyAccID As Integer = -1
                If oFee.AccountID <= 0 Then
                    lMyAccID = oFee.MakeFeeToAcc(oFee.OrderFeeID)
                Else
                    lMyAccID = oFee.AccountID
                End If
                ' IDs are joined with commas, e.g. 12 then 15 give "12,15"; a non-positive ID from
                ' MakeFeeToAcc is passed along as well.
                strAccIDs = strAccIDs & IIf(strAccIDs = "", lMyAccID, "," & CStr(lMyAccID))
            Next
            If MakeFromAcc(strAccIDs) Then
                MakeFromFee = True
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Cancels by setting CheckStatus to 20. The add methods refuse any status above 0, so a
    ''' cancelled note takes no new lines. The cancelling user and time are appended to CheckNote.
    ''' </summary>
    Public Function MakeCancel(ByVal lMyCheckNoteID As Integer) As Boolean
        Try
            If MyBase.LoadFromDB(lMyCheckNoteID) Then
                Me.CheckStatus = 20
                Me.CheckNote = CheckNote & vbCrLf & "作废人:" & G_objService.LG_GetParaStr(101) & " 作废时间：" & Now().ToString("yyyy-MM-dd HH:mm:ss")

                Dim strSql As String = ""

                strSql = "select SvcCheckNoteDetail.AccountID from SvcCheckNoteDetail where SvcCheckNoteDetail.CheckNoteID=" & lMyCheckNoteID
                Dim cmdSource As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSql)
                Dim strArrayID() As String = Nothing
                If Not cmdSource.EOF Then
                    ' GetString puts a comma between fields and between rows, so the IDs come out
                    ' like "5,7," and Split drops the empty tail.
                    strArrayID = cmdSource.GetString(ADODB.StringFormatEnum.adClipString, -1, ",", ",", "").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                End If

                ' Details are detached before recalculation, so each MakeReCalculateCheckAmount
                ' runs after that account's lines point to -1.
                G_objService.DB_ExecUpdateSQL("update SvcCheckNoteDetail set AccountID=-1 where SvcCheckNoteDetail.CheckNoteID=" & lMyCheckNoteID)

                Dim oAcc As New SvcAccount
                oAcc.SetService(G_objService)
                If Not strArrayID Is Nothing Then
                    strArrayID.ToList.ForEach(Sub(x) oAcc.MakeReCalculateCheckAmount(Convert.ToInt32(G_objService.SB_MyVal(x))))
                End If
                ' The status change is saved last; a failed load falls through to the default
                ' False.
                If MyBase.SaveToDB() Then
                    Return True
                End If
                strErrorMsg = "SvcCheckNote保存出错" & MyBase.ErrorMessage()
                Return False
            Else
                strErrorMsg = "SvcCheckNote加载出错" & MyBase.ErrorMessage()
                G_objService.Sys_WriteDebug("AWFinMain.SvcCheckNote.MakeCheckNoteCancel", MyBase.ErrorMessage())
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
