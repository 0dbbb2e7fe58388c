Imports System
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Board
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Totals filled by MakeVisualizeData1 for order bills of inner type 182. Each stays 0 when the
    ''' query returns no table or no row.
    ''' </summary>
    Public lCargoItemWT As Integer = 0
    Public lTotalWt As Integer = 0
    Public lTransItemWT As Integer = 0
    ''' <summary>
    ''' Weights for sections 015 and 016, set by MakeVisualizeData2. Cargo in any other section is
    ''' counted in neither.
    ''' </summary>
    Public lCargoItemWT1 As Integer = 0
    Public lCargoItemWT2 As Integer = 0
    ''' <summary>
    ''' Truck-bill weights split by MakeVisualizeData3. The first holds bills of department UXA with
    ''' CarBillOpType 1, and the second holds every other bill, so each bill's CarTotalWT lands in
    ''' exactly one of them.
    ''' </summary>
    Public lCarTotalWT1 As Integer = 0
    Public lCarTotalWT2 As Integer = 0
    ''' <summary>
    ''' Month slots 1 to 6 run oldest to newest over the six whole months before the current one. A
    ''' slot whose month has no bills keeps 0.
    ''' </summary>
    Public lSelfEmployed1 As Integer = 0
    Public lOutsourcing1 As Integer = 0
    Public lSelfEmployed2 As Integer = 0
    Public lOutsourcing2 As Integer = 0
    Public lSelfEmployed3 As Integer = 0
    Public lOutsourcing3 As Integer = 0
    Public lSelfEmployed4 As Integer = 0
    Public lOutsourcing4 As Integer = 0
    Public lSelfEmployed5 As Integer = 0
    Public lOutsourcing5 As Integer = 0
    Public lSelfEmployed6 As Integer = 0
    Public lOutsourcing6 As Integer = 0
    ''' <summary>
    ''' Day slots 1 to 7 run oldest to newest over the seven days before today, with the same UXA
    ''' split as the month slots. A day without bills keeps 0.
    ''' </summary>
    Public ldSelfEmployed1 As Integer = 0
    Public ldOutsourcing1 As Integer = 0
    Public ldSelfEmployed2 As Integer = 0
    Public ldOutsourcing2 As Integer = 0
    Public ldSelfEmployed3 As Integer = 0
    Public ldOutsourcing3 As Integer = 0
    Public ldSelfEmployed4 As Integer = 0
    Public ldOutsourcing4 As Integer = 0
    Public ldSelfEmployed5 As Integer = 0
    Public ldOutsourcing5 As Integer = 0
    Public ldSelfEmployed6 As Integer = 0
    Public ldOutsourcing6 As Integer = 0
    Public ldSelfEmployed7 As Integer = 0
    Public ldOutsourcing7 As Integer = 0
    ''' <summary>
    ''' Date labels for the day slots, numbered the other way round: strDay7 labels slot 1 (seven
    ''' days ago) and strDay1 labels slot 7 (yesterday). They stay empty when the day query returns
    ''' no rows, because they are only set inside its loop.
    ''' </summary>
    Public strDay1 As String = ""
    Public strDay2 As String = ""
    Public strDay3 As String = ""
    Public strDay4 As String = ""
    Public strDay5 As String = ""
    Public strDay6 As String = ""
    Public strDay7 As String = ""

    ''' <summary>
    ''' Shared scratch state. Every MakeVisualizeData method resets strSQL and overwrites ObjData
    ''' before reading it, so no method depends on what an earlier one left behind.
    ''' </summary>
    Private strSQL As String = ""
    Private ObjData As DataTable = Nothing
    ''' <summary>
    ''' Runs on every request, postbacks included, and issues five separate queries. Each method
    ''' fills its own fields, so the call order does not change any result.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MakeVisualizeData1()
        MakeVisualizeData2()
        MakeVisualizeData3()
        MakeVisualizeData4()
        MakeVisualizeData5()
    End Sub

    ''' <summary>
    ''' Reads a single aggregate row, and the ISNULL wrappers turn an empty join into zeros rather
    ''' than nulls.
    ''' </summary>
    Sub MakeVisualizeData1()
        
        strSQL = ""
        strSQL += vbCrLf & "Select "
        ' A row whose CargoItemCodeNo is empty or null adds 0 here, because a null also fails the
        ' <> test. TotalWt and TransItemWT have no such filter.
        strSQL += vbCrLf & vbTab & "ISNULL(SUM(Case When  CargoItemCodeNo<>'' Then CargoItemWT else 0 End),0) As 'CargoItemWT'"
        strSQL += vbCrLf & vbTab & ",ISNULL((Select sum(TotalWt) From SvcOrderBill Inner Join SvcConBill On SvcOrderBill.OrderBillID = SvcConBill.OrderBillID Where SvcOrderBill.OBLInnerType=182 And Exists (Select 1 From TrkCargoItem Where TrkCargoItem.OrderBillID = SvcOrderBill.OrderBillID)),0) As 'TotalWt'"
        strSQL += vbCrLf & vbTab & ",ISNULL((Select sum(TransItemWT) From SvcOrderBill Inner Join TrkCargoItem On SvcOrderBill.OrderBillID = TrkCargoItem.OrderBillID Inner Join TrkTransItem On TrkCargoItem.TrkCargoItemID = TrkTransItem.TrkCargoItemID Where SvcOrderBill.OBLInnerType=182),0) As 'TransItemWT'"
        strSQL += vbCrLf & "From "
        strSQL += vbCrLf & vbTab & "SvcOrderBill Inner Join TrkCargoItem On SvcOrderBill.OrderBillID = TrkCargoItem.OrderBillID"
        ' TotalWt and TransItemWT are summed in their own subqueries, so consignment bills and
        ' trans items do not repeat the cargo-item rows summed here.
        strSQL += vbCrLf & "Where "
        strSQL += vbCrLf & vbTab & "SvcOrderBill.OBLInnerType=182"
        ' Every query on this page passes False as the second argument. A Nothing result leaves
        ' the fields at their current values.
        ObjData = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not ObjData Is Nothing Then
            If ObjData.Rows.Count > 0 Then
                ' CInt rounds a fractional value to the nearest whole number, with halves going to
                ' even. It raises an overflow if the value is outside the Integer range.
                lCargoItemWT = CInt(G_objService.SB_MyVal(ObjData.Rows(0).Item("CargoItemWT")))
                lTotalWt = CInt(G_objService.SB_MyVal(ObjData.Rows(0).Item("TotalWt")))
                lTransItemWT = CInt(G_objService.SB_MyVal(ObjData.Rows(0).Item("TransItemWT")))
            End If
        End If
    End Sub
    '航班结算量
    Sub MakeVisualizeData2()
        
        strSQL = ""
        strSQL += vbCrLf & "Select "
        ' Uses the same bill filter and join as the CargoItemWT sum in MakeVisualizeData1, so only
        ' the bill and cargo-item rows are summed.
        strSQL += vbCrLf & vbTab & "ISNULL(SUM(Case When SectionNo='015' Then CargoItemWT else 0 End),0) As 'CargoItemWT1'"
        strSQL += vbCrLf & vbTab & ",ISNULL(SUM(Case When  SectionNo='016' Then CargoItemWT else 0 End),0) As 'CargoItemWT2'	"
        strSQL += vbCrLf & "From "
        strSQL += vbCrLf & vbTab & "SvcOrderBill Inner Join TrkCargoItem On SvcOrderBill.OrderBillID = TrkCargoItem.OrderBillID "
        strSQL += vbCrLf & "Where "
        strSQL += vbCrLf & vbTab & "SvcOrderBill.OBLInnerType=182"
        ObjData = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not ObjData Is Nothing Then
            If ObjData.Rows.Count > 0 Then
                lCargoItemWT1 = CInt(G_objService.SB_MyVal(ObjData.Rows(0).Item("CargoItemWT1")))
                lCargoItemWT2 = CInt(G_objService.SB_MyVal(ObjData.Rows(0).Item("CargoItemWT2")))
            End If
        End If
    End Sub
    '拆板下车
    Sub MakeVisualizeData3()
         
        strSQL = ""
        strSQL += vbCrLf & "Select "
        ' There is no Where clause, so every truck bill on record is summed. A bill whose
        ' DepartmentNo or CarBillOpType is null fails the test and falls into CarTotalWT2.
        strSQL += vbCrLf & vbTab & "ISNULL(SUM(Case When DepartmentNo='UXA' And CarBillOpType=1 Then CarTotalWT else 0 End),0) As 'CarTotalWT1' "
        ' Mirrors the test above, so CarTotalWT1 plus CarTotalWT2 equals the sum of all non-null
        ' CarTotalWT.
        strSQL += vbCrLf & vbTab & ",ISNULL(SUM(Case When DepartmentNo='UXA' And CarBillOpType=1 Then 0 else CarTotalWT End),0) As 'CarTotalWT2' "
        strSQL += vbCrLf & "From  "
        strSQL += vbCrLf & vbTab & "TrkCarBill "
        strSQL += vbCrLf & " "
        strSQL += vbCrLf & " "
        ObjData = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not ObjData Is Nothing Then
            If ObjData.Rows.Count > 0 Then
                lCarTotalWT1 = CInt(G_objService.SB_MyVal(ObjData.Rows(0).Item("CarTotalWT1")))
                lCarTotalWT2 = CInt(G_objService.SB_MyVal(ObjData.Rows(0).Item("CarTotalWT2")))
            End If
        End If
    End Sub
    '近6个月
    Sub MakeVisualizeData4()
        Dim i As Integer
        ' The month number six months ahead equals the month number six months back, which is the
        ' first month the query covers. Example: in March, DateAdd gives September, and the window
        ' starts on 1 September of the previous year.
        Dim iMonth As Integer = DateAndTime.Month(DateAndTime.DateAdd("m", 6, DateAndTime.Now))  '系统日期
        strSQL = ""
        strSQL += vbCrLf & " Select"
        strSQL += vbCrLf & " 	a.MakingDate"
        strSQL += vbCrLf & " 	,sum(a.CarTotalWT1) As CarTotalWT1"
        strSQL += vbCrLf & " 	,SUM(a.CarTotalWT2) As CarTotalWT2"
        strSQL += vbCrLf & " from "
        strSQL += vbCrLf & " ("
        strSQL += vbCrLf & " 	Select "
        ' Groups by month number only, not by year. The window covers six months, so no two months
        ' in it share a number.
        strSQL += vbCrLf & " 		MONTH(TrkCarBill.MakingDate) As 'MakingDate'"
        strSQL += vbCrLf & " 		,SUM(ISNULL((Case When DepartmentNo='UXA' And CarBillOpType=1 Then CarTotalWT else 0 End),0)) As 'CarTotalWT1'"
        strSQL += vbCrLf & " 		,SUM(ISNULL((Case When DepartmentNo='UXA' And CarBillOpType=1 Then 0 else CarTotalWT End),0)) As 'CarTotalWT2'"
        strSQL += vbCrLf & " 	From "
        strSQL += vbCrLf & " 		TrkCarBill "
        strSQL += vbCrLf & " 	where "
        ' The window runs from the first day of the month six months back (inclusive) to the first
        ' day of the current month (exclusive), so the current month is never included. In March
        ' that is 1 Sep to 1 Mar.
        strSQL += vbCrLf & " 		TrkCarBill.MakingDate>=DATEADD(mm,-6,DATEADD(MONTH,DATEDIFF(MONTH,0,GETDATE()),0))"
        strSQL += vbCrLf & " 		And TrkCarBill.MakingDate< DATEADD(MONTH,DATEDIFF(MONTH,0,GETDATE()),0)"
        strSQL += vbCrLf & " 	Group by "
        strSQL += vbCrLf & " 		TrkCarBill.MakingDate "
        strSQL += vbCrLf & " 	) a "
        ' The inner query groups by the full MakingDate, which gives several rows per month. This
        ' outer grouping re-sums them so each month number has one row, and the odsItem(0) reads
        ' below rely on that.
        strSQL += vbCrLf & " Group by "
        strSQL += vbCrLf & " 	a.MakingDate"
        strSQL += vbCrLf & " Order by "
        strSQL += vbCrLf & " 	a.MakingDate"
        ObjData = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not ObjData Is Nothing Then
            If ObjData.Rows.Count > 0 Then

                ' Walks the six window months in order. Slot i reads the row whose month number is
                ' iMonth, so in the March example slots 1 to 6 take months 9, 10, 11, 12, 1 and 2.
                For i = 1 To 6
                    Select Case i
                        Case 1
                            ' A DataTable.Select filter on the integer month column. An empty
                            ' result leaves the slot at 0.
                            Dim odsItem() As DataRow = ObjData.Select("MakingDate=" & iMonth)
                            If odsItem.Length > 0 Then
                                lSelfEmployed1 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT1")))
                                lOutsourcing1 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT2")))
                            End If
                        Case 2
                            Dim odsItem() As DataRow = ObjData.Select("MakingDate=" & iMonth)
                            If odsItem.Length > 0 Then
                                lSelfEmployed2 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT1")))
                                lOutsourcing2 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT2")))
                            End If
                        Case 3
                            Dim odsItem() As DataRow = ObjData.Select("MakingDate=" & iMonth)
                            If odsItem.Length > 0 Then
                                lSelfEmployed3 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT1")))
                                lOutsourcing3 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT2")))
                            End If
                        Case 4
                            Dim odsItem() As DataRow = ObjData.Select("MakingDate=" & iMonth)
                            If odsItem.Length > 0 Then
                                lSelfEmployed4 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT1")))
                                lOutsourcing4 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT2")))
                            End If
                        Case 5
                            Dim odsItem() As DataRow = ObjData.Select("MakingDate=" & iMonth)
                            If odsItem.Length > 0 Then
                                lSelfEmployed5 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT1")))
                                lOutsourcing5 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT2")))
                            End If
                        Case 6
                            Dim odsItem() As DataRow = ObjData.Select("MakingDate=" & iMonth)
                            If odsItem.Length > 0 Then
                                lSelfEmployed6 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT1")))
                                lOutsourcing6 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT2")))
                            End If
                    End Select
                    iMonth += 1
                    ' Wraps December to January so the walk can cross the year boundary.
                    If iMonth > 12 Then iMonth = 1
                Next
            End If
        End If
    End Sub
    '近7天
    Sub MakeVisualizeData5()
        Dim i As Integer
        ' Holds the day of the month of the first day in the window, taken from the same
        ' now-minus-7-days moment as dStart.
        Dim iMonth As Integer = DateAndTime.Day(DateAndTime.DateAdd("d", -7, DateAndTime.Now))  '系统日期
        Dim dStart As Date = DateAndTime.DateAdd("d", -7, DateAndTime.Now)
        ' The length of the month the window starts in, used to wrap day numbers. Example: on 3
        ' March in a non-leap year, dStart is 24 February and the month has 28 days, so slots 1 to
        ' 7 read days 24, 25, 26, 27, 28, 1 and 2.
        Dim iDaysInMonth As Integer = Date.DaysInMonth(dStart.Year, dStart.Month)
        strSQL = ""
        strSQL += vbCrLf & " Select"
        strSQL += vbCrLf & " 	a.MakingDate"
        strSQL += vbCrLf & " 	,sum(a.CarTotalWT1) As CarTotalWT1"
        strSQL += vbCrLf & " 	,SUM(a.CarTotalWT2) As CarTotalWT2"
        strSQL += vbCrLf & " from "
        strSQL += vbCrLf & " ("
        strSQL += vbCrLf & " 	Select "
        ' As in the month query, only the day number is kept. The outer grouping then merges the
        ' several MakingDate values that fall on the same day into one row.
        strSQL += vbCrLf & " 		day(TrkCarBill.MakingDate) As 'MakingDate'"
        strSQL += vbCrLf & " 		,SUM(ISNULL((Case When DepartmentNo='UXA' And CarBillOpType=1 Then CarTotalWT else 0 End),0)) As 'CarTotalWT1'"
        strSQL += vbCrLf & " 		,SUM(ISNULL((Case When DepartmentNo='UXA' And CarBillOpType=1 Then 0 else CarTotalWT End),0)) As 'CarTotalWT2'"
        strSQL += vbCrLf & " 	From "
        strSQL += vbCrLf & " 		TrkCarBill "
        strSQL += vbCrLf & " 	where "
        ' The window runs from midnight seven days ago (inclusive) to today's midnight
        ' (exclusive), so today itself is never counted.
        strSQL += vbCrLf & " 		TrkCarBill.MakingDate>=DATEADD(Day,-7,DATEADD(Day,DATEDIFF(Day,0,GETDATE()),0))"
        strSQL += vbCrLf & " 		And TrkCarBill.MakingDate< DATEADD(Day,DATEDIFF(Day,0,GETDATE()),0)"
        strSQL += vbCrLf & " 	Group by "
        strSQL += vbCrLf & " 		TrkCarBill.MakingDate "
        strSQL += vbCrLf & " 	) a "
        strSQL += vbCrLf & " Group by "
        strSQL += vbCrLf & " 	a.MakingDate"
        strSQL += vbCrLf & " Order by "
        strSQL += vbCrLf & " 	a.MakingDate"
        ObjData = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not ObjData Is Nothing Then
            If ObjData.Rows.Count > 0 Then

                ' Each case also sets one date label, and it does so whether or not a row matched
                ' that day.
                For i = 1 To 7
                Select Case i
                        Case 1
                            Dim odsItem() As DataRow = ObjData.Select("MakingDate=" & iMonth)
                            If odsItem.Length > 0 Then
                                ldSelfEmployed1 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT1")))
                                ldOutsourcing1 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT2")))
                            End If
                     ' Formatting Now as yyyy-MM-dd and reading it back with CDate drops the time.
                     ' Subtracting seven days then gives the same calendar day that slot 1 reads.
                     strDay7 = Format(DateAndTime.DateAdd(DateInterval.Day, -7, CDate(Format(Now, "yyyy-MM-dd"))), "")
                        Case 2
                            Dim odsItem() As DataRow = ObjData.Select("MakingDate=" & iMonth)
                            If odsItem.Length > 0 Then
                                ldSelfEmployed2 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT1")))
                                ldOutsourcing2 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT2")))
                            End If
                      strDay6 = Format(DateAndTime.DateAdd(DateInterval.Day, -6, CDate(Format(Now, "yyyy-MM-dd"))), "")
                        Case 3
                            Dim odsItem() As DataRow = ObjData.Select("MakingDate=" & iMonth)
                            If odsItem.Length > 0 Then
                                ldSelfEmployed3 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT1")))
                                ldOutsourcing3 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT2")))
                            End If
                      strDay5 = Format(DateAndTime.DateAdd(DateInterval.Day, -5, CDate(Format(Now, "yyyy-MM-dd"))), "")
                        Case 4
                            Dim odsItem() As DataRow = ObjData.Select("MakingDate=" & iMonth)
                            If odsItem.Length > 0 Then
                                ldSelfEmployed4 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT1")))
                                ldOutsourcing4 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT2")))
                            End If
                    strDay4 = Format(DateAndTime.DateAdd(DateInterval.Day, -4, CDate(Format(Now, "yyyy-MM-dd"))), "")
                        Case 5
                            Dim odsItem() As DataRow = ObjData.Select("MakingDate=" & iMonth)
                            If odsItem.Length > 0 Then
                                ldSelfEmployed5 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT1")))
                                ldOutsourcing5 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT2")))
                            End If
                    strDay3 = Format(DateAndTime.DateAdd(DateInterval.Day, -3, CDate(Format(Now, "yyyy-MM-dd"))), "")
                        Case 6
                            Dim odsItem() As DataRow = ObjData.Select("MakingDate=" & iMonth)
                            If odsItem.Length > 0 Then
                                ldSelfEmployed6 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT1")))
                                ldOutsourcing6 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT2")))
                            End If
                     strDay2 = Format(DateAndTime.DateAdd(DateInterval.Day, -2, CDate(Format(Now, "yyyy-MM-dd"))), "")
                        Case 7
                            Dim odsItem() As DataRow = ObjData.Select("MakingDate=" & iMonth)
                            If odsItem.Length > 0 Then
                                ldSelfEmployed7 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT1")))
                                ldOutsourcing7 = CInt(G_objService.SB_MyVal(odsItem(0).Item("CarTotalWT2")))
                            End If
                    strDay1 = Format(DateAndTime.DateAdd(DateInterval.Day, -1, CDate(Format(Now, "yyyy-MM-dd"))), "")


                    End Select
                    iMonth += 1
                    ' Wraps past the last day of the start month back to day 1. Only the start
                    ' month's length is used, and that is enough because seven days cross at most
                    ' one month end.
                    If iMonth > iDaysInMonth Then iMonth = 1
                Next
            End If
        End If
    End Sub
End Class
