' Looks up display text through G_objService: the department name for an order bill, package names
' for a package number, and a date string that is blank for one fixed date.
Imports AWSvcMain
Imports CalvoBex
Module SvcMBLSea
    Private Function GetDepart(ByVal ORID As Integer) As String
        Dim strSQL As String
        Dim tblTemp As DataTable

        ' The inner query takes OPDepNo from one joined SvcHBill row for the order (top 1), and
        ' the outer query maps it to DepartmentNameC.
        strSQL = "select DepartmentNameC from MTDepartment where DepartmentNo =(select top 1 OPDepNo from SvcHBill ,SvcOrderBill where SvcHBill.OrderBillID=SvcOrderBill.OrderBillID  and SvcOrderBill.OrderBillID>0 and SvcOrderBill.OrderBillID='" & ORID & "')"
        tblTemp = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        ' An empty string is the result when the query returns Nothing or no rows.
        GetDepart = ""
        If Not tblTemp Is Nothing Then
            If tblTemp.Rows.Count > 0 Then
                GetDepart = tblTemp.Rows(0)("DepartmentNameC").ToString
            End If

        End If
    End Function
    Private Function GetPackageName(ByVal strNo As String, Optional ByRef PNC As String = "", Optional ByRef PNE As String = "") As String
        Dim strSQL As String
        Dim tblTemp As DataTable
        ' Single quotes are doubled so a package number containing a quote stays inside the SQL
        ' literal.
        strSQL = "Select PackageNameC ,PackageNameE  From MTPackage Where PackageNo='" & Replace(strNo, "'", "''") & "'"
        tblTemp = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not tblTemp Is Nothing Then
            If tblTemp.Rows.Count > 0 Then
                ' The names come back through the ByRef PNC and PNE, which keep their passed-in
                ' values when no row matches.
                PNC = G_objService.SB_MyTrim(tblTemp.Rows(0)("PackageNameC"))
                PNE = G_objService.SB_MyTrim(tblTemp.Rows(0)("PackageNameE"))
            End If
            Return False
        Else
            Return True
        End If
    End Function
    Public Function getdate(ByVal times As Date) As String
        ' The literal is converted to a Date for the comparison; that date gives an empty string,
        ' and any other date is formatted as zero-padded year-month-day.
        If times <> "1900-01-01" Then
            Dim s As String = Format(times, "yyyy-MM-dd")
            Return s
        Else
            Return ""
        End If

    End Function

End Module
