Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

' SubMakeFeeSaveOneFee stands in neither version of WMSOPStkFeeMake; it is written here for
' MakeToOrderFee (SubMakeFeeInItemDayFM / SubMakeFeeInItemDayFMCredit).
Partial Public Class WMSOPStkFeeMake

    ''' <summary>
    ''' 生成一条仓储费: one SvcOrderFee row for a run of stock days of one stock line. Out5ID holds
    ''' the fee bill and Out4ID its item (Delete finds the bill's fees by Out5ID), Out1ID the stock
    ''' line; lCreditDebit is 1 for receivable bills and 0 for payable ones. The fee type is the one
    ''' of the bill's stock-fee group (TsInputFee, type 202). Zero-fee lines ("0费") are written too.
    ''' </summary>
    Private Sub SubMakeFeeSaveOneFee(ByVal lFeeMakeID As Integer, ByVal lFeeMakeItemID As Integer, ByVal lMyOrderBillID As Integer,
                                     ByVal lInMainID As Integer, ByVal lInItemID As Integer, ByVal lOutPreMainID As Integer, ByVal lOutMainID As Integer,
                                     ByVal strFeeObjNo As String, ByVal lCreditDebit As Integer, ByVal cUnitPrice As Decimal, ByVal cQty As Decimal,
                                     ByVal cAmount As Decimal, ByVal strDayTitle As String, ByVal strNote As String, ByVal dStkInQty As Decimal)
        Dim rs As ADODB.Recordset = SubParaSQL(G_objService, "Select FeeTypeNo From TsInputFee Where InputFeeType=202 And FeeGroupNo=? Order By StkFromDayCount", strStkFeeGrpNo)
        Dim oFee As New AWSvcMain.SvcOrderFee
        oFee.SetService(G_objService)
        oFee.OrderBillID = lMyOrderBillID
        oFee.FeeObjectNo = strFeeObjNo
        If Not rs.EOF Then oFee.FeeTypeNo = G_objService.SB_MyTrim(rs.Fields("FeeTypeNo").Value)
        oFee.CreditDebitType = lCreditDebit
        oFee.Unit = cQty
        oFee.UnitPrice = cUnitPrice
        oFee.FeeAmount = cAmount
        oFee.FeeNote = Trim(strDayTitle & " " & strNote)
        oFee.InMainID = lInMainID
        oFee.OutPreMainID = lOutPreMainID
        oFee.OutMainID = lOutMainID
        oFee.Out1ID = lInItemID
        oFee.Out4ID = lFeeMakeItemID
        oFee.Out5ID = lFeeMakeID
        oFee.MakingDate = Now
        oFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
        If oFee.SaveToDB() Then
            SubParaExec(G_objService, "Update WMSOPStkFeeMakeItem Set OrderFeeID=? Where StkFeeMakeItemID=?", oFee.OrderFeeID, lFeeMakeItemID)
        Else
            strErrorMsg = strErrorMsg & oFee.ErrorMessage
            G_objService.Sys_WriteDebug("SubMakeFeeSaveOneFee", "StkFeeMakeID=" & lFeeMakeID & " " & oFee.ErrorMessage)
        End If
    End Sub
End Class
