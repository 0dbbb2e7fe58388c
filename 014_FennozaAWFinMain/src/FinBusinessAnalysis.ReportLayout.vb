' Builds empty financial-analysis report grids by adding label columns and a fixed sequence of
' labelled rows to a caller-supplied DataTable, ready for other code to fill in. Both overloads of
' getNewdt write a "session" label column, one or more "amoney" value columns and a "totalmoney"
' column, then append rows whose labels embed the given year and the year before it. The
' one-column overload lays out sales, gross profit and gross margin rows. The overload taking a
' count adds count numbered value columns and continues with rows for taxes and fees, two cost
' allocations, pre-bonus profit, bonus and net profit. Every value cell starts as an empty string.
Imports CalvoBex
Imports System.Data.SqlClient
Imports LanleTec

Partial Public Class FinBusinessAnalysis
    Inherits SvcHBill


#Region "财务经营分析"

#Region "构建表头-总经办"
    ''' <summary>
    ''' Fills dt with 19 rows in three blocks: sales (7 rows), gross profit (7 rows) and gross
    ''' margin (5 rows), each with one "amoney" cell and one "totalmoney" cell left blank.
    ''' </summary>
    Public Function getNewdt(ByVal dt As DataTable, ByVal year As String) As Boolean
        ' dt must not already have these column names, or DataColumnCollection.Add throws
        ' DuplicateNameException. In practice the caller passes a fresh, empty table.
        dt.Columns.Add("session")
        dt.Columns.Add("amoney")
        dt.Columns.Add("totalmoney")
        '------------获取新表头
        Dim dr As DataRow
        ' Row order is the layout. Each NewRow/Rows.Add pair appends at the end, so a row's index
        ' is set by its place in this sequence.
        dr = dt.NewRow()
        dr("session") = "" & year & "年销售金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year & "年计划销售金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year & "年完成计划销售%"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        ' Val parses the leading digits of year, so year "2023" gives 2022 and the label
        ' "2022年销售金额". Text with no leading digits gives 0, so the label becomes "-1年销售金额".
        dr("session") = "" & Val(year) - 1 & "年销售金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        ' This label appears again in the gross-profit block, so the session text alone can't
        ' identify a row. Only its position tells the two apart.
        dr("session") = "增减%"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "全年销售计划金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "完成全年销售计划进度"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year & "年毛利金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr("session") = "" & year & "年计划毛利金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr("session") = "" & year & "年完成计划毛利%"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        ' Here year is subtracted directly instead of passing through Val. The string is converted
        ' implicitly, so year must be numeric text or this line throws InvalidCastException.
        dr("session") = "" & year - 1 & "年毛利金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr("session") = "增减%"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr("session") = "全年毛利计划金额"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "完成全年毛利计划进度"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        ' The margin block has no full-year rows. It compares the current rate with the plan
        ' ("较计划增减%") and with the prior year.
        dr("session") = "" & year & "年毛利率"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year & "年计划毛利率"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr("session") = "较计划增减%"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year - 1 & "年毛利率"
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        ' This label ends with a trailing space, so any exact text comparison against it must
        ' include the space.
        dr("session") = "同比增减% "
        dr("amoney") = ""
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        ' The result is always True. A failure shows up only as an exception from Columns.Add or
        ' an implicit year conversion.
        Return True
    End Function

#End Region

