' Builds an empty report template inside a caller-supplied DataTable, comparing one year's sales,
' gross profit and gross margin against plan and against the previous year. Both overloads add a
' label column "session", one or more value columns and a "totalmoney" column, then append the
' same 19 labelled rows in a fixed order, with every value cell set to an empty string to be
' filled later. The first overload gives a single "amoney" column, while the count overload gives
' numbered columns. Option Strict Off is needed because several previous-year labels subtract 1
' directly from the year string.
Option Strict Off
Imports LanleTec


Partial Public Class FunJournaling
    Inherits SvcHBill

    ''' <summary>
    ''' Adds the columns with the default String type. The table must not already hold any of these
    ''' column names, or Columns.Add throws. Always returns True.
    ''' </summary>
    Public Function getNewdt(ByVal dt As DataTable, ByVal year As String) As Boolean
        dt.Columns.Add("session")
        dt.Columns.Add("amoney")
        dt.Columns.Add("totalmoney")
        Dim dr As DataRow

        ' The first block of seven rows covers sales: actual, plan and percent of plan for the
        ' year; previous-year sales and change percent; then the annual plan and progress toward
        ' it.
        dr = dt.NewRow
        dr("session") = "" + year + "年销售金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "" + year + "年计划销售金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "" + year + "年完成计划销售%"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        ' Val reads the leading digits of year and yields 0 when there are none. For example,
        ' "2024" becomes "2023年销售金额", and an empty year becomes "-1年销售金额".
        dr("session") = "" & Val(year) - 1 & "年销售金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        ' This label appears again in the gross-profit block, so a row cannot be found uniquely by
        ' its "增减%" text.
        dr("session") = "增减%"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "全年销售计划金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        ' The second block of seven rows repeats the sales pattern for gross profit amounts.
        dr = dt.NewRow
        dr("session") = "完成全年销售计划进度"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "" + year + "年毛利金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "" + year + "年计划毛利金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "" + year + "年完成计划毛利%"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        ' Unlike Val, this late-bound String minus Integer converts the whole string to Double. A
        ' year such as "2024" gives "2023年毛利金额", but a non-numeric or empty year throws
        ' InvalidCastException here.
        dr("session") = "" & year - 1 & "年毛利金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "增减%"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "全年毛利计划金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "完成全年毛利计划进度"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)

        ' The final block of five rows covers gross margin rate: this year, plan, change versus
        ' plan, previous year, and year-on-year change.
        dr = dt.NewRow
        dr("session") = "" + year + "年毛利率"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "" + year + "年计划毛利率"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "较计划增减%"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "" & year - 1 & "年毛利率"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        ' This label text ends with a space, and that space is part of the stored value.
        dr("session") = "同比增减% "
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        Return True
    End Function

    ''' <summary>
    ''' Builds the same 19 rows as the single-column overload, with one value column per period. For
    ''' example, count = 3 adds amoney0, amoney1 and amoney2 between session and totalmoney. When
    ''' count is 0 or negative, no value columns are added and every inner loop is skipped. Always
    ''' returns True.
    ''' </summary>
    Public Function getNewdt(ByVal dt As DataTable, ByVal year As String, ByVal count As Integer) As Boolean
        Dim dr As DataRow
        Dim x As Integer
        dt.Columns.Add("session")
        For x = 0 To count - 1
            dt.Columns.Add("amoney" & x & "")
        Next x
        dt.Columns.Add("totalmoney")

        dr = dt.NewRow
        dr("session") = "" + year + "年销售金额"
        ' The column names must match those built in the loop above, so each amoneyN cell in the
        ' row is blanked.
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "" + year + "年计划销售金额"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "" + year + "年完成计划销售%"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        ' Uses the same Val-based previous-year label as the single-column overload.
        dr("session") = "" & Val(year) - 1 & "年销售金额"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "增减%"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "全年销售计划金额"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "完成全年销售计划进度"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "" + year + "年毛利金额"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "" + year + "年计划毛利金额"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "" + year + "年完成计划毛利%"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        ' Subtracts directly from the string, so a non-numeric year throws here, as in the
        ' single-column overload.
        dr("session") = "" & year - 1 & "年毛利金额"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "增减%"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "全年毛利计划金额"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "完成全年毛利计划进度"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)

        ' The gross-margin block follows the same row order as in the single-column overload.
        dr = dt.NewRow
        dr("session") = "" + year + "年毛利率"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "" + year + "年计划毛利率"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "较计划增减%"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "" & year - 1 & "年毛利率"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow
        dr("session") = "同比增减% "
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next x
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        Return True
    End Function

End Class
