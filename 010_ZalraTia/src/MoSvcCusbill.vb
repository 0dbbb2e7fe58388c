' Read-only lookups through the shared G_objService: package names for a package number; the first
' danger row, the truck-bill row and the exchange rate for an HBillID; and a date formatter. Each
' query builds its SQL by concatenating the key into the text, then runs it with
' DB_ExecSelectSQLTable. G_objService must therefore be set before any of these are called.
Imports System

Module MoSvcCusbill

    Private Function GetPackageName(ByVal strNo As String, Optional ByRef PNC As String = "", Optional ByRef PNE As String = "") As String
        Dim dt As DataTable, strSQL As String
        ' Doubling single quotes keeps a package number such as O'B from closing the SQL literal
        ' early.
        strSQL = "Select PackageNameC ,PackageNameE " _
                    & " From MTPackage" _
                    & " Where PackageNo='" & Replace(strNo, "'", "''") & "'"
        dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                ' PNC and PNE are filled only when a row exists, so with no match they keep
                ' whatever the caller passed in.
                PNC = G_objService.SB_MyTrim(dt.Rows(0).Item("PackageNameC"))
                PNE = G_objService.SB_MyTrim(dt.Rows(0).Item("PackageNameE"))
            End If
            Return False
        Else
            Return True
        End If
    End Function
    Private Function GetDanger(ByVal HBID As Integer) As DataTable
        Dim dt As DataTable, strSQL As String
        strSQL = "Select top 1 * " _
                    & " From SvcOrderDanger where  SvcOrderDanger.HBillID='" & HBID & "'"

        dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not dt Is Nothing Then
            Return dt
        Else
            Return dt
        End If
    End Function

    Private Function GetGW(ByVal HBID As Integer) As DataTable
        Dim dt As DataTable, strSQL As String
        ' Only truck-bill rows with TrkOpType=1 that join on the same HBillID are read, and top 1
        ' keeps at most one of them.
        strSQL = "Select top 1 TrkAgentNo" _
        & ",SendingAddress" _
        & " ,ProcessFrmDate,ProcessToDate,ActDevDate ,ActSendDate,SingleDate,ClearanceDate,DevPlace,DevPlace,SvcTruckBill.TruckNote" _
        & " from SvcTruckBill ,SvcHBill where SvcHBill.HBillID=SvcTruckBill.HBillID and TrkOpType=1 AND SvcHBill.HbillID='" & HBID & "'"

        dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not dt Is Nothing Then
            Return dt
        Else
            Return dt
        End If
    End Function

    Private Function GetExchangeRate(ByVal HBID As Integer, ByRef Ecrate As String) As Boolean
        Dim strSQL As String
        Dim dt As DataTable
        strSQL = " select Top 1 ExchangeRate" _
              & " from svcaccount  where svcaccount.hbillID =" & HBID
        dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                ' Ecrate is left unchanged when the query fails or finds no account row.
                Ecrate = dt.Rows(0).Item("ExchangeRate").ToString()
            End If
        End If

    End Function
    Public Function getdate(ByVal times As Date) As String
        Dim TEMP As String
        ' 1900-01-01 is treated as no date and yields an empty string; any other date is written
        ' as yyyy-MM-dd with a zero-padded month and day.
        If times <> CDate("1900-01-01") Then
            TEMP = Format(times, "yyyy-MM-dd")
            getdate = TEMP
        Else
            getdate = ""
        End If
    End Function

End Module
