Option Strict Off
Option Explicit On

Imports CalvoBex

' SubMakeToOrderFee stands in no file of FunMakeFeeBase; it is written here for MakeAutoFee.
Partial Public Class FunMakeFeeBase

    ''' <summary>
    ''' 规则转费用: every checked rule (fee object, fee type and amount present) becomes one
    ''' AWSvcMain.SvcOrderFee in oDestFeeList, unsaved; Out1ID..Out5ID carry the caller's links.
    ''' The rules that fail the check are named in strErrorMsg.
    ''' </summary>
    Private Sub SubMakeToOrderFee()
        Dim oFeeItem As FunFeeItem, oDestFee As AWSvcMain.SvcOrderFee
        For J As Integer = 0 To oFeeRuleList.Count - 1
            oFeeItem = oFeeRuleList.Item(J)
            If SubCheckFeeItemValid(oFeeItem, J) Then
                oDestFee = New AWSvcMain.SvcOrderFee
                oDestFee.SetService(G_objService)
                oDestFee.FeeObjectNo = oFeeItem.FeeObjectNo
                oDestFee.FeeTypeNo = oFeeItem.FeeTypeNo
                oDestFee.Unit = oFeeItem.Unit
                oDestFee.UnitPrice = oFeeItem.UnitPrice
                oDestFee.FeeAmount = oFeeItem.FeeAmount
                oDestFee.CreditDebitType = oFeeItem.CreditDebitType
                oDestFee.CurrencyType = oFeeItem.CurrencyType
                oDestFee.AccountType = oFeeItem.AccountType
                oDestFee.FeePayType = oFeeItem.FeePayType
                oDestFee.UnitType = oFeeItem.UnitType
                oDestFee.FeeNote = oFeeItem.FeeNote
                oDestFee.ClassNo = oFeeItem.ClassNo
                oDestFee.TaxAmount = oFeeItem.TaxAmount
                oDestFee.DepartmentNo = oFeeItem.DepartmentNo
                oDestFee.Out1ID = lOut1ID
                oDestFee.Out2ID = lOut2ID
                oDestFee.Out3ID = lOut3ID
                oDestFee.Out4ID = lOut4ID
                oDestFee.Out5ID = lOut5ID
                oDestFee.MakingDate = Now
                oDestFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oDestFeeList.Add(oDestFee)
            End If
        Next J
    End Sub
End Class
