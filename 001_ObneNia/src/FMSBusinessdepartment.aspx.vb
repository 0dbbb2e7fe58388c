Imports System.Linq
''' <summary>
''' Counts shipment bills per department and adds a total row beneath the counts; the query runs
''' only on postback.
''' </summary>
Public Class FMSBusinessdepartment : Inherits SysPageBase
    Dim strCaption As String
    Protected JsonString As String = ""
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim curSQL As String
        Dim tmpQryIdx As Integer
        Dim Running As Boolean
        Dim tmpdatatable As DataTable
        Dim Spstr As String
        Dim rocd As DataRow
        Dim m_objRs As ADODB.Recordset

        curSQL = SB_MyTrim(Request.QueryString("AttSQL"))
        tmpQryIdx = SB_MyVal(Request.QueryString("QueryIndex"))
        ' A positive QueryIndex sets the query control's QryIdx; other values keep its current
        ' one.
        If tmpQryIdx > 0 Then
            CtlQuery1.QryIdx = tmpQryIdx
        End If
        CtlListViewMy1.DoNewUpdate = 936
        strCaption = "业务部门[1000/0],票数[1000/1]"
        ' Nothing is queried on first load; the list waits for the filter postback.
        If Not (Page.IsPostBack) Then
            CtlListViewMy1.Running = False

        Else
            If CtlQuery1.GetQrySQL.Length > 0 Then curSQL = curSQL + CtlQuery1.GetQrySQL

            ' Inner joins drop bills with no matching section or order customer; bills need
            ' HBillID above zero and DeleteFlag other than 1, and are grouped by SectionNameC.
            Spstr = "select " + _
"MTSection.SectionNameC, " + _
"COUNT(*) 票数   " + _
"from SvcHBill,MTSection,svcordercustomer " + _
"where   " + _
"SvcHBill.SectionNo = MTSection.SectionNo " + _
"and SvcHBill.OrderCustomerID=svcordercustomer.ordercustomerid " + _
"and  SvcHBill.HBillID>0 and SvcHBill.DeleteFlag!=1 " + curSQL + " group by MTSection.SectionNameC   "

            m_objRs = G_objService.DB_ExecSelectSQL(Spstr)
            tmpdatatable = G_objService.DB_ExecSelectSQLTable(Spstr)

            If (tmpdatatable.Rows.Count > 0) Then

                rocd = tmpdatatable.NewRow
                rocd(0) = ""
                ' The total is computed before the row is added, so it never counts itself;
                ' Select("1=1") returns every row, each count goes through SB_MyVal, and 3, 5 and
                ' 12 give 20.
                rocd(1) = System.Math.Round(tmpdatatable.Select("1=1").Sum(Function(r) SB_MyVal(r(1))), 2)
                tmpdatatable.Rows.Add(rocd)

                CtlListViewMy1.SetData(tmpdatatable, True)
            Else


                ' With no department rows, no total row is made and the list is stopped.
                CtlListViewMy1.Running = False
            End If


        End If

        ' The caption is set whether or not a query ran.
        CtlListViewMy1.CaptionString = strCaption
    End Sub

End Class
