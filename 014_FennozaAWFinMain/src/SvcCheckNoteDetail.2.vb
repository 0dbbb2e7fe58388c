' Edits or deletes single reconciliation-note detail rows and keeps the parent note and account
' totals in step. Each method loads the detail into this instance and then loads its SvcCheckNote
' through the shared G_objService. It refuses to act unless the note status is still initial.
' After a change, SvcAccount recomputes the account's checked amount and the note recomputes its
' own total. Rejections set ErrorMessage and return False, and exceptions are rethrown.
Imports System.Console
Imports CalvoBex
Imports LanleTec

Public Class SvcCheckNoteDetail
    Inherits LanleTec.SvcCheckNoteDetail

    ''' <summary>
    ''' Nothing in this class clears the message, so read it only after a False result.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Private strErrorMsg As String

    ''' <summary>
    ''' Replaces one detail's fee after checking the new amount's sign and its limit against the
    ''' account's TotalFeeAmount.
    ''' </summary>
    Public Function MakeCheckNodeDetailModeify(ByVal lMyCheckNoteDetailID As Integer, ByVal cMyFeeAmount As Decimal) As Boolean
        Dim bRet As Boolean = False
        If lMyCheckNoteDetailID <= 0 Then Return False
        Try
            Me.LoadFromDB(lMyCheckNoteDetailID)

            Dim dCheckDetailV As Decimal
            Dim svcC As New SvcCheckNote
            svcC.SetService(G_objService)
            svcC.LoadFromDB(Me.CheckNoteID)
            If svcC.CheckStatus > 0 Then
                strErrorMsg = "当前对账单状态非初始，不能修改费用！"
                Return False
            End If
            Dim objAcc As New SvcAccount
            objAcc.SetService(G_objService)
            objAcc.LoadFromDB(Me.AccountID)
            dCheckDetailV = 0

            Dim rs As ADODB.Recordset
            Dim strSql0 As String = ""
            ' Sums the fees of every other detail on the same account, so the new amount replaces
            ' this detail's old fee instead of adding to it. For example, others 300 plus new 150
            ' against a total of 400 gives 450, which is rejected.
            strSql0 = "select isnull(SUM(SvcCheckNoteDetail.FeeAmount),0) as Fee from SvcCheckNoteDetail where " & _
                " SvcCheckNoteDetail.AccountID=" & Me.AccountID & " and SvcCheckNoteDetail.CheckNoteDetailID<>" & lMyCheckNoteDetailID
            rs = G_objService.DB_ExecSelectSQL(strSql0, False)
            If Not rs.EOF Then
                dCheckDetailV = G_objService.SB_MyVal(rs.Fields("Fee").Value)
            End If

            ' The sign of this detail's stored fee chooses the rule, and zero takes the negative
            ' branch. A positive fee needs a positive new amount whose running sum stays at or
            ' below the account total. Otherwise the new amount must be negative and the sum must
            ' stay at or above the total.
            If Me.FeeAmount > 0 Then
                If cMyFeeAmount <= 0 Then
                    strErrorMsg = "账单金额大于0,对账明细金额必须大于0"
                    Return bRet
                End If
                If dCheckDetailV + cMyFeeAmount > objAcc.TotalFeeAmount Then '检查已对账金额=本次新对账金额>原账单金额
                    strErrorMsg = "对账单明细合计不能大于账单金额"
                    Return bRet
                End If
            Else
                If cMyFeeAmount >= 0 Then
                    strErrorMsg = "账单金额小于0,对账明细金额必须小于0"
                    Return bRet
                End If
                If dCheckDetailV + cMyFeeAmount < objAcc.TotalFeeAmount Then '检查已对账金额=本次新对账金额>原账单金额
                    strErrorMsg = "对账单明细合计不能大于账单金额"
                    Return bRet
                End If
            End If

            ' This always holds here, because a positive status already returned earlier.
            If svcC.CheckStatus <= 0 Then
                '检查对账单已有金额和账单金额，保证新金额小于或等于账单金额
                Me.FeeAmount = cMyFeeAmount
                Me.SaveToDB()

                objAcc.MakeReCalculateCheckAmount(Me.AccountID) ' 重新计算账单对账金额
                svcC.MakeCheckTotal(Me.CheckNoteID) ' 重新计算对账单金额
                bRet = True
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return bRet
    End Function

    Public Function MakeCheckNodeDetailDelete(ByVal lMyCheckNoteDetailID As Integer) As Boolean
        Dim bRet As Boolean = False
        If lMyCheckNoteDetailID <= 0 Then Return False
        Try
            Me.LoadFromDB(lMyCheckNoteDetailID)

            Dim svcC As New SvcCheckNote
            Dim i, j As Integer
            svcC.SetService(G_objService)
            ' The account and note ids are captured before Delete and are used for both
            ' recalculations after it.
            i = Me.AccountID
            j = Me.CheckNoteID
            svcC.LoadFromDB(Me.CheckNoteID)
            If svcC.CheckStatus = 0 Then
                Me.Delete(lMyCheckNoteDetailID)
                Dim objAcc As New SvcAccount
                objAcc.SetService(G_objService)
                objAcc.MakeReCalculateCheckAmount(i)
                svcC.MakeCheckTotal(j)

                If Me.AccountID > 1 Then
                    Dim strCommSql As String
                    strCommSql = "Update SvcAccount Set CheckNoteID=-1 Where AccountID=" & Me.AccountID
                    G_objService.DB_ExecUpdateSQL(strCommSql, False)
                End If

                bRet = True
            Else
                strErrorMsg = "当前对账单非初始,不能修改"
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return bRet
    End Function


End Class
