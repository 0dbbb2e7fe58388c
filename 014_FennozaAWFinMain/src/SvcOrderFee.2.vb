' Turns order fees into billing accounts. The Integer overload loads a fee into this instance and
' builds a new SvcAccount from its amounts, currency and bill references. It saves that account
' and writes the new AccountID back onto the fee. The list and string overloads call it once per
' id, so after a batch ErrorMessage holds the most recent failure.
Imports System.Console
Imports CalvoBex
Imports LanleTec
Imports System.Linq

Public Class SvcOrderFee
    Inherits LanleTec.SvcOrderFee

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Private strErrorMsg As String

    ''' <summary>
    ''' Returns the new AccountID. It returns -1 for a non-positive id, a load failure, a fee that
    ''' already has an account, or a failed account save.
    ''' </summary>
    Public Function MakeFeeToAcc(ByVal lMyOrderFeeID As Integer) As Integer
        Dim lRetID As Integer = -1
        If lMyOrderFeeID <= 0 Then
            strErrorMsg = "查询数据为非法数据"
        Else
            Dim svcA As New SvcAccount
            svcA.SetService(G_objService)
            Try
                If LoadFromDB(lMyOrderFeeID) Then
                    ' Only an AccountID of exactly -1 counts as unbilled, and any other value,
                    ' including 0, gets the duplicate message.
                    If Me.OrderFeeID > 0 And Me.AccountID = -1 Then '没生成账单，生成欠款信息
                        svcA.ClearData(False)
                        svcA.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStateNew
                        '结构转换
                        svcA.AccExchRate = Me.ExchangeRate ' 汇率有数据并正确
                        svcA.AccountObjectNo = Me.FeeObjectNo ' 逻辑上应该要往上查找Object，但由于业务重大差错，实际已经存储Object值，因此不再查找
                        svcA.AccountType = Me.AccountType
                        svcA.TotalFeeAmount = Me.FeeAmount
                        svcA.TotalTaxAmount = Me.TaxAmount
                        svcA.CreditDebitType = Me.CreditDebitType
                        svcA.CurrencyType = Me.CurrencyType
                        svcA.MakingDate = Now ' 只需要增加一个当前时间用于统计输出
                        svcA.OrderBillID = Me.OrderBillID
                        svcA.HBillID = Me.HBillID
                        ' The new id exists only after the account save, so the fee is updated
                        ' second.
                        If svcA.SaveToDB() Then
                            Me.AccountID = svcA.AccountID '更新账单ID
                            lRetID = svcA.AccountID
                            Me.SaveToDB()
                        Else
                            strErrorMsg = "生成账单数据保存出错"
                        End If
                    Else
                        strErrorMsg = "费用无法重复生成账单"
                    End If
                Else
                    strErrorMsg = "费用数据加载出错！"
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End If
        Return lRetID
    End Function

    Public Function MakeFeeToAcc(ByVal oList As List(Of Integer)) As Boolean

        Dim bRes As Boolean = False
        Try
            ' Each id's Integer result is discarded, and True means only that no exception
            ' escaped.
            oList.ForEach(Sub(x) MakeFeeToAcc(x))
            bRes = True
            Return bRes
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function MakeFeeToAcc(ByVal oList As List(Of LanleTec.SvcOrderFee)) As Boolean

        Dim bRes As Boolean = False
        Try
            oList.ForEach(Sub(x) MakeFeeToAcc(x.OrderFeeID))
            bRes = True
            Return bRes
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function MakeFeeToAcc(ByVal strOrderFeeIDs As String) As Boolean

        Dim bRes As Boolean = False
        Try
            ' Empty entries are dropped, so "3,,5" processes 3 and 5. Each item goes through
            ' SB_MyVal before CInt.
            Dim arrIDs As String() = strOrderFeeIDs.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            arrIDs.ToList.ForEach(Sub(x) MakeFeeToAcc(CInt(G_objService.SB_MyVal(x))))
            bRes = True
            Return bRes
        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
