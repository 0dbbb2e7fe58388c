''' <summary>
''' Recomputes an account's checked amount as the sum of FeeAmount over its SvcCheckNoteDetail rows.
''' It then sets the check flag, date and person by comparing that sum with TotalFeeAmount, and
''' saves the account. Load or save failures go to the debug log and ErrorMessage; the result is
''' True only after a successful save.
''' </summary>
Public Class SvcAccount : Inherits LanleTec.SvcAccount
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Function MakeReCalculateCheckAmount(lMyAccID As Integer) As Boolean
        ' Non-positive IDs return False without setting a message.
        MakeReCalculateCheckAmount = False : If lMyAccID <= 0 Then Return False
        Try
            If LoadFromDB(lMyAccID) = True Then
                Dim rsTemp As ADODB.Recordset, strSQL As String = ""
                ' isNull turns an account with no detail rows into a sum of 0.
                strSQL = "select isNull(SUM(FeeAmount),0) as Fee from SvcCheckNoteDetail where SvcCheckNoteDetail.AccountID =" & lMyAccID
                rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
                If rsTemp.EOF = False Then CheckAmount = G_objService.SB_MyVal(rsTemp.Fields("Fee").Value)
                rsTemp.Close()
                If CheckAmount = 0 Then '没有审核单号
                    CheckFlag = 0 : CheckDate = "1900-01-01" : CheckPersonNo = ""
                ElseIf CheckAmount = TotalFeeAmount Then '完全审核
                    CheckFlag = 1 : CheckDate = Now : CheckPersonNo = G_objService.LG_GetParaStr(101)
                Else
                    CheckFlag = 2 : CheckDate = Now : CheckPersonNo = G_objService.LG_GetParaStr(101)
                End If
                If SaveToDB() = False Then
                    strErrorMsg = "SvcAccount保存出错 " & MyBase.ErrorMessage
                    G_objService.Sys_WriteDebug("AWFinMain.SvcAccount.MakeReCalculate", strErrorMsg)
                Else
                    MakeReCalculateCheckAmount = True
                End If
            Else
                strErrorMsg = "SvcAccount加载出错 " & MyBase.ErrorMessage
                G_objService.Sys_WriteDebug("AWFinMain.SvcAccount.MakeReCalculate", strErrorMsg)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