#Region "构建表头-生产运营部"
    ''' <summary>
    ''' Builds the wider layout with count value columns. Its first 19 rows repeat the labels and
    ''' order of the other overload, then 24 more rows follow, for 43 in total.
    ''' </summary>
    Public Function getNewdt(ByVal dt As DataTable, ByVal year As String, ByVal count As Integer) As Boolean
        dt.Columns.Add("session")

        ' Each row below uses its own loop variable from this list. They are used only as For
        ' counters and are reset to 0 by each loop, so no value carries from one row to the next.
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim q As Integer = 0
        Dim b As Integer = 0
        Dim c As Integer = 0
        Dim d As Integer = 0
        Dim e As Integer = 0
        Dim f As Integer = 0
        Dim g As Integer = 0
        Dim h As Integer = 0
        Dim i6 As Integer = 0
        Dim j6 As Integer = 0
        Dim k6 As Integer = 0
        Dim l6 As Integer = 0
        Dim m6 As Integer = 0
        Dim n4 As Integer = 0
        Dim o4 As Integer = 0
        Dim p4 As Integer = 0
        Dim q4 As Integer = 0
        Dim r4 As Integer = 0
        Dim s4 As Integer = 0
        Dim t4 As Integer = 0
        Dim u4 As Integer = 0
        Dim v4 As Integer = 0
        Dim w4 As Integer = 0
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim z As Integer = 0
        Dim a1 As Integer = 0
        Dim b1 As Integer = 0
        Dim c1 As Integer = 0
        Dim d1 As Integer = 0
        Dim e1 As Integer = 0
        Dim f1 As Integer = 0
        Dim g1 As Integer = 0
        Dim h1 As Integer = 0
        Dim i1 As Integer = 0
        Dim j1 As Integer = 0
        Dim k1 As Integer = 0
        Dim l1 As Integer = 0
        Dim m1 As Integer = 0
        Dim n1 As Integer = 0
        Dim o1 As Integer = 0
        Dim p1 As Integer = 0

        ' Value columns are named by index: count 3 gives amoney0, amoney1 and amoney2. If count
        ' is 0 or negative, no value columns are added and every fill loop below is skipped.
        For i = 0 To count - 1
            dt.Columns.Add("amoney" & i & "")
        Next
        ' totalmoney is added after the numbered columns, so it is always the last column, after
        ' session and the value columns.
        dt.Columns.Add("totalmoney")
        Dim dr As DataRow
        dr = dt.NewRow()
        dr("session") = "" & year & "年销售金额"
        ' Each row's loop blanks exactly the columns created above, because it uses the same 0 to
        ' count-1 range. Changing one range without the others would leave cells DBNull or refer
        ' to a missing column.
        For j = 0 To count - 1
            dr("amoney" & j & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year & "年计划销售金额"
        For q = 0 To count - 1
            dr("amoney" & q & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year & "年完成计划销售%"
        For b = 0 To count - 1
            dr("amoney" & b & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        ' Same Val behaviour as in the first overload: year "2023" gives the label "2022年销售金额".
        dr("session") = "" & Val(year) - 1 & "年销售金额"
        For c = 0 To count - 1
            dr("amoney" & c & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "增减%"
        For d = 0 To count - 1
            dr("amoney" & d & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "全年销售计划金额"
        For e = 0 To count - 1
            dr("amoney" & e & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "完成全年销售计划进度"
        For f = 0 To count - 1
            dr("amoney" & f & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year & "年毛利金额"
        For g = 0 To count - 1
            dr("amoney" & g & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr("session") = "" & year & "年计划毛利金额"
        For h = 0 To count - 1
            dr("amoney" & h & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr("session") = "" & year & "年完成计划毛利%"
        For i6 = 0 To count - 1
            dr("amoney" & i6 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        ' From here on, prior-year labels use year - 1 directly. A non-numeric year therefore
        ' passes the Val line above but throws here.
        dr("session") = "" & year - 1 & "年毛利金额"
        For j6 = 0 To count - 1
            dr("amoney" & j6 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr("session") = "增减%"
        For k6 = 0 To count - 1
            dr("amoney" & k6 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr("session") = "全年毛利计划金额"
        For l6 = 0 To count - 1
            dr("amoney" & l6 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "完成全年毛利计划进度"
        For m6 = 0 To count - 1
            dr("amoney" & m6 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year & "年毛利率"
        For n4 = 0 To count - 1
            dr("amoney" & n4 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year & "年计划毛利率"
        For o4 = 0 To count - 1
            dr("amoney" & o4 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr("session") = "较计划增减%"
        For p4 = 0 To count - 1
            dr("amoney" & p4 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year - 1 & "年毛利率"
        For q4 = 0 To count - 1
            dr("amoney" & q4 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "同比增减% "
        For r4 = 0 To count - 1
            dr("amoney" & r4 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        ' The taxes-and-fees block and the four blocks after it, except bonus and net profit,
        ' follow a five-row pattern: actual, plan, change against plan, prior year, and
        ' year-on-year change.
        dr = dt.NewRow()
        dr("session") = "" & year & "年费税金额"
        For s4 = 0 To count - 1
            dr("amoney" & s4 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year & "年计划费税金额"
        For t4 = 0 To count - 1
            dr("amoney" & t4 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "较计划增减%"
        For u4 = 0 To count - 1
            dr("amoney" & u4 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year - 1 & "年费税金额"
        For v4 = 0 To count - 1
            dr("amoney" & v4 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "同比增减% "
        For w4 = 0 To count - 1
            dr("amoney" & w4 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        ' The management-cost allocation block repeats the same five-row pattern as the taxes
        ' block.
        dr("session") = "" & year & "年管理费用分摊金额"
        For x = 0 To count - 1
            dr("amoney" & x & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year & "年计划管理费用分摊金额"
        For y = 0 To count - 1
            dr("amoney" & y & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "较计划增减%"
        For z = 0 To count - 1
            dr("amoney" & z & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year - 1 & "年管理费用分摊金额"
        For a1 = 0 To count - 1
            dr("amoney" & a1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "同比增减% "
        For b1 = 0 To count - 1
            dr("amoney" & b1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        ' The operating-cost allocation block also uses the five-row pattern, placed directly
        ' after management costs.
        dr("session") = "" & year & "年操作费用分摊金额"
        For c1 = 0 To count - 1
            dr("amoney" & c1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year & "年计划操作费用分摊金额"
        For d1 = 0 To count - 1
            dr("amoney" & d1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "较计划增减%"
        For e1 = 0 To count - 1
            dr("amoney" & e1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year - 1 & "年操作费用分摊金额"
        For f1 = 0 To count - 1
            dr("amoney" & f1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "同比增减% "
        For g1 = 0 To count - 1
            dr("amoney" & g1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        ' The pre-bonus profit block also follows the five-row pattern, so any row index that
        ' comes after it depends on every block above staying the same length.
        dr("session") = "" & year & "年发奖前利润金额"
        For h1 = 0 To count - 1
            dr("amoney" & h1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year & "年计划发奖前利润金额"
        For i1 = 0 To count - 1
            dr("amoney" & i1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "较计划增减%"
        For j1 = 0 To count - 1
            dr("amoney" & j1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year - 1 & "年发奖前利润金额"
        For k1 = 0 To count - 1
            dr("amoney" & k1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "同比增减% "
        For l1 = 0 To count - 1
            dr("amoney" & l1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        ' The bonus block has only three rows: current year, prior year and year-on-year change.
        ' It has no plan or change-against-plan rows.
        dr("session") = "" & year & "年奖金"
        For m1 = 0 To count - 1
            dr("amoney" & m1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "" & year - 1 & "年奖金"
        For n1 = 0 To count - 1
            dr("amoney" & n1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        dr("session") = "同比增减% "
        For o1 = 0 To count - 1
            dr("amoney" & o1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        dr = dt.NewRow()
        ' Net profit is a single current-year row with no plan or prior-year comparison, and it is
        ' the last row, at index 42.
        dr("session") = "" & year & "年净利润金额"
        For p1 = 0 To count - 1
            dr("amoney" & p1 & "") = ""
        Next
        dr("totalmoney") = ""
        dt.Rows.Add(dr)
        ' As in the other overload, True is returned unconditionally once all 43 rows are added.
        Return True
    End Function

#End Region
#End Region


End Class
