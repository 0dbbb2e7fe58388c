' Reads profit figures from the ledger. GetDatatable returns month-end close detail rows for one
' account prefix and period. getpercenter sums revenue and cost voucher lines per session number
' under a filter the caller supplies. Both run their SQL through
' G_objService.DB_ExecSelectSQLTable and share no state.
Option Strict Off
Option Explicit On

Imports System
Imports CalvoBex.Sys.Data
Imports CalvoBex.Sys
Imports CalvoBex.COM
Imports AWSysPrevlige.Com.Prevlige
Imports System.Data.SqlClient
Imports System.Data
Imports LanleTec.SvcBase
Partial Public Class FunJournaling
	Inherits LanleTec.SvcHBill


    ''' <summary>
    ''' Ignores strTime and returns True on every call.
    ''' </summary>
    Function Getprofit(ByVal strTime As String) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' 根据会计科目取详细数据
    ''' </summary>
    ''' <param name="strtime">时间</param>
    ''' <param name="item">Sop.Cnn.Text(会计科目)</param>
    ''' <returns>DataTable(详细数据)</returns>
    Public Function GetDatatable(ByVal strtime As String, ByVal item As String) As DataTable
        Dim strsql, ls, lm As String
        Dim dt As DataTable
        ' strtime is read by position: the first four characters give the year and the last two
        ' give the month, so "2023-05" yields 2023 and 05.
        ls = Left(strtime, 4)
        lm = Right(strtime, 2)
        ' Single quotes are doubled before each value is embedded. Rows match when the first four
        ' characters of CloseFinItem equal item, and that prefix also comes back as an unnamed
        ' first column.
        strsql = "select   left(CloseFinItem,4),* from FinMonthlyCloseDetail where left(CloseFinItem,4) ='" & Replace(item, "'", "''") & "'  and CloseYear='" & Replace(ls, "'", "''") & "' and CloseMonth='" & Replace(lm, "'", "''") & "' "
        dt = G_objService.DB_ExecSelectSQLTable(strsql, False)
        Return dt
    End Function

    ''' <param name="strsql">sql语句</param>
    ''' <param name="center">成本中心</param>
    ''' <param name="income">收入</param>
    ''' <param name="cost">成本</param>
    Public Function getpercenter(ByVal strsql As String, ByVal center As String, ByRef income As Decimal, _
                                            ByRef cost As Decimal) As Decimal
        Dim str As String
        Dim dt As DataTable

        str = "select  VouSessionNo,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) +sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) income,"
        str = str & " sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end)+sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) cost from FinVoucherFee ,FinVoucher   " & _
                                "where FinVoucherFee.VoucherID =FinVoucher.VoucherID"
        ' strsql is appended verbatim after the join condition, so it must begin with AND.
        str = str & "  and VouSessionNo <> '' " & strsql
        str = str & "  group by VouSessionNo"
        dt = G_objService.DB_ExecSelectSQLTable(str, False)
        ' The query returns one row per session, and only the first row is read, so the caller's
        ' filter decides whose totals come back. With no rows, both outputs are 0.
        If dt.Rows.Count > 0 Then
            income = Format(Val(dt.Rows(0).Item("income").ToString), "0.00")
            cost = Format(Val(dt.Rows(0).Item("cost").ToString), "0.00")
        Else
            income = 0
            cost = 0
        End If
        ' Results are passed back only through income and cost.
        Return 0


    End Function
End Class
