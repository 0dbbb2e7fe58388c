''' <summary>
''' Private lookup helpers each build one SQL query, run it through
''' G_objService.DB_ExecSelectSQLTable and read the first row of the table that comes back, next to
''' a public date formatter. The helpers share no state, and each hands its result back through its
''' return value or a ByRef argument.
''' </summary>
Module modSvcHBillSea

    '取包装名称(中文、英文)
    Private Function GetPackageName(ByVal strNo As String, Optional ByRef PNC As String = "", Optional ByRef PNE As String = "") As String
        Dim dtPackage As DataTable
        ' Single quotes in the package number are doubled so the value stays inside the SQL string
        ' literal.
        Dim strSQL As String = "Select PackageNameC ,PackageNameE  From MTPackage Where PackageNo='" & Replace(strNo, "'", "''") & "'"

        dtPackage = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dtPackage IsNot Nothing Then
            ' If the table comes back with no rows, PNC and PNE keep whatever the caller passed
            ' in.
            If dtPackage.Rows.Count > 0 Then
                PNC = G_objService.SB_MyTrim(dtPackage.Rows(0).Item("PackageNameC"))
                PNE = G_objService.SB_MyTrim(dtPackage.Rows(0).Item("PackageNameE"))
            End If
            Return False
        Else
            Return True
        End If
    End Function

    '取危险品信息
    Private Function GetDanger(ByVal HBID As Integer) As DataTable
        Dim dtDanger As DataTable
        Dim strSQL As String = "Select top 1 *  From SvcOrderDanger where  SvcOrderDanger.HBillID='" & HBID & "'"

        dtDanger = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dtDanger IsNot Nothing Then
            Return dtDanger
        Else
            Return dtDanger
        End If
    End Function

    '取派车信息
    Private Function GetGW(ByVal HBID As Integer) As DataTable
        Dim dtTruck As DataTable
        ' Only truck rows with TrkOpType=1 that join to this bill are read, and at most one of
        ' them.
        Dim strSQL As String = "Select top 1 TrkAgentNo,SendingAddress ,ProcessFrmDate,ProcessToDate,ActDevDate ,ActSendDate,SingleDate,ClearanceDate,DevPlace,DevPlace,SvcTruckBill.TruckNote from SvcTruckBill ,SvcHBill where SvcHBill.HBillID=SvcTruckBill.HBillID and TrkOpType=1 AND SvcHBill.HbillID='" & HBID & "'"

        dtTruck = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dtTruck IsNot Nothing Then
            Return dtTruck
        Else
            Return dtTruck
        End If
    End Function

    '取汇率
    Private Function GetExchangeRate(ByVal HBID As Integer, ByRef Ecrate As String) As Boolean
        Dim dtRate As DataTable
        Dim strSQL As String = " select Top 1 ExchangeRate from svcaccount  where svcaccount.hbillID =" & HBID

        dtRate = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        ' If no account row exists for the bill, Ecrate keeps the caller's value.
        If dtRate IsNot Nothing AndAlso dtRate.Rows.Count > 0 Then
            Ecrate = dtRate.Rows(0).Item("ExchangeRate").ToString()
        End If
    End Function

    Public Function getdate(ByVal times As DateTime) As String
        ' The value compared here counts as no date and gives an empty string. Any other value
        ' keeps only its date part, followed by a space, so the time of day is dropped.
        If times <> CDate("1900-01-01") Then
            Dim strDate As String = Format(times, "yyyy-MM-dd ")
            Return strDate
        Else
            Return ""
        End If
    End Function

End Module
