''' <summary>
''' Shows debit, credit and balance totals from account finance rows joined to their account base
''' rows; the query runs only on postback, after the user submits the query control.
''' </summary>
Public Class FMSBalanceSheet : Inherits SysPageBase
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

        ' A QueryIndex above zero replaces the query control's QryIdx; zero or below leaves the
        ' control as it was.
        curSQL = SB_MyTrim(Request.QueryString("AttSQL"))
        tmpQryIdx = SB_MyVal(Request.QueryString("QueryIndex"))
        If tmpQryIdx > 0 Then
            CtlQuery1.QryIdx = tmpQryIdx
        End If
        CtlListViewMy1.DoNewUpdate = 882
        strCaption = "借方[1000/0], 贷方[1000/1], 余额[1000/2]"
        ' On first load the list is stopped, so nothing is queried until the filter form posts
        ' back.
        If Not (Page.IsPostBack) Then
            CtlListViewMy1.Running = False

        Else
            ' The query control's SQL is appended only when it is not empty.
            If CtlQuery1.GetQrySQL.Length > 0 Then curSQL = curSQL + CtlQuery1.GetQrySQL
            Spstr = "select sum(DebitMN) as 借方, "
            Spstr = Spstr & "   sum(CreditMN) as 贷方, sum(BalanceMN) as 余额"
            Spstr = Spstr & " from SvcAccountFinance svcaccountf, Svcaccountbase svcaccountb "
            Spstr = Spstr & " where   svcaccountf.accountbaseid = svcaccountb.accountbaseid and "

            m_objRs = G_objService.DB_ExecSelectSQL(Spstr)
            ' This DataTable is what the list is bound to.
            tmpdatatable = G_objService.DB_ExecSelectSQLTable(Spstr)

            ' Rows are bound only when the table has some; a row of three empty strings is then
            ' added after the results.
            If (tmpdatatable.Rows.Count > 0) Then

                rocd = tmpdatatable.NewRow
                rocd(0) = ""
                rocd(1) = ""
                rocd(2) = ""
                tmpdatatable.Rows.Add(rocd)

                CtlListViewMy1.SetData(tmpdatatable, True)
            Else


                ' With no rows, the list is stopped rather than given an empty table.
                CtlListViewMy1.Running = False
            End If


        End If

        ' The caption is set on every request, first load and postback alike.
        CtlListViewMy1.CaptionString = strCaption
    End Sub

End Class
