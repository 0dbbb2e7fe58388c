' Keeps two kinds of statement notes, told apart by CheckNoteType: type 0 drives an account's
' CheckFlag and CHK codes, and type 1 drives its PayFlag, PaidAmount and APA codes. Fees
' (SvcOrderFee) become accounts (SvcAccount) through MakeFeeToAcc, and accounts become detail rows
' (SvcCheckNoteDetail) on a note. After details change, the note totals are rebuilt by
' MakeCheckTotal or RecalculateCheckNote, and each account's flags by RecalculateAccount. Most
' methods call LoadFromDB on Me, so the inherited fields hold whichever note was loaded last, and
' strErrorMsg carries the latest failure text. A note must be saved to get its CheckNoteID before
' details are added, and any of the five lock flags set to 1 blocks detail edits.
Imports ADODB
Imports CalvoBex
Imports System.Xml.Serialization
Imports System
Imports Microsoft.VisualBasic
Imports System.Text

''' <summary>
''' Extends LanleTec.SvcCheckNote, whose LoadFromDB, SaveToDB, Delete, ClearData and note fields are
''' used directly on Me; every helper object created here is bound to the same G_objService through
''' SetService before use.
''' </summary>
Public Class SvcCheckNote
    Inherits LanleTec.SvcCheckNote
    ''' <summary>
    ''' Last failure text. No method resets it first, so it can still hold a message from an earlier
    ''' call, and MakeAddFee appends to it rather than replacing it.
    ''' </summary>
    Private strErrorMsg As String


    ''' <summary>
    ''' Returns only this class's message; the base class's own text is read with
    ''' MyBase.ErrorMessage and is copied in on some load or save failures.
    ''' </summary>
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property


    '根据费用创建对账单明细
    Public Function MakeAddAcc(ByVal lMyCheckNoteID As Integer, _
                               ByVal lMyAccID As Integer) As Boolean

        ' Stays False when the account id does not load, and in that case no message is set.
        Dim blnDisposeOK As Boolean = False

        Try
            Dim objAcc As New SvcAccount
            objAcc.SetService(G_objService)

            ' The loaded account object is passed on whole, so the detail is built from its
            ' TotalFeeAmount, CheckAmount, currency and rate.
            If objAcc.LoadFromDB(lMyAccID) Then
                blnDisposeOK = SubMakeAddAccToCheckNote(lMyCheckNoteID, objAcc)
            End If

        Catch ex As Exception
            Throw ex

        End Try

        Return blnDisposeOK

    End Function


    ''' <summary>
    ''' Reloads the note into Me and refuses any CheckStatus above 0. It then saves one detail for
    ''' the account and links the account to the note. Last, it recomputes the account's check
    ''' amount and the note's totals, in that order.
    ''' </summary>
    Private Function SubMakeAddAccToCheckNote(ByVal lMyCheckNoteID As Integer, _
                             ByVal oMyAcc As SvcAccount) As Boolean

        Dim blnDisposeOK As Boolean = False

        Try
            Dim objDetail As New SvcCheckNoteDetail
            objDetail.SetService(G_objService)

            LoadFromDB(lMyCheckNoteID)

            If CheckStatus > 0 Then
                strErrorMsg = "当前对账单的状态非初始,不能添加费用！"
                Return False
            End If

            '装载选中的费用

            Dim objAcc As New SvcAccount
            ' A separate account instance is used only for MakeReCalculateCheckAmount, so the
            ' passed-in account object is not changed by the recalculation.
            objAcc.SetService(G_objService)

            objDetail.ClearData()
            objDetail.ObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew
            objDetail.AccountID = oMyAcc.AccountID
            objDetail.CheckNoteID = lMyCheckNoteID
            objDetail.CurrencyType = oMyAcc.CurrencyType
            ' A stored rate of 0 is treated as 1, so the detail never carries a zero rate into the
            ' FeeAmount*ExchRate sums.
            objDetail.ExchRate = IIf(oMyAcc.AccExchRate = 0, 1, oMyAcc.AccExchRate)
            ' The detail takes the part of the fee not yet checked. For example, TotalFeeAmount
            ' 500 with CheckAmount 200 gives a detail of 300.
            objDetail.FeeAmount = oMyAcc.TotalFeeAmount - oMyAcc.CheckAmount
            objDetail.MakingDate = Now()
            objDetail.MakingPersonNo = G_objService.LG_GetParaStr(101)

            ' The account is linked and the totals rebuilt only after the detail row exists; if
            ' the save fails, the account keeps its old CheckNoteID.
            If objDetail.SaveToDB Then

                ' Writes the note id onto the account row. The string overload reads this column
                ' and skips accounts whose CheckNoteID is 1 or more.
                Dim strSQL As String = "Update SvcAccount Set CheckNoteID=" & lMyCheckNoteID & " Where AccountID=" & oMyAcc.AccountID
                G_objService.DB_ExecUpdateSQL(strSQL)
                objAcc.MakeReCalculateCheckAmount(objDetail.AccountID)
                ' MakeCheckTotal reloads Me from the database and saves it, so any unsaved changes
                ' on Me are replaced at this point.
                MakeCheckTotal(lMyCheckNoteID)
                blnDisposeOK = True

            Else
                strErrorMsg = "SvcCheckNoteDetail保存出错！" & objDetail.ErrorMessage
                G_objService.Sys_WriteDebug("AWFinMain.SvcCheckNote.MakeAddAccToCheckNote-2", strErrorMsg)

            End If

        Catch ex As Exception
            Throw ex

        End Try

        Return blnDisposeOK

    End Function


    '根据费用生成付款对账明细
    Public Function MakeAddAcc(ByVal lMyCheckNoteID As Integer, _
                               ByVal strAccIDs As String) As Boolean

        ' This separate instance only tests that the note exists; the note fields used below come
        ' from reloading Me.
        Dim objCheckNote As New SvcCheckNote
        objCheckNote.SetService(G_objService)

        Dim objCheckNoteDetail As New SvcCheckNoteDetail
        objCheckNoteDetail.SetService(G_objService)

        If objCheckNote.LoadFromDB(lMyCheckNoteID) Then

            Dim strSQL As String = ""
            ' Builds one " Or SvcAccount.AccountID=n" term per positive id. Zero, negative or
            ' non-numeric pieces add nothing.
            For i As Integer = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
                Dim lOrderFeeID As Integer = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strAccIDs, i, ","))
                If lOrderFeeID > 0 Then strSQL &= " Or SvcAccount.AccountID=" & lOrderFeeID
            Next

            If strSQL.Length > 0 Then
                ' Right(..., Length - 3) drops the leading " Or". For example, "5,0,7" becomes "
                ' And ( SvcAccount.AccountID=5 Or SvcAccount.AccountID=7)".
                strSQL = " And (" & Right(strSQL, strSQL.Length - 3) & ")"
            End If

            ' An empty filter would select every unlinked account, so a list with no positive id
            ' is refused here.
            If strSQL.Length = 0 Then
                strErrorMsg = "不可没有AccountID值!"
                Return False
            End If


            LoadFromDB(lMyCheckNoteID)
            '装载选中的费用
            Dim strAccID As String = ""
            If CheckStatus > 0 Then
                strErrorMsg = "当前对账单的状态非初始,不能添加费用！"
                Return False
            End If
            Dim strAccSQL As String = "Select AccountID,AccountObjectNo,CreditDebitType,AccountType"
            strAccSQL = strAccSQL & ",CurrencyType,TotalFeeAmount,CheckNoteID,AccExchRate,TotalFeeAmount,CheckAmount"
            ' CheckNoteID<1 limits the rows to accounts not yet on any note, so an id that is
            ' already linked gets no second detail.
            strAccSQL = strAccSQL & " From SvcAccount Where CheckNoteID<1 " & strSQL
            Dim rstSvcAccClass As New Recordset
            G_objService.DB_GetRecordSet(rstSvcAccClass, strAccSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
            Dim strFailSQL As String = ""
            ' The static cursor is moved to its first row before the loop walks it with MoveNext.
            If Not rstSvcAccClass.EOF Then rstSvcAccClass.MoveFirst()
            Do While Not rstSvcAccClass.EOF
                objCheckNoteDetail.ClearData()
                objCheckNoteDetail.ObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew
                objCheckNoteDetail.AccountID = G_objService.SB_MyVal(rstSvcAccClass.Fields("AccountID").Value)
                objCheckNoteDetail.CheckNoteID = lMyCheckNoteID
                objCheckNoteDetail.CurrencyType = G_objService.SB_MyVal(rstSvcAccClass.Fields("CurrencyType").Value)
                objCheckNoteDetail.ExchRate = IIf(G_objService.SB_MyVal(rstSvcAccClass.Fields("AccExchRate").Value) = 0, 1, G_objService.SB_MyVal(rstSvcAccClass.Fields("AccExchRate").Value))


                ' Same remaining-amount rule as the single-account path: TotalFeeAmount minus
                ' CheckAmount.
                objCheckNoteDetail.FeeAmount = G_objService.SB_MyVal(rstSvcAccClass.Fields("TotalFeeAmount").Value) - G_objService.SB_MyVal(rstSvcAccClass.Fields("CheckAmount").Value)
                objCheckNoteDetail.MakingDate = Now()
                objCheckNoteDetail.MakingPersonNo = G_objService.LG_GetParaStr(101)
                If Not objCheckNoteDetail.SaveToDB() Then
                    strErrorMsg = "SvcCheckNoteDetail保存出错！" & objCheckNoteDetail.ErrorMessage
                    ' Each failed account adds an "And SvcAccount.AccountID<>n" term, so the final
                    ' update leaves it unlinked; strErrorMsg keeps only the last failure text.
                    strFailSQL &= " And SvcAccount.AccountID<>" & objCheckNoteDetail.AccountID
                End If
                rstSvcAccClass.MoveNext()
            Loop
            ' Links every account in the list that is still unlinked, minus the failures, using
            ' the same filter as the select above.
            strAccSQL = "Update SvcAccount Set CheckNoteID=" & lMyCheckNoteID & " Where CheckNoteID<1 " & strSQL & strFailSQL
            G_objService.DB_ExecUpdateSQL(strAccSQL)

            MakeCheckTotal(lMyCheckNoteID)

            ' True only when no detail failed. Even on a partial failure, the successful accounts
            ' are already linked and the totals recomputed.
            Return strFailSQL.Length = 0

        Else
            strErrorMsg = "未找到符合条件的账单!"
            Return False

        End If

    End Function

    '根据托单费用生成对账明细
    Public Function MakeAddFee(ByVal lMyCheckNoteID As Integer, _
                               ByVal lMyOrderFeeID As Integer) As Boolean

        Dim blnDisposeOK As Boolean = False

        Try
            Dim objFee As New SvcOrderFee
            objFee.SetService(G_objService)

            Dim objAccID As Integer = objFee.MakeFeeToAcc(lMyOrderFeeID)
            If objAccID > 0 Then
                blnDisposeOK = MakeAddAcc(lMyCheckNoteID, objAccID)
            End If

        Catch ex As Exception
            Throw ex

        End Try

        Return blnDisposeOK

    End Function


    '根据费用生成对账明细
    Public Function MakeAddFee(ByVal lMyCheckNoteID As Integer, _
                               ByVal strFeeIDs As String) As Boolean
        '根据ID字符串创建对账单
        'entity
        Dim objFee As New SvcOrderFee
        objFee.SetService(G_objService)
        'data Access
        Dim objChkNote As New SvcCheckNote
        objChkNote.SetService(G_objService)
        'tmp datatable
        Dim mytable As New DataTable
        ' Working table with one row per fee, holding its account, bill and current note link. The
        ' eligibility test below reads these columns.
        mytable.Columns.Add("OrderFeeID", Type.GetType("System.Int32"))
        mytable.Columns.Add("AccountID", Type.GetType("System.Int32"))
        mytable.Columns.Add("OrderBillID", Type.GetType("System.Int32"))
        mytable.Columns.Add("CheckNoteID", Type.GetType("System.Int32"))
        If objChkNote.LoadFromDB(lMyCheckNoteID) Then
            Dim strSQL As String = ""
            For i As Integer = 1 To G_objService.SB_SeperateGetCount(strFeeIDs, ",")
                Dim lOrderFeeID As Integer = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strFeeIDs, i, ","))
                ' Same term-building and " Or" trimming as the account overload, here on
                ' SvcOrderFee.OrderFeeID.
                If lOrderFeeID > 0 Then strSQL &= " Or SvcOrderFee.OrderFeeID=" & lOrderFeeID
            Next


            If strSQL.Length > 0 Then
                strSQL = " And (" & Right(strSQL, strSQL.Length - 3) & ")"
            End If

            If strSQL.Length = 0 Then
                strErrorMsg = "不可没有FeeID值!"
                Return False
            End If


            Dim strFeeSQL As String = ""
            Dim strFeeID As String = ""

            ' The left join keeps fees that have no account yet, so they can be given one in the
            ' loop.
            strFeeSQL = "Select SvcOrderFee.OrderFeeID,SvcOrderFee.AccountID,SvcAccount.CheckNoteID,SvcOrderFee.OrderBillID From SvcOrderFee left join SvcAccount on SvcOrderFee.AccountID=SvcAccount.AccountID Where 1=1 " & strSQL
            Dim rstSvcFeeClass As Recordset
            rstSvcFeeClass = G_objService.DB_ExecSelectSQL(strFeeSQL)
            Do While Not rstSvcFeeClass.EOF
                Dim rowTmp As DataRow = mytable.NewRow
                rowTmp("OrderFeeID") = G_objService.SB_MyVal(rstSvcFeeClass.Fields("OrderFeeID").Value)
                rowTmp("AccountID") = G_objService.SB_MyVal(rstSvcFeeClass.Fields("AccountID").Value)
                rowTmp("OrderBillID") = G_objService.SB_MyVal(rstSvcFeeClass.Fields("OrderBillID").Value)
                rowTmp("CheckNoteID") = G_objService.SB_MyVal(rstSvcFeeClass.Fields("CheckNoteID").Value)
                ' The account is created only when the fee has no account and its OrderBillID is
                ' positive. A fee with no bill keeps AccountID at 0 or below and is reported
                ' later.
                If rowTmp("AccountID") <= 0 Then
                    If rowTmp("OrderBillID") > 0 Then
                        Dim tmpAccID As Integer = objFee.MakeFeeToAcc(rstSvcFeeClass.Fields("OrderFeeID").Value)
                        If tmpAccID > 0 Then
                            rowTmp("AccountID") = tmpAccID
                        End If
                    End If
                End If
                mytable.Rows.Add(rowTmp)
                rstSvcFeeClass.MoveNext()
            Loop
            Dim sumCount As Integer = 0
            Dim strAccIDs As String = ""
            For i As Integer = 0 To mytable.Rows.Count - 1
                ' Eligible rows have a positive account and a CheckNoteID below 1; all other rows
                ' only add messages.
                If (mytable.Rows(i).Item("AccountID") > 0 And mytable.Rows(i).Item("CheckNoteID") < 1) Then
                    strAccIDs = strAccIDs & mytable.Rows(i).Item("AccountID") & ","
                    sumCount = sumCount + 1
                Else
                    If mytable.Rows(i).Item("CheckNoteID") > 0 Then
                        ' i is the zero-based position in the table, and each message ends with
                        ' "<BR>" so the accumulated text can be shown as separate lines.
                        strErrorMsg = strErrorMsg & "第" & i & "行已生成过对账单!<BR>"
                    End If
                    If mytable.Rows(i).Item("OrderBillID") <= 0 Then
                        strErrorMsg = strErrorMsg & "第" & i & "没有对应托单!<BR>"
                    End If
                End If
            Next
            If strAccIDs.Length > 0 Then
                ' Removes the trailing comma. For example, "12,15," becomes "12,15".
                strAccIDs = Left(strAccIDs, strAccIDs.Length - 1)
                Return MakeAddAcc(lMyCheckNoteID, strAccIDs)
            Else
                ' Returns False when no row was eligible; any reasons collected above stay in
                ' strErrorMsg.
                Return False
            End If
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Rebuilds the note total from its details. Credit is the sum of FeeAmount*ExchRate over
    ''' CreditDebitType 0, and Debit the same over type 1. The net (Debit minus Credit) is divided
    ''' by the note's own rate and then signed by ChkCdtDbtType.
    ''' </summary>
    Public Function MakeCheckTotal(ByVal lMyCheckNoteID As Integer) As Boolean

        Dim blnDisposeOK As Boolean = False

        ' A non-positive id returns False at once, without a message and without touching Me.
        If lMyCheckNoteID <= 0 Then
            Return False
        End If

        Try

            If LoadFromDB(lMyCheckNoteID) Then

                Dim strRstSQL As String = ""
                strRstSQL = "select SUM(Case when SvcAccount.CreditDebitType=0 then SvcCheckNoteDetail.FeeAmount *SvcCheckNoteDetail.ExchRate else 0 end) as Credit,"
                strRstSQL = strRstSQL & " sum(Case when SvcAccount.CreditDebitType=1 then  SvcCheckNoteDetail.FeeAmount *SvcCheckNoteDetail.ExchRate else 0 end) as Debit"
                strRstSQL = strRstSQL & " from SvcCheckNoteDetail "
                strRstSQL = strRstSQL & " inner join SvcAccount on SvcAccount.AccountID =SvcCheckNoteDetail.AccountID"
                strRstSQL = strRstSQL & " where SvcCheckNoteDetail.CheckNoteID=" & CStr(lMyCheckNoteID)
                Dim rstResult As Recordset
                rstResult = G_objService.DB_ExecSelectSQL(strRstSQL)
                ' If the recordset has no row, the previous ChkTotalCreditRMB and ChkTotalDebitRMB
                ' on Me are kept and used below.
                If Not rstResult.EOF Then
                    Me.ChkTotalCreditRMB = G_objService.SB_MyVal(rstResult.Fields("Credit").Value)
                    Me.ChkTotalDebitRMB = G_objService.SB_MyVal(rstResult.Fields("Debit").Value)
                End If
                ' A note rate of 0 is treated as 1. For example, Credit 300, Debit 1000 and rate 2
                ' give 350, which becomes -350 when ChkCdtDbtType is 0.
                Me.ChkTotalAmount = ((Me.ChkTotalDebitRMB - Me.ChkTotalCreditRMB) / IIf(Me.ChkExchRate = 0, 1, Me.ChkExchRate))
                If Me.ChkCdtDbtType = 0 Then
                    Me.ChkTotalAmount = Me.ChkTotalAmount * -1
                End If
                If SaveToDB() Then
                    blnDisposeOK = True
                Else
                    strErrorMsg = "SvcCheckNote保存出错了" & MyBase.ErrorMessage
                    G_objService.Sys_WriteDebug("AWFinMain.SvcCheckNote.MakeReCalculateCheckNote", strErrorMsg)
                End If

            Else
                strErrorMsg = "SvcCheckNote加载出错了" & MyBase.ErrorMessage
                G_objService.Sys_WriteDebug("AWFinMain.SvcCheckNote.MakeReCalculateCheckNote", strErrorMsg)

            End If

        Catch ex As Exception
            Throw ex

        End Try

        Return blnDisposeOK

    End Function


    ''' <summary>
    ''' Creates and saves a new note header first so that Me.CheckNoteID exists. It then adds each
    ''' comma-separated account through MakeAddAcc.
    ''' </summary>
    Public Function MakeFromAcc(ByVal strMyAccIDs As String) As Boolean

        Dim blnDisposeOK As Boolean = False

        Try

            ClearData()
            Me.ObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew

            ' FlowNo reads whatever CheckNoteType ClearData left, so the prefix is APA only when
            ' that value is 1.
            Me.CheckNoteFlowCode = FlowNo(Me.CheckNoteType)
            If SaveToDB() Then

                Dim strAccIDs() As String = strMyAccIDs.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                For Each strAccID As String In strAccIDs
                    ' strAccID is a String, so this calls the list overload with a single id. That
                    ' call reloads Me, but the id read on each pass stays the same note's id.
                    MakeAddAcc(Me.CheckNoteID, strAccID)
                Next

                ' Set once the header is saved; the results of the individual MakeAddAcc calls do
                ' not change the return value.
                blnDisposeOK = True

            End If

        Catch ex As Exception
            Throw ex

        End Try

        Return blnDisposeOK

    End Function


    ''' <summary>
    ''' Resolves each order fee to an account, creating one with MakeFeeToAcc when AccountID is 0 or
    ''' below. It then builds a note from the collected account ids through MakeFromAcc.
    ''' </summary>
    Public Function MakeFromFee(ByVal strMyOrderFeeIDs As String) As Boolean

        Dim blnDisposeOK As Boolean = False

        Try

            Dim objOrderFee As New SvcOrderFee
            objOrderFee.SetService(G_objService)


            '为托单费用生成费用
            Dim strAccIDs() As String = strMyOrderFeeIDs.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim strMyAccIDs As String = ""
            For Each strOrderFeeID As String In strAccIDs
                objOrderFee.LoadFromDB(G_objService.SB_MyVal(strOrderFeeID))
                Dim lAccID As Integer = -1
                If objOrderFee.AccountID <= 0 Then
                    lAccID = objOrderFee.MakeFeeToAcc(objOrderFee.OrderFeeID)
                Else
                    lAccID = objOrderFee.AccountID
                End If
                ' Builds "a,b,c" without a leading comma. An id of 0 or below is still appended,
                ' and MakeAddAcc later rejects it because its filter keeps only positive ids.
                strMyAccIDs = strMyAccIDs & IIf(strMyAccIDs = "", lAccID, "," & lAccID)
            Next

            '为费用生成对账单
            If MakeFromAcc(strMyAccIDs) Then
                blnDisposeOK = True
            End If


        Catch ex As Exception
            Throw ex

        End Try

        Return blnDisposeOK

    End Function


    ''' <summary>
    ''' Cancels a note. It sets CheckStatus to 20, appends a line with the person number and time,
    ''' and unlinks every detail by setting its AccountID to -1. Then it recomputes the check amount
    ''' of each formerly linked account. The note itself is saved last.
    ''' </summary>
    Public Function MakeCancel(ByVal lMyCheckNoteID As Integer) As Boolean
        Dim blnDisposeOK As Boolean = False
        Try
            If LoadFromDB(lMyCheckNoteID) Then
                CheckStatus = 20
                ' This change lives only on Me until the SaveToDB call at the end of the method.
                Me.CheckNote = Me.CheckNote & vbCrLf & "作废人:" & G_objService.LG_GetParaStr(101) & " 作废时间：" & Now().ToString("yyyy-MM-dd HH:mm:ss")

                Dim strRstSQL As String = ""
                strRstSQL = "select SvcCheckNoteDetail.AccountID from SvcCheckNoteDetail where SvcCheckNoteDetail.CheckNoteID=" & CStr(lMyCheckNoteID)
                Dim rstResult As Recordset
                rstResult = G_objService.DB_ExecSelectSQL(strRstSQL)
                Dim strAccountIds() As String = Nothing
                If Not rstResult.EOF Then
                    ' GetString uses "," as both the column and the row separator. With one
                    ' column, rows 5 and 7 give "5,7,", and the empty last piece is dropped by the
                    ' split.
                    strAccountIds = rstResult.GetString(StringFormatEnum.adClipString, -1, ",", ",", "").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                End If

                ' The ids are captured above before this update, because afterwards the details no
                ' longer point at their accounts.
                G_objService.DB_ExecUpdateSQL("update SvcCheckNoteDetail set AccountID=-1 where SvcCheckNoteDetail.CheckNoteID=" & CStr(lMyCheckNoteID))


                Dim objAcc As New SvcAccount
                objAcc.SetService(G_objService)
                If strAccountIds IsNot Nothing Then
                    ' Each account is recomputed after the unlinking, so its check amount no
                    ' longer counts this note's details.
                    strAccountIds.ToList.ForEach(Sub(x) objAcc.MakeReCalculateCheckAmount(Convert.ToInt32(G_objService.SB_MyVal(x))))
                End If

                If SaveToDB() Then
                    blnDisposeOK = True
                Else
                    strErrorMsg = "SvcCheckNote保存出错" & MyBase.ErrorMessage
                End If
            Else
                strErrorMsg = "SvcCheckNote加载出错" & MyBase.ErrorMessage
                G_objService.Sys_WriteDebug("AWFinMain.SvcCheckNote.MakeCheckNoteCancel", MyBase.ErrorMessage)
            End If


        Catch ex As Exception
            Throw ex

        End Try

        Return blnDisposeOK
    End Function


    '添加费用明细
    Public Function AddAccItemToCheckNote(ByVal lMyCheckNoteID As Integer, _
                                         ByVal lMyAccountID As Integer) As Boolean

        If Not LoadFromDB(lMyCheckNoteID) Then
            strErrorMsg = "数据加载失败!"
            Return False
        End If

        If ApplyFlag = 1 Then
            strErrorMsg = "已申请通过,不能新增费用明细!"
            Return False
        End If

        If CheckOverFlag = 1 Then
            strErrorMsg = "已审核通过,不能新增费用明细!"
            Return False
        End If

        If DeleteFlag = 1 Then
            strErrorMsg = "已作废,不能新增费用明细!"
            Return False
        End If

        If PrintFlag = 1 Then
            strErrorMsg = "已打印,不能新增费用明细!"
            Return False
        End If

        If FinishFlag = 1 Then
            strErrorMsg = "已完成,不能新增费用明细!"
            Return False
        End If

        Dim objFee As New FinFee
        objFee.SetService(G_objService)

        If Not objFee.LoadFromDBByAccount(lMyAccountID) Then
            strErrorMsg = "费用信息加载失败!" & objFee.ErrorMessage
            Return False
        End If

        If objFee.Obj_Acc.ConfirmFlag = 0 Then
            strErrorMsg = "未确认费用，不能新增费用明细"
            Return False
        End If

        '验证费用是否使用过
        If Me.CheckNoteType = 0 Then
            If objFee.Obj_Acc.CheckFlag = 1 Then
                strErrorMsg = "费用已经添加到对账单,不能重复使用费用！"
                Return False
            End If
        Else
            If objFee.Obj_Acc.PayFlag = 2 Then
                strErrorMsg = "费用已全部添加到了付款申请单中,不能重复使用费用！"
                Return False
            End If
        End If

        Dim objDetail As New SvcCheckNoteDetail
        objDetail.SetService(G_objService)

        objDetail.AccountID = lMyAccountID
        objDetail.CheckNoteID = lMyCheckNoteID
        objDetail.CurrencyType = objFee.Obj_Acc.CurrencyType
        ' The rate comes from FinFee.GetExchRate for the note currency, the fee currency, the
        ' current time and the note's department, not from the account's stored rate.
        objDetail.ExchRate = FinFee.GetExchRate(G_objService, Me.ChkCurrType, objFee.Obj_Acc.CurrencyType, Now, Me.DepartmentNo)
        objDetail.MakingDate = Now()
        objDetail.MakingPersonNo = G_objService.LG_GetParaStr(101)

        ' Type 0 takes the whole fee. Other types take the unpaid rest: for example,
        ' TotalFeeAmount 1000 with PaidAmount 400 gives 600.
        If CheckNoteType = 0 Then
            objDetail.FeeAmount = objFee.Obj_Acc.TotalFeeAmount
        Else
            objDetail.FeeAmount = objFee.Obj_Acc.TotalFeeAmount - objFee.Obj_Acc.PaidAmount
        End If


        If Not objDetail.SaveToDB() Then
            strErrorMsg = "明细数据保存失败！"
            Return False
        End If

        '确认费用
        If objFee.Obj_Acc.ConfirmFlag = 0 Then
            objFee.Obj_Acc.ConfirmFlag = 1
            objFee.Obj_Acc.ConfirmDate = Now()
            objFee.Obj_Acc.ConfirmPersonNo = G_objService.LG_GetParaStr(101)
            If Not objFee.SaveToDB() Then
                strErrorMsg = "费用自动确认失败！"
                Return False
            End If
        End If

        If CheckNoteType = 0 Then
            ' Copies the note's CheckNoteCode and CheckNoteFlowCode onto this account as
            ' FeeChkCode and CHKNumber, and marks it confirmed. The join restricts the update to
            ' this account's rows on type 0 notes. Replace doubles single quotes so the person
            ' number stays inside the SQL literal.
            G_objService.DB_ExecUpdateSQL("update SvcAccount set FeeChkCode= SvcCheckNote.CheckNoteCode,CHKNumber=SvcCheckNote.CheckNoteFlowCode,ConfirmFlag=1,ConfirmPersonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "',ConfirmDate='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "' from SvcCheckNote,SvcCheckNoteDetail ,SvcAccount where SvcCheckNote.CheckNoteID =SvcCheckNoteDetail.CheckNoteID and SvcAccount.AccountID =SvcCheckNoteDetail.AccountID and CheckNoteType=0 and SvcAccount.AccountID=" & lMyAccountID)
        Else

            ' For other note types, the same join copies the codes into FeeAPACode and APANumber
            ' instead, and the confirm fields are left alone.
            G_objService.DB_ExecUpdateSQL("update SvcAccount set FeeAPACode= SvcCheckNote.CheckNoteCode,APANumber=SvcCheckNote.CheckNoteFlowCode from SvcCheckNote,SvcCheckNoteDetail ,SvcAccount where SvcCheckNote.CheckNoteID =SvcCheckNoteDetail.CheckNoteID and SvcAccount.AccountID =SvcCheckNoteDetail.AccountID and CheckNoteType=" & CheckNoteType & " and SvcAccount.AccountID=" & lMyAccountID)

        End If


        SysAccLog.CheckNoteLog(G_objService, CheckNoteID, "添加费用明细 费用ID" & objDetail.AccountID)


        '重新计算金额

        If Not RecalculateAccount(lMyCheckNoteID, lMyAccountID, CheckNoteType) Then
            Return False
        End If

        If Not RecalculateCheckNote(lMyCheckNoteID) Then
            G_objService.Sys_WriteDebug("收付标志修改错误！", lMyCheckNoteID)
            Return False
        End If

        Return True


    End Function


    '移除费用明细
    Public Function DeleteAccItemFromCheckNote(ByVal lMyCheckNoteID As Integer, _
                                               ByVal lMyCheckNoteDetailID As Integer) As Boolean

        If Not LoadFromDB(lMyCheckNoteID) Then
            strErrorMsg = "数据加载失败!"
            Return False
        End If

        If ApplyFlag = 1 Then
            strErrorMsg = "已申请通过,不能移除费用明细!"
            Return False
        End If

        If CheckOverFlag = 1 Then
            strErrorMsg = "已审核通过,不能移除费用明细!"
            Return False
        End If

        If DeleteFlag = 1 Then
            strErrorMsg = "已作废,不能移除费用明细!"
            Return False
        End If

        If PrintFlag = 1 Then
            strErrorMsg = "已打印,不能移除费用明细!"
            Return False
        End If

        If FinishFlag = 1 Then
            strErrorMsg = "已完成,不能移除费用明细!"
            Return False
        End If


        Dim objDetail As New SvcCheckNoteDetail
        objDetail.SetService(G_objService)


        Dim lAccID As Integer = -1

        ' The detail's AccountID is captured before deletion, because the account checks, the code
        ' clearing and the recalculation all need it afterwards.
        If Not objDetail.LoadFromDB(lMyCheckNoteDetailID) Then
            strErrorMsg = "明细数据加载失败！"
            Return False
        Else
            lAccID = objDetail.AccountID
        End If


        '验证费用的开票与锁定状态
        Dim objAcc As New SvcAccount
        objAcc.SetService(G_objService)

        If Not objAcc.LoadFromDB(lAccID) Then
            strErrorMsg = objAcc.ErrorMessage
            Return False
        End If

        ' These account checks apply only to type 0 notes; removing from any other type goes
        ' straight to the delete.
        If Me.CheckNoteType = 0 Then
            If objAcc.InvoID > 0 And Me.InnerType = 170 Then
                strErrorMsg = "已开票不允许移除费用"
                Return False
            End If
            If Me.ChkCdtDbtType = 1 Then
                ' 1900-01-01 is the date RecalculateAccount writes when it clears CheckDate, so
                ' any later LockFeeDate counts as locked.
                If objAcc.LockFeeDate > CDate("1900-01-01") Then
                    strErrorMsg = "已锁费不允许移除费用"
                    Return False
                End If
            End If
            If objAcc.OverFlag = 1 Then
                strErrorMsg = "已销账不允许移除费用"
                Return False
            End If
            If objAcc.FinOverFlag = 1 Then
                strErrorMsg = "已过账不允许移除费用"
                Return False
            End If
        End If


        If Not objDetail.Delete(lMyCheckNoteDetailID) Then
            strErrorMsg = objDetail.ErrorMessage
            Return False

        Else

            ' Blanks only the code pair that matches the note type, mirroring the stamp written in
            ' AddAccItemToCheckNote.
            If CheckNoteType = 0 Then
                G_objService.DB_ExecUpdateSQL("update SvcAccount set FeeChkCode='',CHKNumber='' where  SvcAccount.AccountID=" & lAccID)
            Else
                G_objService.DB_ExecUpdateSQL("update SvcAccount set FeeAPACode= '',APANumber='' where SvcAccount.AccountID=" & lAccID)
            End If

            SysAccLog.CheckNoteLog(G_objService, CheckNoteID, "移除费用明细 费用ID" & lAccID)


            '重新计算金额

            If Not RecalculateAccount(lMyCheckNoteID, lAccID, CheckNoteType) Then
                Return False
            End If

            If Not RecalculateCheckNote(lMyCheckNoteID) Then
                Return False
            End If

            Return True


        End If

    End Function


    ''' <summary>
    ''' Recomputes the note direction and total from its linked details and saves them. Any lock
    ''' flag at 1 makes it return False without a message.
    ''' </summary>
    Public Function RecalculateCheckNote(ByVal lMyCheckNoteID As Integer, Optional lChangeDirectFlag As Integer = 0) As Boolean

        If Not LoadFromDB(lMyCheckNoteID) Then
            strErrorMsg = "数据加载失败!"
            Return False
        End If

        If ApplyFlag = 1 Then

            Return False
        End If

        If CheckOverFlag = 1 Then

            Return False
        End If

        If DeleteFlag = 1 Then
            Return False
        End If

        If PrintFlag = 1 Then

            Return False
        End If

        If FinishFlag = 1 Then
            Return False
        End If


        Dim strSQL As String = ""
        ' fee is FeeAmount times ExchRate, with a null product read as 0; the raw FeeAmount is
        ' selected too for notes in a foreign currency.
        strSQL &= " Select SvcCheckNoteDetail.FeeAmount,isnull(SvcCheckNoteDetail.FeeAmount*SvcCheckNoteDetail.ExchRate,0) as fee,SvcAccount.CreditDebitType  from SvcCheckNoteDetail "
        strSQL &= " inner join SvcAccount on SvcAccount.AccountID = SvcCheckNoteDetail.AccountID "
        strSQL &= " where SvcCheckNoteDetail.CheckNoteID=" & lMyCheckNoteID
        Dim dtres As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        Me.ChkTotalCreditRMB = (From r As DataRow In dtres Where r("CreditDebitType") = 0 Select r.Field(Of Decimal)("fee")).Sum
        Me.ChkTotalDebitRMB = (From r As DataRow In dtres Where r("CreditDebitType") = 1 Select r.Field(Of Decimal)("fee")).Sum

        ' Despite the names, decTotalAmtRMB is the unconverted credit FeeAmount sum and
        ' decTotalAmt the unconverted debit sum.
        Dim decTotalAmtRMB As Decimal = (From r As DataRow In dtres Where r("CreditDebitType") = 0 Select r.Field(Of Decimal)("FeeAmount")).Sum
        Dim decTotalAmt As Decimal = (From r As DataRow In dtres Where r("CreditDebitType") = 1 Select r.Field(Of Decimal)("FeeAmount")).Sum


        If CheckNoteType = 0 Then
            ' Type 0 direction is 0 only when the converted credit exceeds the debit; an exact tie
            ' gives 1.
            If Me.ChkTotalCreditRMB - Me.ChkTotalDebitRMB > 0 Then
                Me.ChkCdtDbtType = 0
            Else
                Me.ChkCdtDbtType = 1
            End If
            ' ChkCurrType 0 uses the converted difference, any other currency the raw one, both as
            ' absolute values. For example, converted credit 700 and debit 200 give direction 0
            ' and a total of 500.
            If Me.ChkCurrType = 0 Then
                Me.ChkTotalAmount = Math.Abs(Me.ChkTotalCreditRMB - Me.ChkTotalDebitRMB)
            Else
                Me.ChkTotalAmount = Math.Abs(decTotalAmtRMB - decTotalAmt)
            End If
        Else
            ' Non-zero types keep direction 0 and a signed total of converted credit minus debit,
            ' so the total can be negative.
            Me.ChkCdtDbtType = 0
            Me.ChkTotalAmount = Me.ChkTotalCreditRMB - Me.ChkTotalDebitRMB
        End If


        If Not SaveToDB() Then
            strErrorMsg = "信息保存失败！"
            Return False
        End If

        Return True


    End Function


    ''' <summary>
    ''' Sums FeeAmount over every detail of the account on notes of the given type, then sets the
    ''' account's state from that sum. Type 0 sets CheckFlag and its fields, and other types set
    ''' PaidAmount and PayFlag. Details unlinked to -1 no longer join and drop out of the sum.
    ''' </summary>
    Public Function RecalculateAccount(ByVal lMyCheckNoteID As Integer, _
                                       ByVal lMyAccountID As Integer, _
                                       Optional ByVal lMyCheckNoteType As Integer = 0) As Boolean

        Dim objAcc As New SvcAccount
        objAcc.SetService(G_objService)

        ' Ids of 0 or below count as success, so callers passing an unlinked detail's -1 do not
        ' fail.
        If lMyAccountID <= 0 Then
            Return True
        End If

        If Not objAcc.LoadFromDB(lMyAccountID) Then
            strErrorMsg = "费用数据加载失败！"
            Return False
        End If

        Dim strSQL As String = ""
        strSQL &= " select isnull(sum(SvcCheckNoteDetail.FeeAmount),0) as FeeAmount  from SvcCheckNoteDetail "
        strSQL &= " inner join SvcCheckNote on SvcCheckNote.CheckNoteID =SvcCheckNoteDetail.CheckNoteID "
        strSQL &= " and SvcCheckNote.CheckNoteType =" & lMyCheckNoteType
        strSQL &= " inner join SvcAccount on SvcAccount.AccountID = SvcCheckNoteDetail.AccountID "
        strSQL &= " and SvcAccount.AccountID =" & lMyAccountID
        ' Stays 0 when the query returns nothing, which then clears CheckFlag or sets PayFlag 0.
        Dim decAmt As Decimal = Nothing
        Dim dttmp As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        If dttmp IsNot Nothing Then
            If dttmp.Rows.Count > 0 Then
                decAmt = G_objService.SB_MyVal(dttmp.Rows(0)("FeeAmount"))
            End If


        End If

        If lMyCheckNoteType = 0 Then
            ' A type 0 account is checked only when its details sum to exactly TotalFeeAmount; 600
            ' of 1000 resets CheckFlag, person and date.
            If decAmt = objAcc.TotalFeeAmount Then
                objAcc.CheckFlag = 1
                objAcc.CheckPersonNo = G_objService.LG_GetParaStr(101)
                objAcc.CheckDate = Now()
                If objAcc.ConfirmFlag = 0 Then
                    objAcc.ConfirmFlag = 1
                    objAcc.ConfirmDate = Now()
                    objAcc.ConfirmPersonNo = G_objService.LG_GetParaStr(101)
                End If

            Else
                objAcc.CheckFlag = 0
                objAcc.CheckPersonNo = ""
                objAcc.CheckDate = CDate("1900-01-01")
            End If
        Else
            '付款标志
            objAcc.PaidAmount = decAmt
            ' PayFlag 2 when fully covered, 1 when partly covered, and 0 when nothing is covered.
            ' For example, total 1000 and sum 400 give 1. The pay person and date are stamped in
            ' every case.
            If Not objAcc.PaidAmount = 0 Then
                If objAcc.PaidAmount = objAcc.TotalFeeAmount Then
                    objAcc.PayFlag = 2
                Else
                    objAcc.PayFlag = 1
                End If
            Else
                objAcc.PayFlag = 0
            End If
            objAcc.PayPersonNo = G_objService.LG_GetParaStr(101)
            objAcc.PayDate = Now()
        End If

        If Not objAcc.SaveToDB() Then

            strErrorMsg = objAcc.ErrorMessage
            Return False
        End If
        Return True


    End Function


    '变更提交标志
    Public Function ChangeApplyFlag(ByVal lMyCheckNoteID As Integer, _
                                    ByVal lMyApplyFlag As Integer) As Boolean


        If Not LoadFromDB(lMyCheckNoteID) Then
            strErrorMsg = "信息加载失败！"
            Return False
        End If
        Dim strSQL As String = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' "
        Dim rstSvcSysClass As Recordset
        rstSvcSysClass = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rstSvcSysClass.EOF Then
            If G_objService.SB_MyVal(rstSvcSysClass.Fields("UserGroupNo").Value) = 38 Then
                strErrorMsg = "对不起，你的权限只读无法操作哦，喵~"
                Return False
            End If
        End If
        ApplyFlag = lMyApplyFlag
        ApplyDate = Now()
        ApplyPersonNo = G_objService.LG_GetParaStr(101)
        If Not SaveToDB() Then
            strErrorMsg = "信息保存失败！"
            Return False
        End If

        SysAccLog.CheckNoteLog(G_objService, lMyCheckNoteID, "将提交标志修改为" & IIf(lMyApplyFlag = 0, "N", "Y"))

        Return True

    End Function

    '变更审核标志
    Public Function ChangrCheckOverFlag(ByVal lMyCheckNoteID As Integer, _
                                   ByVal lMyCheckOverFlag As Integer) As Boolean
        If Not LoadFromDB(lMyCheckNoteID) Then
            strErrorMsg = "信息加载失败！"
            Return False
        End If
        Dim strSQL As String = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' "
        Dim rstSvcSysClass As Recordset
        rstSvcSysClass = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rstSvcSysClass.EOF Then
            If G_objService.SB_MyVal(rstSvcSysClass.Fields("UserGroupNo").Value) = 38 Then
                strErrorMsg = "对不起，你的权限只读无法操作哦，喵~"
                Return False
            End If
        End If
        CheckOverFlag = lMyCheckOverFlag
        CheckOverDate = Now()
        CheckOverPersonNo = G_objService.LG_GetParaStr(101)
        If Not SaveToDB() Then
            strErrorMsg = "信息保存失败！"
            Return False
        End If

        SysAccLog.CheckNoteLog(G_objService, lMyCheckNoteID, "将审核标志修改为" & IIf(lMyCheckOverFlag = 0, "N", "Y"))

        Return True
    End Function

    '变更完成标志
    Public Function ChangeFinishFlag(ByVal lMyCheckNoteID As Integer, _
                                     ByVal lMyFinishFlag As Integer) As Boolean

        If Not LoadFromDB(lMyCheckNoteID) Then
            strErrorMsg = "信息加载失败！"
            Return False
        End If

        FinishFlag = lMyFinishFlag
        FinishDate = Now()
        FinishPersonNo = G_objService.LG_GetParaStr(101)
        If Not SaveToDB() Then
            strErrorMsg = "信息保存失败！"
            Return False
        End If

        Dim strSQL As String

        ' Type 0 statements drive the fees' CheckFlag and type 1 statements their PayFlag, both
        ' set to the finish value. The statement flag is already saved, so an account that fails
        ' to load or save is just skipped.
        strSQL = "select distinct AccountID from SvcCheckNoteDetail,SvcCheckNote where SvcCheckNote.CheckNoteID =SvcCheckNoteDetail.CheckNoteID and CheckNoteType =0 and  SvcCheckNoteDetail.CheckNoteID =" & lMyCheckNoteID
        Dim dtAccChk As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        If dtAccChk IsNot Nothing Then
            Dim objAcc As SvcAccount
            For i = 0 To dtAccChk.Rows.Count - 1
                objAcc = New SvcAccount
                objAcc.SetService(G_objService)
                If objAcc.LoadFromDB(G_objService.SB_MyVal(dtAccChk.Rows(i)("AccountID").ToString)) Then
                    objAcc.CheckFlag = lMyFinishFlag
                    objAcc.CheckPersonNo = G_objService.LG_GetParaStr(101)
                    objAcc.CheckDate = Now()
                    If objAcc.SaveToDB() Then
                        SysAccLog.AccountLog(G_objService, G_objService.SB_MyVal(dtAccChk.Rows(i)("AccountID").ToString), "将费用对账标志修改为" & IIf(lMyFinishFlag = 0, "N", "Y"))
                    End If

                End If
            Next
        End If


        strSQL = "select distinct AccountID from SvcCheckNoteDetail,SvcCheckNote where SvcCheckNote.CheckNoteID =SvcCheckNoteDetail.CheckNoteID and CheckNoteType =1 and  SvcCheckNoteDetail.CheckNoteID =" & lMyCheckNoteID
        Dim dtAccApa As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        If dtAccApa IsNot Nothing Then
            Dim objAcc As SvcAccount
            For i = 0 To dtAccApa.Rows.Count - 1
                objAcc = New SvcAccount
                objAcc.SetService(G_objService)
                If objAcc.LoadFromDB(G_objService.SB_MyVal(dtAccApa.Rows(i)("AccountID").ToString)) Then
                    objAcc.PayFlag = lMyFinishFlag
                    objAcc.PayPersonNo = G_objService.LG_GetParaStr(101)
                    objAcc.PayDate = Now()
                    If objAcc.SaveToDB() Then
                        SysAccLog.AccountLog(G_objService, G_objService.SB_MyVal(dtAccApa.Rows(i)("AccountID").ToString), "将费用申请标志修改为" & IIf(lMyFinishFlag = 0, "N", "Y"))
                    End If
                End If
            Next
        End If


        ' The note log entry is written even when some account updates were skipped.
        SysAccLog.CheckNoteLog(G_objService, lMyCheckNoteID, "将完成标志修改为" & IIf(lMyFinishFlag = 0, "N", "Y"))


        Return True

    End Function

    '变更打印标志
    Public Function ChangePrintFlag(ByVal lMyCheckNoteID As Integer, _
                                    ByVal lMyPrintFlag As Integer) As Boolean

        If Not LoadFromDB(lMyCheckNoteID) Then
            strErrorMsg = "信息加载失败！"
            Return False
        End If

        PrintFlag = lMyPrintFlag
        PrintDate = Now()
        PrintPersonNo = G_objService.LG_GetParaStr(101)

        If Not SaveToDB() Then
            strErrorMsg = "信息保存失败！"
            Return False
        End If


        SysAccLog.CheckNoteLog(G_objService, lMyCheckNoteID, "将打印标志修改为" & IIf(lMyPrintFlag = 0, "N", "Y"))


        Return True

    End Function


    '物理删除
    Public Function DeleteCheckNote(ByVal lMyCheckNoteID As Integer) As Boolean

        If Not LoadFromDB(lMyCheckNoteID) Then
            strErrorMsg = "信息加载失败！"
            Return False
        End If

        Dim strSQL As String = "select CheckNoteID from SvcCheckNoteDetail  where CheckNoteID=" & lMyCheckNoteID
        Dim rstDetail As Recordset
        rstDetail = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rstDetail.EOF Then
            strErrorMsg = "请先移除对账明细后，再删除对账单！"
            Return False
        End If

        strSQL = " select UserGroupNo,EmployeeNo from SysSetUserGroup where EmployeeNo ='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "'"
        Dim rstUserGroupNo As Recordset
        rstUserGroupNo = G_objService.DB_ExecSelectSQL(strSQL)
        Dim blnDelSuperior As Boolean
        If Not rstUserGroupNo.EOF Then
            ' When the person has a group row, the note's maker is refused and anyone else needs
            ' UserGroupNo "001" or "039". With no group row, none of these checks run.
            If Not Trim(MakingPersonNo) = Trim(G_objService.LG_GetParaStr(101)) Then
                blnDelSuperior = G_objService.SB_MyTrim(rstUserGroupNo.Fields("UserGroupNo").Value) = "001" Or G_objService.SB_MyTrim(rstUserGroupNo.Fields("UserGroupNo").Value) = "039"
                If blnDelSuperior Then
                    '允许创建人以外的主管删除
                Else
                    strErrorMsg = "对不起，你的权限无法操作~"
                    Return False

                End If
            Else
                strErrorMsg = "对不起，你的权限无法操作~"
                Return False
            End If
        End If

        If Not Delete(lMyCheckNoteID) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If


        Return True

    End Function

    '变更作废标志
    Public Function ChangeDeleteFlag(ByVal lMyCheckNoteID As Integer, _
                                     ByVal lMyDeleteFlag As Integer) As Boolean
        Dim strSQL As String
        If Not LoadFromDB(lMyCheckNoteID) Then
            strErrorMsg = "信息加载失败！"
            Return False
        End If
        strSQL = "select SvcAccount.AccountID from SvcCheckNoteDetail "
        strSQL &= " inner join SvcAccount on SvcCheckNoteDetail.AccountID =SvcAccount.AccountID"
        strSQL &= " And SvcAccount.OverFlag >=1 And  SvcCheckNoteDetail.CheckNoteID =" & lMyCheckNoteID
        Dim dtResult As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        If dtResult IsNot Nothing Then
            If dtResult.Rows.Count > 0 Then
                strErrorMsg = "所选中单子包含已销账费用，不允许作废，如数据问题，请联系财务处理！"
                Return False
            End If
        End If
        DeleteFlag = lMyDeleteFlag
        DeleteDate = Now()
        DeletePersonNo = G_objService.LG_GetParaStr(101)

        If Not SaveToDB() Then
            strErrorMsg = "信息保存失败！"
            Return False
        End If


        If lMyDeleteFlag = 1 Then
            Dim dtDetail As DataTable = G_objService.DB_ExecSelectSQLTable(" select CheckNoteDetailID,AccountID from SvcCheckNoteDetail where CheckNoteID=" & lMyCheckNoteID)
            For Each r As DataRow In dtDetail.Rows
                ' Each detail is unlinked before its account is recomputed, so the sum in
                ' RecalculateAccount no longer includes it.
                G_objService.DB_ExecUpdateSQL("update SvcCheckNoteDetail set AccountID=-1 where CheckNoteDetailID=" & r("CheckNoteDetailID"))
                If Not RecalculateAccount(lMyCheckNoteID, r("AccountID"), Me.CheckNoteType) Then
                    Return False
                End If

            Next
        End If

        ' Type 0 notes reset CheckFlag and type 1 notes reset PayFlag; failed loads or saves are
        ' skipped without stopping the method.
        strSQL = "select distinct AccountID from SvcCheckNoteDetail,SvcCheckNote where SvcCheckNote.CheckNoteID =SvcCheckNoteDetail.CheckNoteID and CheckNoteType =0 and  SvcCheckNoteDetail.CheckNoteID =" & lMyCheckNoteID
        Dim dtAccChk As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        If dtAccChk IsNot Nothing Then
            Dim objAcc As SvcAccount
            For i = 0 To dtAccChk.Rows.Count - 1
                objAcc = New SvcAccount
                objAcc.SetService(G_objService)
                If objAcc.LoadFromDB(G_objService.SB_MyVal(dtAccChk.Rows(i)("AccountID").ToString)) Then
                    objAcc.CheckFlag = 0
                    If objAcc.SaveToDB() Then
                        SysAccLog.AccountLog(G_objService, G_objService.SB_MyVal(dtAccChk.Rows(i)("AccountID").ToString), "对账单作废将费用对账标志修改为N")
                    End If
                End If
            Next
        End If

        strSQL = "select distinct AccountID from SvcCheckNoteDetail,SvcCheckNote where SvcCheckNote.CheckNoteID =SvcCheckNoteDetail.CheckNoteID and CheckNoteType =1 and  SvcCheckNoteDetail.CheckNoteID =" & lMyCheckNoteID
        Dim dtAccApa As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        If dtAccApa IsNot Nothing Then
            Dim objAcc As SvcAccount
            For i = 0 To dtAccApa.Rows.Count - 1
                objAcc = New SvcAccount
                objAcc.SetService(G_objService)
                If objAcc.LoadFromDB(G_objService.SB_MyVal(dtAccApa.Rows(i)("AccountID").ToString)) Then
                    objAcc.PayFlag = 0
                    If objAcc.SaveToDB() Then
                        SysAccLog.AccountLog(G_objService, G_objService.SB_MyVal(dtAccApa.Rows(i)("AccountID").ToString), "付款申请单作废将费用申请标志修改为N")
                    End If
                End If
            Next
        End If

        SysAccLog.CheckNoteLog(G_objService, lMyCheckNoteID, "将作废标志修改为" & IIf(lMyDeleteFlag = 0, "N", "Y"))


        Return True


    End Function

    '生成对账单流水号(CHK ,APA)
    Public Function FlowNo(ByVal lMyCheckNoteType As Integer) As String
        Dim strFlowNo As String = "CHK"
        If lMyCheckNoteType = 1 Then
            strFlowNo = "APA"
        End If
        Try
            strFlowNo = strFlowNo & Format(Now(), "yyMMdd")
            Dim strNewID As String = G_objService.SB_GetNextIndex("SvcCheckNote", "CheckNoteFlowCode", "substring(CheckNoteFlowCode,1,9)='" & strFlowNo & "'and len(CheckNoteFlowCode)=12", "001")
            ' A value longer than three characters from SB_GetNextIndex is used as the whole code;
            ' otherwise it is appended as the suffix, for example "007".
            If strNewID.Length > 3 Then
                strFlowNo = strNewID
            Else
                strFlowNo = strFlowNo & strNewID
            End If
        Catch ex As Exception
            G_objService.Sys_WriteDebug("FlowNo", ex.Message)
            Throw ex
        End Try
        Return strFlowNo
    End Function

    '变更对账单汇率

    Public Function ChangeDetailExchangeRate(ByVal lMyCheckNoteDetailID As Integer, ByVal dMyExchangeRate As Decimal) As Boolean
        Dim objDetail As New SvcCheckNoteDetail
        objDetail.SetService(G_objService)
        If Not objDetail.LoadFromDB(lMyCheckNoteDetailID) Then
            strErrorMsg = objDetail.ErrorMessage
            Return False
        End If
        Dim strMsg As String = "修改费用明细汇率 从" & objDetail.ExchRate & "修改成" & dMyExchangeRate
        objDetail.ExchRate = dMyExchangeRate
        If Not objDetail.SaveToDB() Then
            strErrorMsg = objDetail.ErrorMessage
            Return False
        Else
            SysAccLog.CheckNoteLog(G_objService, objDetail.CheckNoteID, strMsg)
            If Not RecalculateCheckNote(objDetail.CheckNoteID) Then
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Changes one detail's FeeAmount, capped at the account total minus what other type 1 details
    ''' of the same account already hold. It then recomputes the account as type 1 and the note.
    ''' </summary>
    Public Function ChangeDetailAmount(ByVal lMyCheckNoteDetailID As Integer, ByVal dMyAmount As Decimal) As Boolean
        Dim objDetail As New SvcCheckNoteDetail
        objDetail.SetService(G_objService)
        Dim decMaxAmount As Decimal
        Dim dttmp As DataTable

        If Not objDetail.LoadFromDB(lMyCheckNoteDetailID) Then
            strErrorMsg = objDetail.ErrorMessage
            Return False
        End If

        Dim objAcc As New SvcAccount
        objAcc.SetService(G_objService)
        If Not objAcc.LoadFromDB(objDetail.AccountID) Then
            strErrorMsg = "费用数据加载出错！"
            Return False
        End If

        decMaxAmount = objAcc.TotalFeeAmount

        Dim strSQL As String = ""
        strSQL &= " select isnull(sum(SvcCheckNoteDetail.FeeAmount),0)  from SvcCheckNoteDetail "
        strSQL &= " inner join SvcCheckNote  on SvcCheckNote.CheckNoteID =SvcCheckNoteDetail.CheckNoteID "
        strSQL &= " and SvcCheckNoteDetail.CheckNoteDetailID <> " & lMyCheckNoteDetailID
        strSQL &= " and SvcCheckNoteDetail.AccountID =" & objDetail.AccountID
        strSQL &= " and SvcCheckNote.CheckNoteType =1"
        dttmp = G_objService.DB_ExecSelectSQLTable(strSQL)

        If dttmp IsNot Nothing Then
            If dttmp.Rows.Count > 0 Then
                ' For example, TotalFeeAmount 1000 with 300 on other type 1 details gives a cap of
                ' 700, so 800 is refused and 700 is allowed.
                decMaxAmount -= dttmp.Rows(0)(0)
            End If
        End If
        If dMyAmount > decMaxAmount Then
            strErrorMsg = "修改金额不能操作费用金额(去除了其他付款申请单已申请的金额)"
            Return False
        End If
        Dim strMsg As String = "修改费用明细汇率 从" & objDetail.FeeAmount & "修改成" & dMyAmount
        objDetail.FeeAmount = dMyAmount
        If Not objDetail.SaveToDB() Then
            strErrorMsg = objDetail.ErrorMessage
            Return False
        Else
            SysAccLog.CheckNoteLog(G_objService, objDetail.CheckNoteID, strMsg)
            If objDetail.AccountID > 0 Then
                ' The account is always recomputed as type 1 here, whatever the type of the
                ' detail's own note.
                If Not RecalculateAccount(objDetail.CheckNoteID, objDetail.AccountID, 1) Then
                    Return False
                End If
            End If

            If Not RecalculateCheckNote(objDetail.CheckNoteID) Then
                Return False
            End If
        End If
        Return True
    End Function

    '是否已经新增了明细

    Public Function CheckItem(ByVal lMyCheckNoteID As Integer) As Boolean
        Dim dttmp As DataTable
        Dim strSQL As String = "select COUNT(1) as num from SvcCheckNoteDetail where CheckNoteID =" & lMyCheckNoteID
        dttmp = G_objService.DB_ExecSelectSQLTable(strSQL)
        If dttmp Is Nothing Then
            Return False
        ElseIf dttmp.Rows.Count = 0 Then
            Return False
        ElseIf dttmp.Rows(0)("num") = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Checks a comma list of order fee ids before a type 0 note is built from them. Every linked
    ''' account must be confirmed, none may have PayFlag 2 or CheckFlag 1, and all must share one
    ''' currency, department and fee object.
    ''' </summary>
    Public Function VerifyCheckNote(ByVal strFeeIDs As String) As Boolean
        '从费用到对账单的快速生成
        '逻辑限制检验!
        Dim dtDetail As DataTable
        If strFeeIDs.Length < 0 Or strFeeIDs = "" Then
            strErrorMsg = "请选择费用！"
            Return False
        End If
        ' Reduces the list to integer text before it is placed inside the IN (...) clauses below.
        strFeeIDs = SafeIDList(strFeeIDs)

        ' These queries use inner joins, so fees without an account are not checked by any of the
        ' tests.
        Dim strSQL As String = "select SvcAccount.AccountID from SvcOrderFee inner join SvcAccount on SvcOrderFee.AccountID=SvcAccount .AccountID and SvcOrderFee.OrderFeeID  in (" & strFeeIDs & ") and SvcAccount.ConfirmFlag<>1 "
        Dim rstAccount As Recordset
        rstAccount = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rstAccount.EOF Then
            strErrorMsg = "选中费用必须确认"
            Return False
        End If
        strSQL = "select SvcAccount.AccountID from SvcOrderFee inner join SvcAccount on SvcOrderFee.AccountID=SvcAccount .AccountID and SvcOrderFee.OrderFeeID  in (" & strFeeIDs & ") and SvcAccount.PayFlag=2 "
        Dim rstAPACOUNT As Recordset
        rstAPACOUNT = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rstAPACOUNT.EOF Then
            strErrorMsg = "选中的费用,存在已生成付款申请单的费用"
            Return False
        End If
        strSQL = "select SvcAccount.AccountID from SvcOrderFee inner join SvcAccount on SvcOrderFee.AccountID=SvcAccount .AccountID and SvcOrderFee.OrderFeeID  in (" & strFeeIDs & ") and SvcAccount.CheckFlag=1 "
        Dim rstAccountCheck As Recordset
        rstAccountCheck = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rstAccountCheck.EOF Then
            strErrorMsg = "选中的费用,存在已生对账单的费用"
            Return False
        End If
        strSQL = "select SvcAccount.CurrencyType,SvcAccount.DepartmentNo,SvcAccount.FeeObjectNo from SvcOrderFee inner join SvcAccount on SvcOrderFee.AccountID=SvcAccount.AccountID and SvcOrderFee.OrderFeeID  in (" & strFeeIDs & ") group by SvcAccount.CurrencyType,SvcAccount.DepartmentNo,SvcAccount.FeeObjectNo"
        dtDetail = G_objService.DB_ExecSelectSQLTable(strSQL)
        If dtDetail IsNot Nothing Then
            ' The query groups by the three columns, so more than one row means the selection
            ' mixes fee objects, currencies or departments.
            If dtDetail.Rows.Count > 1 Then
                strErrorMsg = "选中费用的费用对象/币制/分公司必须一致"
                Return False
            End If

        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds a new type 0 note from a comma list of order fee ids. Its fee object, currency and
    ''' department come from the first group row, and its contact from the first matching contact of
    ''' that object. It then adds each linked account through AddAccItemToCheckNote.
    ''' </summary>
    Public Function MKAccCheckNote(ByVal strFeeIDs As String) As Boolean
        Dim strSQL As String = ""
        strFeeIDs = SafeIDList(strFeeIDs)
        Me.ClearData()
        Me.ObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew
        strSQL = "select SvcAccount.CurrencyType,SvcAccount.DepartmentNo,SvcAccount.FeeObjectNo from SvcOrderFee inner join SvcAccount on SvcOrderFee.AccountID=SvcAccount.AccountID and SvcOrderFee.OrderFeeID  in (" & strFeeIDs & ") group by SvcAccount.CurrencyType,SvcAccount.DepartmentNo,SvcAccount.FeeObjectNo"
        Dim dtDetail = G_objService.DB_ExecSelectSQLTable(strSQL)
        ' No matching account means no note is created and False is returned.
        If dtDetail IsNot Nothing AndAlso dtDetail.Rows.Count = 0 Then Return False
        If dtDetail IsNot Nothing Then
            ' Only the first group row is read; the single-group rule is enforced by
            ' VerifyCheckNote, not here.
            Me.CheckObjectNo = G_objService.SB_MyTrim(dtDetail.Rows(0)("FeeObjectNo"))
            strSQL = "select Top 1 MTContact.ContactNo,MTContact.Mobile,MTContact.EMail from MTObject left join MTContact on MTObject.ObjectNo=MTContact.ObjectNo where MTObject.ObjectNo='" & Replace(G_objService.SB_MyTrim(dtDetail.Rows(0)("FeeObjectNo")), "'", "''") & "'"
            Dim rstContact As Recordset
            rstContact = G_objService.DB_ExecSelectSQL(strSQL)
            If Not rstContact.EOF Then
                Me.CheckContactNo = G_objService.SB_MyTrim(rstContact.Fields("ContactNo").Value)
                Me.CheckContactTel = G_objService.SB_MyTrim(rstContact.Fields("Mobile").Value)
                Me.CheckContactEmail = G_objService.SB_MyTrim(rstContact.Fields("EMail").Value)
            End If

            Me.ChkCurrType = G_objService.SB_MyVal(dtDetail.Rows(0)("CurrencyType"))
            Me.DepartmentNo = G_objService.SB_MyTrim(dtDetail.Rows(0)("DepartmentNo"))
            Me.CheckNoteFlowCode = FlowNo(0)
            Me.MakingDate = Now
            Me.CheckNoteType = 0
            Me.MakingPersonNo = G_objService.LG_GetParaStr(101)
            If Me.SaveToDB Then
                strSQL = "select SvcAccount.AccountID from SvcOrderFee inner join SvcAccount on SvcOrderFee.AccountID=SvcAccount .AccountID and SvcOrderFee.OrderFeeID  in (" & strFeeIDs & ")"
                Dim dtAcc = G_objService.DB_ExecSelectSQLTable(strSQL)
                If dtAcc IsNot Nothing Then
                    For i = 0 To dtAcc.Rows.Count - 1
                        ' Stops at the first account that fails; the saved note and the details
                        ' added before it stay in place.
                        If Not Me.AddAccItemToCheckNote(Me.CheckNoteID, G_objService.SB_MyVal(dtAcc.Rows(i)("AccountID"))) Then Return False
                    Next
                End If
            Else
                Return False
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Returns the type 1 note that shares any account with the given type 0 note. If there is
    ''' none, it builds one from the type 0 note's fees and returns its id. It returns 0 when the
    ''' final recalculation fails and -1 when the source note does not load or the new note does not
    ''' save.
    ''' </summary>
    Public Function JumpChkPayMent(ByVal lMyChkNotID As Integer) As Integer
        '应收-付-一致性费用对账单找实付.！

        Dim objChk As New SvcCheckNote
        objChk.SetService(G_objService)
        Dim objChkNote As New SvcCheckNote
        objChkNote.SetService(G_objService)
        Dim lMyChkID As Integer = -1
        Dim strSQL As String = ""
        strSQL = "select Top 1 SvcCheckNote.CheckNoteID  from SvcCheckNote"
        strSQL &= "  inner join SvcCheckNoteDetail on SvcCheckNote.CheckNoteID=SvcCheckNoteDetail.CheckNoteID"
        strSQL &= "  And SvcCheckNote.CheckNoteType=1"
        strSQL &= "  And  SvcCheckNoteDetail. AccountID in("
        strSQL &= " select SvcCheckNoteDetail.AccountID from SvcCheckNote "
        strSQL &= " inner join SvcCheckNoteDetail on SvcCheckNote.CheckNoteID=SvcCheckNoteDetail.CheckNoteID"
        strSQL &= "  And SvcCheckNote.CheckNoteType=0"
        strSQL &= " and SvcCheckNoteDetail. CheckNoteID =" & lMyChkNotID
        strSQL &= " )"
        Dim rstChkPayment As Recordset
        rstChkPayment = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rstChkPayment.EOF Then
            ' Top 1 without an ORDER BY returns one matching note, and which one is not specified
            ' by the query.
            lMyChkID = G_objService.SB_MyVal(rstChkPayment.Fields("CheckNoteID").Value)
        Else
            '根据CHK创建APP,
            If objChk.LoadFromDB(lMyChkNotID) Then
                '创建APP
                objChkNote.CheckNoteFlowCode = objChkNote.FlowNo(1)
                ' The new note copies only the object and contact fields from the source note;
                ' currency and department are not copied.
                objChkNote.CheckObjectNo = objChk.CheckObjectNo
                objChkNote.CheckNoteType = 1
                objChkNote.CheckContactNo = objChk.CheckContactNo
                objChkNote.CheckContactTel = objChk.CheckContactTel
                objChkNote.CheckContactEmail = objChk.CheckContactEmail
                objChkNote.MakingDate = Now
                objChkNote.MakingPersonNo = G_objService.LG_GetParaStr(101)
                If objChkNote.SaveToDB Then
                    '获取费用ID
                    Dim strFeeIDs As String = objChkNote.GetFeeIDsByAccChkID(lMyChkNotID)

                    If Not strFeeIDs = "" Then
                        For i As Integer = 1 To G_objService.SB_SeperateGetCount(strFeeIDs, ",")
                            ' The text piece is converted implicitly to Integer for the FinFee
                            ' lookup.
                            Dim tmpFeeID As Integer = G_objService.SB_SeperateGetItem(strFeeIDs, i, ",")
                            Dim tmpObj As New FinFee '以fee序列创建对账
                            tmpObj.SetService(G_objService)
                            If tmpObj.LoadFromDB(tmpFeeID) Then
                                Dim tmpChkDetail As New SvcCheckNoteDetail
                                tmpChkDetail.SetService(G_objService)
                                tmpChkDetail.ClearData()
                                tmpChkDetail.ObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew
                                tmpChkDetail.AccountID = tmpObj.Obj_Acc.AccountID
                                tmpChkDetail.CheckNoteID = objChkNote.CheckNoteID
                                tmpChkDetail.CurrencyType = tmpObj.Obj_Acc.CurrencyType

                                ' The new detail uses rate 1 and the full TotalFeeAmount, unlike
                                ' AddAccItemToCheckNote, which looks up a rate and takes only the
                                ' unpaid rest.
                                tmpChkDetail.ExchRate = 1
                                tmpChkDetail.MakingDate = Now
                                tmpChkDetail.MakingPersonNo = G_objService.LG_GetParaStr(101)
                                tmpChkDetail.FeeAmount = tmpObj.Obj_Acc.TotalFeeAmount
                                If tmpChkDetail.SaveToDB Then
                                    tmpObj.Obj_Acc.APANumber = objChkNote.CheckNoteFlowCode
                                    ' PaidAmount is set to the full amount here;
                                    ' RecalculateAccount then replaces it with the type 1 detail
                                    ' sum and sets PayFlag.
                                    tmpObj.Obj_Acc.PaidAmount = tmpObj.Obj_Acc.TotalFeeAmount
                                    tmpObj.SaveToDB() '更新费用付款申请号及实付
                                    objChkNote.RecalculateAccount(objChkNote.CheckNoteID, tmpObj.Obj_Acc.AccountID, 1)
                                End If
                            End If
                        Next
                        ' A False result returns 0, even though the new note and its details are
                        ' already saved.
                        If objChkNote.RecalculateCheckNote(objChkNote.CheckNoteID, 0) = False Then

                            G_objService.Sys_WriteDebug("收付标志修改错误！", objChkNote.CheckNoteID)
                            Return 0
                        End If

                    End If

                    lMyChkID = objChkNote.CheckNoteID

                End If
            End If
        End If

        Return lMyChkID


    End Function
    ''' <summary>
    ''' Lists the OrderFeeIDs of every fee whose account is on the given note, comma-separated. An
    ''' account with several fees contributes each of them, and a note with no matches gives "".
    ''' </summary>
    Public Function GetFeeIDsByAccChkID(ByVal lAccChkID As Integer) As String
        Dim strFeeIDs As String = ""
        Dim strsql As String = ""
        strsql = "select SvcOrderFee.OrderFeeID  from SvcCheckNoteDetail"
        strsql &= " inner join SvcOrderFee on SvcOrderFee.AccountID=SvcCheckNoteDetail.AccountID"
        strsql &= " And  SvcCheckNoteDetail.CheckNoteID=" & lAccChkID
        Dim dtResult As DataTable = G_objService.DB_ExecSelectSQLTable(strsql)
        strFeeIDs = ""
        For i As Integer = 0 To dtResult.Rows.Count - 1
            strFeeIDs = strFeeIDs & G_objService.SB_MyTrim(dtResult.Rows(i)("OrderFeeID")) & ","
        Next i
        If strFeeIDs.Length > 0 Then
            strFeeIDs = Left(strFeeIDs, strFeeIDs.Length - 1)
        End If
        Return strFeeIDs
    End Function

    '费用ID列表只保留数字
    Private Function SafeIDList(ByVal strIDs As String) As String
        ' Each comma piece goes through SB_MyVal and CLng and back to text, and empty pieces are
        ' dropped. For example, "12,,7" becomes "12,7", and null or empty input gives "".
        If String.IsNullOrEmpty(strIDs) Then Return ""
        Dim lstIDs As New List(Of String)
        For Each strID As String In strIDs.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            lstIDs.Add(CLng(G_objService.SB_MyVal(strID)).ToString())
        Next
        Return String.Join(",", lstIDs)
    End Function
End Class
