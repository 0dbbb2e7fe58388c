''' <summary>
''' Extends the base check-note detail with two editing operations that depend on the status of the
''' parent check note. Each operation loads the detail row by ID and loads its SvcCheckNote through
''' the shared G_objService. Modify refuses when that note's CheckStatus is above zero, and delete
''' refuses when it is not zero. After a change, SvcAccount recalculates the account's checked
''' amount and the check note recomputes its total, so those two calls follow the write. Refusals
''' return False and leave a message in ErrorMessage, while exceptions are rethrown.
''' </summary>
Public Class SvcCheckNoteDetail
    Inherits LanleTec.SvcCheckNoteDetail
    ''' <summary>
    ''' Holds the reason for the last refusal and is never cleared on success, so it is meaningful
    ''' only after a False result.
    ''' </summary>
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    Public Function MakeCheckNodeDetailModeify(ByVal lMyCheckNoteDetailID As Integer, ByVal cMyFeeAmount As Decimal) As Boolean
        MakeCheckNodeDetailModeify = False
        If lMyCheckNoteDetailID <= 0 Then Return False
        Try
            '新建一个SvcCheckNote和SvcAccount
            '查出当前的CheckNoteDetail
            LoadFromDB(lMyCheckNoteDetailID)
            Dim myCheckNote As New SvcCheckNote
            myCheckNote.SetService(G_objService)
            myCheckNote.LoadFromDB(Me.CheckNoteID)
            If myCheckNote.CheckStatus > 0 Then
                strErrorMsg = "当前对账单状态非初始，不能修改费用！"
                Return False
            End If

            '取出CheckNoteDetail相应的Account
            Dim myAccount As New SvcAccount
            myAccount.SetService(G_objService)
            myAccount.LoadFromDB(Me.AccountID)
            Dim cFeeAmount As Decimal = 0
            Dim strSQL As String = ""
            ' Sums the fees of every other detail for the same account, leaving out the row being
            ' edited, so the new amount replaces its old value rather than adding to it. For
            ' example, others totalling 300, a new fee of 150 and an account total of 400 give 450
            ' > 400, which is refused.
            strSQL = "select isnull(SUM(SvcCheckNoteDetail.FeeAmount),0) as Fee " & _
                "from SvcCheckNoteDetail where " & _
                " SvcCheckNoteDetail.AccountID=" & Me.AccountID & _
                " and SvcCheckNoteDetail.CheckNoteDetailID<>" & lMyCheckNoteDetailID
            Dim myRs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not myRs.EOF Then
                cFeeAmount = G_objService.SB_MyVal(myRs.Fields("Fee").Value)
            End If

            ' The sign rule is keyed on the stored fee. A positive stored fee needs a positive new
            ' fee whose sum stays within TotalFeeAmount. Otherwise the new fee must be negative
            ' and the sum must not fall below TotalFeeAmount: others -100, new -50 and total -120
            ' give -150, which is refused.
            If Me.FeeAmount > 0 Then
                ''''''''''Me.FeeAmount > 0
                If cMyFeeAmount > 0 Then
                    '''cMyFeeAmount > 0
                    If ((cFeeAmount + cMyFeeAmount) > myAccount.TotalFeeAmount) Then
                        strErrorMsg = "对账单明细合计不能大于账单金额"
                        Return False
                    End If
                Else
                    ''''cMyFeeAmount <= 0 
                    strErrorMsg = "账单金额大于0,对账明细金额必须大于0"
                    Return False
                End If
            Else
                ''''Me.FeeAmount <= 0
                If cMyFeeAmount < 0 Then
                    '''cMyFeeAmount < 0
                    If ((cFeeAmount + cMyFeeAmount) < myAccount.TotalFeeAmount) Then
                        strErrorMsg = "对账单明细合计不能大于账单金额"
                        Return False
                    End If
                Else
                    ''''cMyFeeAmount >= 0 
                    strErrorMsg = "账单金额小于0,对账明细金额必须小于0"
                    Return False
                End If
            End If

            ' The fee is saved before the account and check-note recalculations, which receive
            ' only IDs.
            If myCheckNote.CheckStatus <= 0 Then
                '当前对账单可以修改
                Me.FeeAmount = cMyFeeAmount
                SaveToDB()
                myAccount.MakeReCalculateCheckAmount(Me.AccountID)
                myCheckNote.MakeCheckTotal(Me.CheckNoteID)
                MakeCheckNodeDetailModeify = True
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function MakeCheckNodeDetailDelete(ByVal lMyCheckNoteDetailID As Integer) As Boolean
        MakeCheckNodeDetailDelete = False
        If lMyCheckNoteDetailID <= 0 Then Return False
        Try
            '从数据库中读出当前明细
            LoadFromDB(lMyCheckNoteDetailID)
            '查出对账单状态
            Dim myCheckNote As New SvcCheckNote
            myCheckNote.SetService(G_objService)
            ' The IDs are copied before Delete, and the recalculations below use these copies.
            Dim lAccountID As Integer = Me.AccountID
            Dim lCheckNoteID As Integer = Me.CheckNoteID
            myCheckNote.LoadFromDB(Me.CheckNoteID)
            If myCheckNote.CheckStatus = 0 Then
                '删除当前明细
                Delete(lMyCheckNoteDetailID)
                Dim myAccount As New SvcAccount
                myAccount.SetService(G_objService)
                '重新计算账单的费用
                myAccount.MakeReCalculateCheckAmount(lAccountID)
                myCheckNote.MakeCheckTotal(lCheckNoteID)
                ' Detaches the account from the check note by setting its CheckNoteID to -1.
                If Me.AccountID > 1 Then
                    '把账单里的checkNoteID设置为-1
                    Dim strSQL As String = "Update SvcAccount Set CheckNoteID=-1 Where AccountID=" & Me.AccountID
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                End If
                Return True
            Else
                ' Any non-zero status, including a negative one, is refused here, unlike modify,
                ' which accepts status <= 0. The function then returns False.
                strErrorMsg = "当前对账单非初始,不能修改"
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
