' Builds the lines of a subject detail report for one group of voucher entries. Each entry becomes
' a result row with a running balance, and a month subtotal row follows the group. The caller
' passes row_Total as the opening balance state. Each entry's balance is its debit minus credit,
' plus the carried debit balance minus the carried credit balance. row_Total is rewritten after
' every entry so the next entry builds on it, and after the loop it also gains the group's amount
' sums, so successive calls carry balances and totals forward.
Option Strict Off
Option Explicit On
Imports Fennoza.AWFinMain.DMReport.FunReportBase.Formula
Imports Fennoza.AWFinMain.DMReport.FunReportBase
Imports System.Data.SqlClient
Imports CalvoBex.SysConstants
Imports CalvoBex.SysServer
Imports CalvoBex.SysLog
Imports CalvoBex.SysGlobal
Imports AWFinMain.FINMAINGlobal
Imports Fennoza.AWFinMain.PubFinInMain
Imports CalvoBex.SysSecurity
Imports CalvoBex.SysBase
Imports CalvoBex.SysDBC
Imports CalvoBex.SysAdo

Partial Public Class FunReport

    Private Sub _GETReport_BMS_SubjectDetail_Line_Full(ByVal dataSource_Result As DataTable,
                                             ByVal row_Total As DataRow,
                                             ByVal dataSource_Basic() As DataRow)
        ' An empty group adds no rows, not even a subtotal, and leaves row_Total untouched, so the
        ' carried balance passes unchanged to the next call.
        If dataSource_Basic.Length = 0 Then
            Exit Sub
        End If

        ' Entries are ordered by subject number, then currency, both compared as text. Because the
        ' balance runs across entries in this order, changing the sort changes the balance each
        ' line shows.
        For Each dtrItem In dataSource_Basic.OrderBy(Function(t) t("FinItemNo").ToString).ThenBy(Function(t) t("Currency").ToString)
            Dim dtr = dataSource_Result.NewRow

            dataSource_Result.Rows.Add(dtr)

            dtr("FinItemNo") = dtrItem("FinItemNo")
            dtr("Currency") = dtrItem("Currency")
            dtr("VouDepartment") = dtrItem("VouDepartment")
            dtr("VouSession") = dtrItem("VouSession")
            dtr("VouUser") = dtrItem("VouUser")
            dtr("VouCostObject") = dtrItem("VouCostObject")
            dtr("VouObject") = dtrItem("VouObject")
            dtr("VouProject") = dtrItem("VouProject")

            dtr("VoucherDate") = dtrItem("VoucherDate")
            dtr("VoucherCode") = dtrItem("VoucherCode")
            dtr("VoucherNote") = dtrItem("VoucherNote")
            dtr("VouExchRate") = dtrItem("VouExchRate")
            dtr("VouFeeCDType") = dtrItem("VouFeeCDType")

            dtr("Original_Debit") = dtrItem("Original_Debit")
            dtr("Original_Credit") = dtrItem("Original_Credit")
            dtr("Local_Debit") = dtrItem("Local_Debit")
            dtr("Local_Credit") = dtrItem("Local_Credit")

            ' With DebitCreditFlag 1, a line shows only the balance side that matches its
            ' FinItemCDType (0 for debit, 1 for credit). Otherwise the net balance is shown on
            ' whichever side its sign falls.
            If G_objService.SB_MyVal(dtrItem("DebitCreditFlag")) = 1 Then
                ' Example: a carried debit balance of 100 and credit of 0, with an entry of debit
                ' 30 and credit 50, gives 30 - 50 + 100 - 0 = 80. The credit form on the next line
                ' is always its negation, -80.
                Dim Original_Debit_Balance = G_objService.SB_MyVal(dtrItem("Original_Debit")) - G_objService.SB_MyVal(dtrItem("Original_Credit")) + G_objService.SB_MyVal(row_Total("Original_Debit_Balance")) - G_objService.SB_MyVal(row_Total("Original_Credit_Balance"))
                Dim Original_Credit_Balance = G_objService.SB_MyVal(dtrItem("Original_Credit")) - G_objService.SB_MyVal(dtrItem("Original_Debit")) + G_objService.SB_MyVal(row_Total("Original_Credit_Balance")) - G_objService.SB_MyVal(row_Total("Original_Debit_Balance"))

                Dim Local_Debit_Balance = G_objService.SB_MyVal(dtrItem("Local_Debit")) - G_objService.SB_MyVal(dtrItem("Local_Credit")) + G_objService.SB_MyVal(row_Total("Local_Debit_Balance")) - G_objService.SB_MyVal(row_Total("Local_Credit_Balance"))
                Dim Local_Credit_Balance = G_objService.SB_MyVal(dtrItem("Local_Credit")) - G_objService.SB_MyVal(dtrItem("Local_Debit")) + G_objService.SB_MyVal(row_Total("Local_Credit_Balance")) - G_objService.SB_MyVal(row_Total("Local_Debit_Balance"))

                ' With FinItemCDType 1 and the example net of 80, both shown balances are 0: the
                ' debit side is hidden for that type, and the credit net of -80 is not positive.
                dtr("Original_Debit_Balance") = If(G_objService.SB_MyVal(dtrItem("FinItemCDType")) = 0, If(Original_Debit_Balance > 0, Original_Debit_Balance, 0), 0)
                dtr("Original_Credit_Balance") = If(G_objService.SB_MyVal(dtrItem("FinItemCDType")) = 1, If(Original_Credit_Balance > 0, Original_Credit_Balance, 0), 0)

                dtr("Local_Debit_Balance") = If(G_objService.SB_MyVal(dtrItem("FinItemCDType")) = 0, If(Local_Debit_Balance > 0, Local_Debit_Balance, 0), 0)
                dtr("Local_Credit_Balance") = If(G_objService.SB_MyVal(dtrItem("FinItemCDType")) = 1, If(Local_Credit_Balance > 0, Local_Credit_Balance, 0), 0)

                ' The carried balance keeps the full net, split by sign, even where the line shows 0.
                row_Total("Original_Debit_Balance") = If(Original_Debit_Balance > 0, Original_Debit_Balance, 0)
                row_Total("Original_Credit_Balance") = If(Original_Credit_Balance > 0, Original_Credit_Balance, 0)
                row_Total("Local_Debit_Balance") = If(Local_Debit_Balance > 0, Local_Debit_Balance, 0)
                row_Total("Local_Credit_Balance") = If(Local_Credit_Balance > 0, Local_Credit_Balance, 0)
            Else
                ' Example: a carried debit of 10 and credit of 0, with an entry of credit 40,
                ' gives 0 - 40 + 10 = -30. This is shown as a credit balance of 30 and a debit
                ' balance of 0.
                Dim Original_Debit_Balance = G_objService.SB_MyVal(dtrItem("Original_Debit")) - G_objService.SB_MyVal(dtrItem("Original_Credit")) + G_objService.SB_MyVal(row_Total("Original_Debit_Balance")) - G_objService.SB_MyVal(row_Total("Original_Credit_Balance"))
                dtr("Original_Debit_Balance") = If(Original_Debit_Balance > 0, Original_Debit_Balance, 0)
                dtr("Original_Credit_Balance") = If(Original_Debit_Balance < 0, Math.Abs(Original_Debit_Balance), 0)

                Dim Local_Debit_Balance = G_objService.SB_MyVal(dtrItem("Local_Debit")) - G_objService.SB_MyVal(dtrItem("Local_Credit")) + G_objService.SB_MyVal(row_Total("Local_Debit_Balance")) - G_objService.SB_MyVal(row_Total("Local_Credit_Balance"))
                dtr("Local_Debit_Balance") = If(Local_Debit_Balance > 0, Local_Debit_Balance, 0)
                dtr("Local_Credit_Balance") = If(Local_Debit_Balance < 0, Math.Abs(Local_Debit_Balance), 0)

                '同科目合计行始终等于最后一行。
                row_Total("Original_Debit_Balance") = dtr("Original_Debit_Balance")
                row_Total("Original_Credit_Balance") = dtr("Original_Credit_Balance")
                row_Total("Local_Debit_Balance") = dtr("Local_Debit_Balance")
                row_Total("Local_Credit_Balance") = dtr("Local_Credit_Balance")
            End If
        Next

        ' The subtotal row comes after all detail rows of the group. Its balances are read from
        ' row_Total only here, once the loop has left it holding the state after the last entry.
        Dim row_SubTotal = dataSource_Result.NewRow()
        dataSource_Result.Rows.Add(row_SubTotal)
        Try
            ' The month comes from the first row of the incoming array, not the first sorted line.
            ' If that value cannot be read as a date, the label falls back to the text without a
            ' month number.
            row_SubTotal("VoucherDate") = Month(dataSource_Basic(0)("VoucherDate")) & "月合计"
        Catch ex As Exception
            row_SubTotal("VoucherDate") = "月合计"
        End Try

        row_SubTotal("FinItemNo") = row_Total("FinItemNo")
        row_SubTotal("Currency") = row_Total("Currency")

        ' Amounts are summed over the whole group through the same SB_MyVal conversion the balance
        ' steps use.
        Dim dataTotal As Tuple(Of Double, Double, Double, Double) =
        New Tuple(Of Double, Double, Double, Double)(
                dataSource_Basic.Sum(Function(t) G_objService.SB_MyVal(t.Item("Original_Debit"))),
                dataSource_Basic.Sum(Function(t) G_objService.SB_MyVal(t.Item("Original_Credit"))),
                dataSource_Basic.Sum(Function(t) G_objService.SB_MyVal(t.Item("Local_Debit"))),
                dataSource_Basic.Sum(Function(t) G_objService.SB_MyVal(t.Item("Local_Credit"))))

        row_SubTotal("Original_Debit") = dataTotal.Item1
        row_SubTotal("Original_Credit") = dataTotal.Item2
        row_SubTotal("Local_Debit") = dataTotal.Item3
        row_SubTotal("Local_Credit") = dataTotal.Item4

        ' Closing balances are the carried state after the last entry. Under DebitCreditFlag 1
        ' this can show a balance that the last line itself displayed as 0.
        row_SubTotal("Original_Debit_Balance") = row_Total("Original_Debit_Balance")
        row_SubTotal("Original_Credit_Balance") = row_Total("Original_Credit_Balance")
        row_SubTotal("Local_Debit_Balance") = row_Total("Local_Debit_Balance")
        row_SubTotal("Local_Credit_Balance") = row_Total("Local_Credit_Balance")

        ' The amount columns of row_Total add the group sums to whatever they held before, so
        ' across calls they become running totals. Balances are not added here because the loop
        ' has already replaced them.
        row_Total("Original_Debit") = G_objService.SB_MyVal(row_Total("Original_Debit")) + dataTotal.Item1
        row_Total("Original_Credit") = G_objService.SB_MyVal(row_Total("Original_Credit")) + dataTotal.Item2
        row_Total("Local_Debit") = G_objService.SB_MyVal(row_Total("Local_Debit")) + dataTotal.Item3
        row_Total("Local_Credit") = G_objService.SB_MyVal(row_Total("Local_Credit")) + dataTotal.Item4
    End Sub
End Class
