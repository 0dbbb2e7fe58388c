' Turns a currency code and a decimal amount into English text, formats dates, and runs lookups
' through G_objService for account, package, dangerous-goods, trucking and exchange-rate data.
' GetHBID maps an invoice ID to the HBillID that several other lookups take as input. Each lookup
' builds its SQL by string concatenation and either asks for TOP 1 or reads only row 0 of the
' result.
Imports Microsoft.VisualBasic

Module ModInvoice

    Public Function getEnglishMoney(ByVal ltype As Int32) As String
        ' Codes other than 0, 1 and 5 fall through and return this single space; only the CNY
        ' result has no leading space.
        Dim strMoneyLEnglish As String = " "
        Select Case ltype
            Case 0
                strMoneyLEnglish = "CNY"
            Case 1
                strMoneyLEnglish = " DOLLARS"
            Case 5
                strMoneyLEnglish = " POUNDS"
        End Select
        Return strMoneyLEnglish
    End Function

    Public Function getMoneyEnglish(ByVal mon As Decimal) As String
        getMoneyEnglish = ""
        ' Formatting to two places fixes the split: 12.5 becomes "12.50", giving "12" and "50".
        ' The fraction is then converted as the whole number fifty after " POINT ", not digit by
        ' digit.
        Dim strV As String = Format$(mon, "0.00")
        Dim vsMoney() As String
        vsMoney = strV.Split(CChar("."))
        getMoneyEnglish = getMoneyEnglish & G_objService.SB_ConvertNumToEnglish(CDbl(vsMoney(0)))
        ' A zero fraction such as "7.00" adds nothing, so whole amounts have no POINT part.
        If Val(vsMoney(1)) > 0 Then
            getMoneyEnglish = getMoneyEnglish & " POINT " & G_objService.SB_ConvertNumToEnglish(CDbl(vsMoney(1)))
        End If
    End Function

    Public Function GetHBID(ByVal OIVID As Int32, ByRef OHBLID As Int32) As Boolean
        Dim strSql As String = " select top 1 svcaccount.hbillid from svcaccount where SvcAccount.InvoID=" & OIVID
        Dim odtTemp As DataTable = G_objService.DB_ExecSelectSQLTable(strSql, False)
        If (odtTemp IsNot Nothing) AndAlso (odtTemp.Rows.Count > 0) Then
            OHBLID = CInt(odtTemp.Rows(0).Item("hbillid").ToString)
            Return True
        Else
            ' When no account row matches the invoice, OHBLID keeps the value the caller passed
            ' in.
            Return False
        End If
    End Function

    '获取种类包装
    Private Function GetPackageName(ByVal strNo As String, Optional ByRef PNC As String = "", Optional ByRef PNE As String = "") As String

        ' Single quotes are doubled so the package number stays inside the SQL literal. PNC and
        ' PNE receive PackageNameC and PackageNameE of the first row and keep their passed values
        ' when no row matches.
        Dim strSQL As String = "Select PackageNameC ,PackageNameE  From MTPackage Where PackageNo='" & Replace(strNo, "'", "''") & "'"
        Dim odtTemp As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL)

        If odtTemp IsNot Nothing Then
            If CBool(odtTemp.Rows.Count) Then
                PNC = G_objService.SB_MyTrim(odtTemp.Rows(0).Item("PackageNameC"))
                PNE = G_objService.SB_MyTrim(odtTemp.Rows(0).Item("PackageNameE"))
            End If
            Return False
        End If
        Return True
    End Function

    '获取危险品信息
    Private Function GetDanger(ByVal HBID As Integer) As DataTable

        Dim strSQL As String = "Select top 1 *  From SvcOrderDanger where  SvcOrderDanger.HBillID='" & HBID & "'"
        Dim odtTable As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        If odtTable IsNot Nothing Then
            Return odtTable
        End If

    End Function

    '获取拖车信息
    Private Function GetGW(ByVal HBID As Integer) As DataTable
        ' Reads only truck bills with TrkOpType 1 that join to the given HBillID, and only the
        ' first such row.
        Dim strSQL As String = "Select top 1 " & _
                                "TrkAgentNo,SendingAddress ," & _
                                "ProcessFrmDate,ProcessToDate,ActDevDate ,ActSendDate,SingleDate," & _
                                "ClearanceDate,DevPlace,DevPlace,SvcTruckBill.TruckNote " & _
                                "from SvcTruckBill ,SvcHBill where SvcHBill.HBillID=SvcTruckBill.HBillID and TrkOpType=1 AND SvcHBill.HbillID='" & HBID & "'"

        Dim odtTable As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        If odtTable IsNot Nothing Then
            Return odtTable
        End If

    End Function

    '获取人民币的汇率
    Private Function GetExchangeRate(ByVal HBID As Int32, ByRef Ecrate As String) As Boolean
        Dim strSQL As String = " select Top 1 ExchangeRate from svcaccount  where svcaccount.hbillID =" & HBID
        Dim odtTemp As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        If (odtTemp IsNot Nothing) AndAlso (odtTemp.Rows.Count > 0) Then
            ' Ecrate keeps its passed value when the bill has no account row.
            Ecrate = odtTemp.Rows(0).Item("ExchangeRate").ToString()
        End If
    End Function

    Public Function getdate(ByVal times As Date) As String
        ' The date 1900-01-01 gives an empty string. Any other date is formatted as yyyy-MM-dd
        ' with a trailing space.
        If times <> "1900-01-01" Then
            Dim tempdate As String = Format$(times, "yyyy-MM-dd ")
            Return tempdate

        Else
            Return ""
        End If
    End Function

End Module
