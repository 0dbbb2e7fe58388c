Imports CalvoBex.SystemBase
''' <summary>
''' Page class whose Load handler fills the public Decimal and String fields of its partial
''' declaration with aging buckets, monthly totals and daily totals. Each MakeVisualizeData method
''' runs one query and writes only its own set of fields, so a field whose data is missing keeps its
''' default of 0 or an empty string.
''' </summary>
Public Class BoardBMS
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Query text used only by MakeVisualizeData4 and MakeVisualizeData5; the first three methods
    ''' declare a local strSQL that hides this field.
    ''' </summary>
    Private strSQL As String = ""
    ''' <summary>
    ''' Result table shared by MakeVisualizeData4 and MakeVisualizeData5. Each one overwrites it, so
    ''' once Page_Load finishes it holds the daily result.
    ''' </summary>
    Private ObjData As DataTable = Nothing


    ''' <summary>
    ''' Runs on every request, postbacks included, because there is no IsPostBack check, so all five
    ''' queries hit the database each time. The calls write separate fields, but 4 and 5 must stay
    ''' sequential because they reuse strSQL and ObjData.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MakeVisualizeData1()

        MakeVisualizeData2()

        MakeVisualizeData3()

        MakeVisualizeData4()

        MakeVisualizeData5()
    End Sub
    ''' <summary>
    ''' Receivable aging: sums the outstanding part (TotalFeeAmount minus OverFeeAmount, rounded to
    ''' 2 places) of invoices with CreditDebitType=1 into five buckets by invoice age in days,
    ''' measured against the database clock.
    ''' </summary>
    Sub MakeVisualizeData1()
        Dim Data As New DataTable
        Dim strSQL As String
        strSQL = ""
        strSQL &= "    SELECT   "
        ' Age is the DATEDIFF count of day boundaries from InvoiceDate to GETDATE(). An invoice
        ' dated in the future gets a negative age and lands in this under-30 bucket.
        strSQL &= vbCrLf & "	 Convert(decimal(18,2),(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<30 THEN ROUND((SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT),2) ELSE 0 END))),"
        ' Bucket edges are half-open: ages 30 through 59 fall here, and 60 goes to the next
        ' bucket. Example: an invoice 45 days old with TotalFeeAmount 500 and OverFeeAmount 200
        ' adds 300.00 to this column.
        strSQL &= vbCrLf & "	 Convert(decimal(18,2),(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=30 AND DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<60 THEN ROUND((SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT),2) ELSE 0 END))),"
        strSQL &= vbCrLf & "	 Convert(decimal(18,2),(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=60 AND DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<90 THEN ROUND((SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT),2) ELSE 0 END))),"
        strSQL &= vbCrLf & "	 Convert(decimal(18,2),(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=90 AND DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<120 THEN ROUND((SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT),2) ELSE 0 END))),"
        ' Last bucket has no upper limit and takes everything aged 120 days or more.
        strSQL &= vbCrLf & "	 Convert(decimal(18,2),(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=120 THEN ROUND((SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT),2) ELSE 0 END)))"
        strSQL &= vbCrLf & "   FROM "
        strSQL &= vbCrLf & "	SVCACCOUNT"
        ' The inner joins drop accounts whose FeeObjectNo has no MTOBJECT row and accounts without
        ' a matching invoice. Nothing from CUSTOMEROBJECT is selected, so this join only filters.
        strSQL &= vbCrLf & "	inner JOIN MTOBJECT AS CUSTOMEROBJECT ON SvcAccount.FeeObjectNo=CUSTOMEROBJECT.OBJECTNO"
        strSQL &= vbCrLf & "	inner join SvcInvoice on SvcInvoice.InvoiceID =SvcAccount.InvoID "
        ' Excludes lines with zero outstanding amount, and counts only rows with FirstSHFlag=1 and
        ' a date after 1900-01-01. The other queries repeat these filters, apart from the
        ' CreditDebitType test.
        strSQL &= vbCrLf & "	WHERE  SVCACCOUNT.TOTALFEEAMOUNT-SvcAccount.OverFeeAmount<>0  and SvcInvoice.CreditDebitType=1  and SvcInvoice.FirstSHFlag=1  AND SvcInvoice.InvoiceDate>'1900-01-01' "
        ' An aggregate with no GROUP BY returns one row even when nothing matches, and each SUM is
        ' NULL in that case.
        Data = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not Data Is Nothing Then
            If Data.Rows.Count > 0 Then
                ' Columns are read by position in SELECT order, so a change to the query's column
                ' order must be matched here. A NULL sum comes through Val as 0, so an empty
                ' bucket shows zero.
                lARAging0 = Val(Data.Rows(0).Item(0).ToString)
                lARAging30 = Val(Data.Rows(0).Item(1).ToString)
                lARAging60 = Val(Data.Rows(0).Item(2).ToString)
                lARAging90 = Val(Data.Rows(0).Item(3).ToString)
                lARAging120 = Val(Data.Rows(0).Item(4).ToString)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Total aging uses the same five-bucket query as MakeVisualizeData1 but drops the
    ''' CreditDebitType filter. Each bucket therefore adds receivable and payable outstanding
    ''' amounts with the same sign; it is not a net figure.
    ''' </summary>
    Sub MakeVisualizeData2()
        Dim Data As New DataTable
        Dim strSQL As String
        strSQL = ""
        strSQL &= "    SELECT   "
        strSQL &= vbCrLf & "	 Convert(decimal(18,2),(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<30 THEN ROUND((SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT),2) ELSE 0 END))),"
        strSQL &= vbCrLf & "	 Convert(decimal(18,2),(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=30 AND DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<60 THEN ROUND((SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT),2) ELSE 0 END))),"
        strSQL &= vbCrLf & "	 Convert(decimal(18,2),(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=60 AND DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<90 THEN ROUND((SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT),2) ELSE 0 END))),"
        strSQL &= vbCrLf & "	 Convert(decimal(18,2),(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=90 AND DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<120 THEN ROUND((SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT),2) ELSE 0 END))),"
        strSQL &= vbCrLf & "	 Convert(decimal(18,2),(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=120 THEN ROUND((SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT),2) ELSE 0 END)))"
        strSQL &= vbCrLf & "   FROM "
        strSQL &= vbCrLf & "	SVCACCOUNT"
        strSQL &= vbCrLf & "	inner JOIN MTOBJECT AS CUSTOMEROBJECT ON SvcAccount.FeeObjectNo=CUSTOMEROBJECT.OBJECTNO"
        strSQL &= vbCrLf & "	inner join SvcInvoice on SvcInvoice.InvoiceID =SvcAccount.InvoID "
        ' Keeps the receivable filters minus the CreditDebitType test, so rows of any type value
        ' are counted.
        strSQL &= vbCrLf & "	WHERE  SVCACCOUNT.TOTALFEEAMOUNT-SvcAccount.OverFeeAmount<>0   and SvcInvoice.FirstSHFlag=1  AND SvcInvoice.InvoiceDate>'1900-01-01' "
        Data = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not Data Is Nothing Then
            If Data.Rows.Count > 0 Then
                lAging0 = Val(Data.Rows(0).Item(0).ToString)
                lAging30 = Val(Data.Rows(0).Item(1).ToString)
                lAging60 = Val(Data.Rows(0).Item(2).ToString)
                lAging90 = Val(Data.Rows(0).Item(3).ToString)
                lAging120 = Val(Data.Rows(0).Item(4).ToString)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Payable aging runs the same query restricted to CreditDebitType=0 and fills the lAPAging
    ''' fields.
    ''' </summary>
    Sub MakeVisualizeData3()
        Dim Data As New DataTable
        Dim strSQL As String
        strSQL = ""
        strSQL &= "    SELECT   "
        strSQL &= vbCrLf & "	 Convert(decimal(18,2),(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<30 THEN ROUND((SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT),2) ELSE 0 END))),"
        strSQL &= vbCrLf & "	 Convert(decimal(18,2),(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=30 AND DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<60 THEN ROUND((SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT),2) ELSE 0 END))),"
        strSQL &= vbCrLf & "	 Convert(decimal(18,2),(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=60 AND DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<90 THEN ROUND((SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT),2) ELSE 0 END))),"
        strSQL &= vbCrLf & "	 Convert(decimal(18,2),(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=90 AND DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<120 THEN ROUND((SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT),2) ELSE 0 END))),"
        strSQL &= vbCrLf & "	 Convert(decimal(18,2),(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=120 THEN ROUND((SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT),2) ELSE 0 END)))"
        strSQL &= vbCrLf & "   FROM "
        strSQL &= vbCrLf & "	SVCACCOUNT"
        strSQL &= vbCrLf & "	inner JOIN MTOBJECT AS CUSTOMEROBJECT ON SvcAccount.FeeObjectNo=CUSTOMEROBJECT.OBJECTNO"
        strSQL &= vbCrLf & "	inner join SvcInvoice on SvcInvoice.InvoiceID =SvcAccount.InvoID "
        strSQL &= vbCrLf & "	WHERE  SVCACCOUNT.TOTALFEEAMOUNT-SvcAccount.OverFeeAmount<>0  and SvcInvoice.CreditDebitType=0 and SvcInvoice.FirstSHFlag=1  AND SvcInvoice.InvoiceDate>'1900-01-01' "
        Data = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not Data Is Nothing Then
            If Data.Rows.Count > 0 Then
                lAPAging0 = Val(Data.Rows(0).Item(0).ToString)
                lAPAging30 = Val(Data.Rows(0).Item(1).ToString)
                lAPAging60 = Val(Data.Rows(0).Item(2).ToString)
                lAPAging90 = Val(Data.Rows(0).Item(3).ToString)
                lAPAging120 = Val(Data.Rows(0).Item(4).ToString)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Monthly receivable, payable and gross margin for the six complete months before the current
    ''' one, mapped oldest first into slots 1 to 6.
    ''' </summary>
    Sub MakeVisualizeData4()

        ' The month six months ahead has the same number as the month six months back, which is
        ' the oldest month of the window. Example: in March, DateAdd gives September, so Month = 9
        ' and the window runs September to February.
        Dim Month As Integer = DateAndTime.Month(DateAdd("m", 6, Now))

        strSQL = ""
        strSQL &= vbCrLf & "  select  MONTH(SvcInvoice.InvoiceDate) As 'InvoiceDate',"
        ' AR and AP are the full TotalFeeAmount of each side, split by CreditDebitType.
        strSQL &= vbCrLf & "  Convert(decimal(18,2),SUM(case when SvcInvoice.CreditDebitType=1 then SVCACCOUNT.TotalFeeAmount else 0 end)) ARmoney,"
        strSQL &= vbCrLf & "  Convert(decimal(18,2),SUM(case when SvcInvoice.CreditDebitType=0 then SVCACCOUNT.TotalFeeAmount else 0 end)) APmoney,"
        ' GrossMargin is the receivable sum minus the payable sum for the month. Example: AR
        ' 10,000.00 and AP 7,500.00 give 2,500.00.
        strSQL &= vbCrLf & "  Convert(decimal(18,2),SUM(case when SvcInvoice.CreditDebitType=1 then SVCACCOUNT.TotalFeeAmount else 0 end)-SUM(case when SvcInvoice.CreditDebitType=0 then SVCACCOUNT.TotalFeeAmount else 0 end)) GrossMargin from  "
        strSQL &= vbCrLf & "  SVCACCOUNT"
        strSQL &= vbCrLf & "  inner JOIN MTOBJECT AS CUSTOMEROBJECT ON SvcAccount.FeeObjectNo=CUSTOMEROBJECT.OBJECTNO"
        strSQL &= vbCrLf & "  inner join SvcInvoice on SvcInvoice.InvoiceID =SvcAccount.InvoID "
        strSQL &= vbCrLf & "  WHERE  SVCACCOUNT.TOTALFEEAMOUNT-SvcAccount.OverFeeAmount<>0   and SvcInvoice.FirstSHFlag=1  AND SvcInvoice.InvoiceDate>'1900-01-01'"
        ' The window starts on the first day of the month six months before the current one.
        ' DATEADD(MONTH, DATEDIFF(MONTH,0,GETDATE()),0) is midnight on the first of the current
        ' month.
        strSQL &= vbCrLf & "  and SvcInvoice.InvoiceDate>=DATEADD(mm,-6,DATEADD(MONTH,DATEDIFF(MONTH,0,GETDATE()),0))"
        ' The upper bound leaves out the current month.
        strSQL &= vbCrLf & "  And SvcInvoice.InvoiceDate< DATEADD(MONTH,DATEDIFF(MONTH,0,GETDATE()),0)"
        ' Grouping by month number alone is enough because the six months in the window never
        ' repeat a number. The alias InvoiceDate holds that number, and ObjData.Select matches on
        ' it below.
        strSQL &= vbCrLf & "  group by 	MONTH(SvcInvoice.InvoiceDate) order by MONTH(SvcInvoice.InvoiceDate)"

        ObjData = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not ObjData Is Nothing Then
            If ObjData.Rows.Count > 0 Then
                Dim rs() As DataRow
                Dim i As Integer = 0
                ' Each pass looks up the row for the current Month and writes it to slot i. A
                ' month with no invoices has no row, so its slot keeps 0.
                For i = 1 To 6
                    Select Case i - 1
                        Case 0
                            ' Returns the matching rows as an array; the GROUP BY allows at most
                            ' one row per month number.
                            rs = ObjData.Select("InvoiceDate=" & Month)
                            If rs.Length > 0 Then
                                lARmoney1 = G_objService.SB_MyVal(rs(0)("ARmoney"))
                                lAPmoney1 = G_objService.SB_MyVal(rs(0)("APmoney"))
                                lGrossMargin1 = G_objService.SB_MyVal(rs(0)("GrossMargin"))
                            End If

                        Case 1
                            rs = ObjData.Select("InvoiceDate=" & Month)
                            If rs.Length > 0 Then
                                lARmoney2 = G_objService.SB_MyVal(rs(0)("ARmoney"))
                                lAPmoney2 = G_objService.SB_MyVal(rs(0)("APmoney"))
                                lGrossMargin2 = G_objService.SB_MyVal(rs(0)("GrossMargin"))
                            End If

                        Case 2
                            rs = ObjData.Select("InvoiceDate=" & Month)
                            If rs.Length > 0 Then
                                lARmoney3 = G_objService.SB_MyVal(rs(0)("ARmoney"))
                                lAPmoney3 = G_objService.SB_MyVal(rs(0)("APmoney"))
                                lGrossMargin3 = G_objService.SB_MyVal(rs(0)("GrossMargin"))
                            End If

                        Case 3
                            rs = ObjData.Select("InvoiceDate=" & Month)
                            If rs.Length > 0 Then
                                lARmoney4 = G_objService.SB_MyVal(rs(0)("ARmoney"))
                                lAPmoney4 = G_objService.SB_MyVal(rs(0)("APmoney"))
                                lGrossMargin4 = G_objService.SB_MyVal(rs(0)("GrossMargin"))
                            End If

                        Case 4
                            rs = ObjData.Select("InvoiceDate=" & Month)
                            If rs.Length > 0 Then
                                lARmoney5 = G_objService.SB_MyVal(rs(0)("ARmoney"))
                                lAPmoney5 = G_objService.SB_MyVal(rs(0)("APmoney"))
                                lGrossMargin5 = G_objService.SB_MyVal(rs(0)("GrossMargin"))
                            End If

                        Case 5
                            rs = ObjData.Select("InvoiceDate=" & Month)
                            If rs.Length > 0 Then
                                lARmoney6 = G_objService.SB_MyVal(rs(0)("ARmoney"))
                                lAPmoney6 = G_objService.SB_MyVal(rs(0)("APmoney"))
                                lGrossMargin6 = G_objService.SB_MyVal(rs(0)("GrossMargin"))
                            End If
                    End Select
                    ' Moves to the next month and wraps 12 to 1, giving 9, 10, 11, 12, 1, 2 in the
                    ' March example. The slot mapping assumes Now and GETDATE() fall in the same
                    ' month.
                    Month = Month Mod 12 + 1
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Daily receivable, payable and gross margin for the seven days before today, with the oldest
    ''' day in slot 1 and yesterday in slot 7, plus a date label for each day.
    ''' </summary>
    Sub MakeVisualizeData5()
        ' Day-of-month seven days ago, the first day looked up. Example: on the 3rd, after a
        ' 30-day month, this is 26, and the loop visits 26, 27, 28, 29, 30, 1, 2.
        Dim Day As Integer = DateAndTime.Day(DateAdd("d", -7, Now))

        strSQL = ""
        strSQL &= vbCrLf & " select  Day(SvcInvoice.InvoiceDate) As 'InvoiceDate',"


        strSQL &= vbCrLf & " Convert(decimal(18,2),SUM(case when SvcInvoice.CreditDebitType=1 then SVCACCOUNT.TotalFeeAmount else 0 end)) ARmoney,"
        strSQL &= vbCrLf & "Convert(decimal(18,2), SUM(case when SvcInvoice.CreditDebitType=0 then SVCACCOUNT.TotalFeeAmount else 0 end)) APmoney,"
        strSQL &= vbCrLf & " Convert(decimal(18,2),SUM(case when SvcInvoice.CreditDebitType=1 then SVCACCOUNT.TotalFeeAmount else 0 end)-SUM(case when SvcInvoice.CreditDebitType=0 then SVCACCOUNT.TotalFeeAmount else 0 end)) GrossMargin from  "
        strSQL &= vbCrLf & " SVCACCOUNT"
        strSQL &= vbCrLf & " inner JOIN MTOBJECT AS CUSTOMEROBJECT ON SvcAccount.FeeObjectNo=CUSTOMEROBJECT.OBJECTNO"
        strSQL &= vbCrLf & " inner join SvcInvoice on SvcInvoice.InvoiceID =SvcAccount.InvoID "
        strSQL &= vbCrLf & " WHERE  SVCACCOUNT.TOTALFEEAMOUNT-SvcAccount.OverFeeAmount<>0   and SvcInvoice.FirstSHFlag=1  AND SvcInvoice.InvoiceDate>'1900-01-01'"
        ' The window runs from midnight seven days ago up to, but not including, midnight today,
        ' so today's invoices are left out.
        strSQL &= vbCrLf & " and SvcInvoice.InvoiceDate>=DATEADD(Day,-7,DATEADD(Day,DATEDIFF(Day,0,GETDATE()),0))"
        strSQL &= vbCrLf & " And SvcInvoice.InvoiceDate< DATEADD(Day,DATEDIFF(Day,0,GETDATE()),0)"
        ' Grouping by day-of-month alone works because seven consecutive days never share a
        ' number.
        strSQL &= vbCrLf & " group by 	Day(SvcInvoice.InvoiceDate) order by Day(SvcInvoice.InvoiceDate)"

        ObjData = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not ObjData Is Nothing Then
            If ObjData.Rows.Count > 0 Then
                Dim i As Integer = 0
                ' Day picks the row to read and i picks the slot. The strDay labels are assigned
                ' in reverse order of their names: strDay7 labels slot 1 (the ld...1 fields) and
                ' strDay1 labels slot 7.
                For i = 1 To 7
                    Select Case i - 1
                        Case 0
                            Dim rs1() As DataRow
                            rs1 = ObjData.Select("InvoiceDate=" & Day)
                            If rs1.Length > 0 Then
                                ldARmoney1 = G_objService.SB_MyVal(rs1(0)("ARmoney"))
                                ldAPmoney1 = G_objService.SB_MyVal(rs1(0)("APmoney"))
                                ldGrossMargin1 = G_objService.SB_MyVal(rs1(0)("GrossMargin"))
                            End If
                            ' Label for seven days ago. Formatting Now as a date and parsing it
                            ' back strips the time of day before the subtraction. Labels are set
                            ' only when the week query returned at least one row; otherwise all of
                            ' them stay empty.
                            strDay7 = Format(DateAndTime.DateAdd(DateInterval.Day, -7, CDate(Format(Now, "yyyy-MM-dd"))), "")
                        Case 1
                            Dim rs0() As DataRow
                            rs0 = ObjData.Select("InvoiceDate=" & Day)
                            If rs0.Length > 0 Then
                                ldARmoney2 = G_objService.SB_MyVal(rs0(0)("ARmoney"))
                                ldAPmoney2 = G_objService.SB_MyVal(rs0(0)("APmoney"))
                                ldGrossMargin2 = G_objService.SB_MyVal(rs0(0)("GrossMargin"))
                            End If
                            strDay6 = Format(DateAndTime.DateAdd(DateInterval.Day, -6, CDate(Format(Now, "yyyy-MM-dd"))), "")
                        Case 2
                            Dim rs0() As DataRow
                            rs0 = ObjData.Select("InvoiceDate=" & Day)
                            If rs0.Length > 0 Then
                                ldARmoney3 = G_objService.SB_MyVal(rs0(0)("ARmoney"))
                                ldAPmoney3 = G_objService.SB_MyVal(rs0(0)("APmoney"))
                                ldGrossMargin3 = G_objService.SB_MyVal(rs0(0)("GrossMargin"))
                            End If
                            strDay5 = Format(DateAndTime.DateAdd(DateInterval.Day, -5, CDate(Format(Now, "yyyy-MM-dd"))), "")

                        Case 3
                            Dim rs0() As DataRow
                            rs0 = ObjData.Select("InvoiceDate=" & Day)
                            If rs0.Length > 0 Then
                                ldARmoney4 = G_objService.SB_MyVal(rs0(0)("ARmoney"))
                                ldAPmoney4 = G_objService.SB_MyVal(rs0(0)("APmoney"))
                                ldGrossMargin4 = G_objService.SB_MyVal(rs0(0)("GrossMargin"))
                            End If
                            strDay4 = Format(DateAndTime.DateAdd(DateInterval.Day, -4, CDate(Format(Now, "yyyy-MM-dd"))), "")
                        Case 4
                            Dim rs0() As DataRow
                            rs0 = ObjData.Select("InvoiceDate=" & Day)
                            If rs0.Length > 0 Then
                                ldARmoney5 = G_objService.SB_MyVal(rs0(0)("ARmoney"))
                                ldAPmoney5 = G_objService.SB_MyVal(rs0(0)("APmoney"))
                                ldGrossMargin5 = G_objService.SB_MyVal(rs0(0)("GrossMargin"))
                            End If
                            strDay3 = Format(DateAndTime.DateAdd(DateInterval.Day, -3, CDate(Format(Now, "yyyy-MM-dd"))), "")
                        Case 5
                            Dim rs0() As DataRow
                            rs0 = ObjData.Select("InvoiceDate=" & Day)
                            If rs0.Length > 0 Then
                                ldARmoney6 = G_objService.SB_MyVal(rs0(0)("ARmoney"))
                                ldAPmoney6 = G_objService.SB_MyVal(rs0(0)("APmoney"))
                                ldGrossMargin6 = G_objService.SB_MyVal(rs0(0)("GrossMargin"))
                            End If
                            strDay2 = Format(DateAndTime.DateAdd(DateInterval.Day, -2, CDate(Format(Now, "yyyy-MM-dd"))), "")
                        Case 6

                            Dim rs0() As DataRow
                            rs0 = ObjData.Select("InvoiceDate=" & Day)
                            If rs0.Length > 0 Then
                                ldARmoney7 = G_objService.SB_MyVal(rs0(0)("ARmoney"))
                                ldAPmoney7 = G_objService.SB_MyVal(rs0(0)("APmoney"))
                                ldGrossMargin7 = G_objService.SB_MyVal(rs0(0)("GrossMargin"))
                            End If
                            ' Yesterday's label, which pairs with the ld...7 fields.
                            strDay1 = Format(DateAndTime.DateAdd(DateInterval.Day, -1, CDate(Format(Now, "yyyy-MM-dd"))), "")
                    End Select
                    ' Sets Day for the next pass: i=1 gives six days ago, and so on up to i=6,
                    ' which gives yesterday. The value computed on the final pass (today) is never
                    ' read. DateAdd handles month lengths, which produces the wrap in the example
                    ' above.
                    Day = DateAndTime.Day(DateAdd("d", i - 7, Now))
                Next
            End If
        End If
    End Sub

End Class
