''' <summary>
''' Returns summed debit, credit and balance for account finance rows joined to their account base
''' rows, and queries only on postback.
''' </summary>
Public Class FMSBalanceSheetDetail : Inherits SysPageBase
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

        ' Only a QueryIndex greater than zero is copied into the query control's QryIdx.
        curSQL = SB_MyTrim(Request.QueryString("AttSQL"))
        tmpQryIdx = SB_MyVal(Request.QueryString("QueryIndex"))
        If tmpQryIdx > 0 Then
            CtlQuery1.QryIdx = tmpQryIdx
        End If
        CtlListViewMy1.DoNewUpdate = 882
        strCaption = "借方[1000/0], 贷方[1000/1], 余额[1000/2]"
        ' The first request stops the list, so no query runs until the filter posts back.
        If Not (Page.IsPostBack) Then
            CtlListViewMy1.Running = False

        Else
            ' The query control's SQL joins curSQL only when it has text.
            If CtlQuery1.GetQrySQL.Length > 0 Then curSQL = curSQL + CtlQuery1.GetQrySQL
            Spstr = "select sum(DebitMN) as 借方, "
            Spstr = Spstr & "   sum(CreditMN) as 贷方, sum(BalanceMN) as 余额"
            Spstr = Spstr & " from SvcAccountFinance svcaccountf, Svcaccountbase svcaccountb "
            Spstr = Spstr & " where   svcaccountf.accountbaseid = svcaccountb.accountbaseid "
            Spstr = Spstr & curSQL

            m_objRs = G_objService.DB_ExecSelectSQL(Spstr)
            ' The list is filled from this DataTable.
            tmpdatatable = G_objService.DB_ExecSelectSQLTable(Spstr)

            ' When rows come back, a row of three empty values is put after them and the table is
            ' bound.
            If (tmpdatatable.Rows.Count > 0) Then

                rocd = tmpdatatable.NewRow
                rocd(0) = DBNull.Value
                rocd(1) = DBNull.Value
                rocd(2) = DBNull.Value
                tmpdatatable.Rows.Add(rocd)

                CtlListViewMy1.SetData(tmpdatatable, True)
            Else


                ' An empty result stops the list instead of binding the table.
                CtlListViewMy1.Running = False
            End If


        End If

        ' The caption is applied on both first load and postback.
        CtlListViewMy1.CaptionString = strCaption
    End Sub

End Class
