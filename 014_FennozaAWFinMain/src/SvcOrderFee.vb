' Adds account generation to the order-fee record. MakeFeeToAcc(Integer) loads one fee, creates a
' new SvcAccount from its amounts, tax, currency, rate and bill links, and stores the new
' AccountID back on the fee. The list and comma-separated overloads feed each ID into that method
' one by one, reusing this same instance, so afterwards its fields hold the last fee loaded.
' Checked failures are reported through ErrorMessage and a -1 result, while exceptions are
' rethrown.
Imports CalvoBex
Imports LanleTec

Public Class SvcOrderFee
    Inherits LanleTec.SvcOrderFee

    Private strErrorMsg As String

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' 费用生成账单
    ''' </summary>
    ''' <param name="lMyOrderFeeID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeFeeToAcc(lMyOrderFeeID As Integer) As Integer
        Dim objSvcAcc As SvcAccount
        Dim lRetVal = -1

        Try
            objSvcAcc = New SvcAccount
            objSvcAcc.SetService(G_objService)

            ' Non-positive IDs are rejected before any database read; every early exit returns -1
            ' and leaves the reason in strErrorMsg.
            If lMyOrderFeeID <= 0 Then
                strErrorMsg = "查询数据为非法数据"
                Return lRetVal
            End If

            If Not LoadFromDB(lMyOrderFeeID) Then
                strErrorMsg = "费用数据加载出错！"
                Return lRetVal
            End If

            ' Only a fee still holding AccountID -1 may proceed, so a second call for the same fee
            ' fails rather than creating another account.
            If OrderFeeID <= 0 Or AccountID <> -1 Then
                strErrorMsg = "费用无法重复生成账单"
                Return lRetVal
            End If

            objSvcAcc.ClearData()
            objSvcAcc.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objSvcAcc.AccExchRate = ExchangeRate
            objSvcAcc.AccountObjectNo = FeeObjectNo
            objSvcAcc.AccountType = AccountType
            objSvcAcc.TotalFeeAmount = FeeAmount
            objSvcAcc.TotalTaxAmount = TaxAmount
            objSvcAcc.CreditDebitType = CreditDebitType
            objSvcAcc.CurrencyType = CurrencyType
            objSvcAcc.MakingDate = Now
            objSvcAcc.OrderBillID = OrderBillID
            objSvcAcc.HBillID = HBillID

            If Not objSvcAcc.SaveToDB() Then
                strErrorMsg = "生成账单数据保存出错"
                Return lRetVal
            End If

            AccountID = objSvcAcc.AccountID
            lRetVal = objSvcAcc.AccountID

            ' Persists the new AccountID on the fee; its result is not checked, and the method
            ' returns the account ID either way.
            Call SaveToDB()

        Catch ex As Exception
            Throw ex
        End Try

        Return lRetVal
    End Function
    ''' <summary>
    ''' 重载-费用生成账单
    ''' </summary>
    ''' <param name="oList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeFeeToAcc(oList As List(Of Integer)) As Boolean
        Dim bRetVal = False
        Try

            ' Per-ID results are discarded, so True only means no exception escaped, and
            ' ErrorMessage keeps the last failure.
            oList.ForEach(Sub(x)
                              Call MakeFeeToAcc(x)
                          End Sub)
            bRetVal = True

        Catch ex As Exception
            Throw ex
        End Try

        Return bRetVal
    End Function
    ''' <summary>
    ''' 重载-费用生成账单
    ''' </summary>
    ''' <param name="oList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeFeeToAcc(oList As List(Of LanleTec.SvcOrderFee)) As Boolean
        Dim bRetVal = False
        Try

            oList.ForEach(Sub(x)
                              Call MakeFeeToAcc(x.OrderFeeID)
                          End Sub)
            bRetVal = True

        Catch ex As Exception
            Throw ex
        End Try

        Return bRetVal
    End Function
    ''' <summary>
    ''' 重载-费用生成账单,以逗号分割
    ''' </summary>
    ''' <param name="strOrderFeeIDs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeFeeToAcc(strOrderFeeIDs As String) As Boolean
        Dim bRetVal = False
        Try
            ' Empty pieces are dropped, so "5,,7" yields two IDs; each goes through SB_MyVal
            ' before CInt.
            Dim strIDs = strOrderFeeIDs.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)

            strIDs.ToList.ForEach(Sub(x)
                                      Call MakeFeeToAcc(CInt(G_objService.SB_MyVal(x)))
                                  End Sub)
            bRetVal = True

        Catch ex As Exception
            Throw ex
        End Try

        Return bRetVal
    End Function

End Class
