' Builds two finance analysis tables from SQL and hands them to the modXMLGrid and modXMLPrt
' helpers. The fee summary sums SvcOrderFee amounts per fee name and currency, split into debit
' and credit. The monthly report reads its definition row from SysMonthGrp and builds a grouped
' query from the field names stored there. It then spreads the sums into one row per group with
' twelve month columns and a total.
Option Strict Off
Option Explicit On

' 费用分析与月度分组分析 (the fee-type table and SysMonthGrp monthly report that Finance calls)
Module modAnalysisFee

    '按费用名称汇总: 费用名称,币别,应收(借方),应付(贷方)
    Public Function FeeTypeNameGroup(ByVal strAttSQL As String) As DataTable
        Dim tbData As New DataTable
        Dim rs As ADODB.Recordset
        Dim strSQL As String

        tbData.Columns.Add("FeeTypeName", Type.GetType("System.String"))
        tbData.Columns.Add("CurrencyType", Type.GetType("System.String"))
        tbData.Columns.Add("DebitAmount", Type.GetType("System.String"))
        tbData.Columns.Add("CreditAmount", Type.GetType("System.String"))

        strSQL = "Select MTFeeType.FeeTypeNameC,SvcOrderFee.CurrencyType," & _
                 "Sum(Case When SvcOrderFee.CreditDebitType=1 Then SvcOrderFee.FeeAmount Else 0 End)," & _
                 "Sum(Case When SvcOrderFee.CreditDebitType=1 Then 0 Else SvcOrderFee.FeeAmount End) " & _
                 "From SvcOrderFee,MTFeeType Where SvcOrderFee.FeeTypeNo=MTFeeType.FeeTypeNo " & _
                 "Group By MTFeeType.FeeTypeNameC,SvcOrderFee.CurrencyType"
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        Call modXMLGrid.MakeRsToTable(tbData, rs, "", 0)
        Call modXMLGrid.CvttDataTableConst(tbData, 1, 41)
        ' Columns 2 and 3, the debit and credit sums, are the ones passed for totalling.
        Call modXMLGrid.MakeDataTableTotal(tbData, "2,3")

        FeeTypeNameGroup = tbData
    End Function

    '月度分组分析: SysMonthGrp 的 SelectSQL 按 FieldGrp 分组, 以 FieldDate 的月份分列, 汇总 FieldSum.
    'lPara 为年份(<=0 取当年); lOpType 0 生成表格XML, 1 生成打印XML.
    Public Function GetXMLMonthGrp(ByVal lOpType As Integer, ByRef oXML As System.Xml.XmlDocument, ByVal lMonthGrpIdx As Integer, ByVal strAttSQL As String, ByVal strAttSQL1 As String, ByVal lPara As Integer, ByVal lPara1 As Integer) As Boolean
        Dim rs As ADODB.Recordset
        Dim tbData As New DataTable
        Dim oRow As DataRow
        Dim strSQL, strGrp, strDate, strHaving As String
        Dim i, lYear As Integer
        Dim bTotal As Boolean

        GetXMLMonthGrp = False
        rs = G_objService.DB_ExecSelectSQL("Select * From SysMonthGrp Where MonthGrpIdx=" & lMonthGrpIdx, False)
        ' With no definition row for lMonthGrpIdx, the function returns False and oXML is left
        ' untouched.
        If rs.EOF Then Exit Function

        strGrp = G_objService.SB_MyTrim(rs.Fields("FieldGrp").Value)
        strDate = G_objService.SB_MyTrim(rs.Fields("FieldDate").Value)
        strHaving = G_objService.SB_MyTrim(rs.Fields("HavingSQL").Value)
        bTotal = G_objService.SB_MyVal(rs.Fields("TotalRowFlag").Value) > 0
        ' Any positive lPara is taken as the year, and zero or a negative value uses the current
        ' year.
        lYear = IIf(lPara > 0, lPara, Year(Now))
        strSQL = G_objService.SB_AddSQLString(G_objService.SB_MyTrim(rs.Fields("SelectSQL").Value), _
                 "(Year(" & strDate & ")=" & lYear & ") " & G_objService.SB_MyTrim(rs.Fields("AttachSQL").Value) & " " & strAttSQL)
        ' The filtered definition query becomes derived table T, and its rows are grouped by the
        ' group field and the month. Order By strGrp keeps each group's rows together, which the
        ' loop below relies on.
        strSQL = "Select " & strGrp & ",Month(" & strDate & "),Sum(" & G_objService.SB_MyTrim(rs.Fields("FieldSum").Value) & ") From (" & strSQL & ") T" & _
                 " Group By " & strGrp & ",Month(" & strDate & ") " & strHaving & " Order By " & strGrp

        tbData.Columns.Add(G_objService.SB_MyTrim(rs.Fields("GrpCaption").Value), Type.GetType("System.String"))
        For i = 1 To 12
            tbData.Columns.Add(CStr(i), Type.GetType("System.Double"))
        Next i
        tbData.Columns.Add("Total", Type.GetType("System.Double"))

        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        oRow = Nothing
        Do While Not rs.EOF
            ' A new row starts only when the group text changes. Without the ordering above, one
            ' group could end up on several rows.
            If oRow Is Nothing OrElse CStr(oRow(0)) <> G_objService.SB_MyTrim(rs.Fields(0).Value) Then
                oRow = tbData.NewRow
                oRow(0) = G_objService.SB_MyTrim(rs.Fields(0).Value)
                For i = 1 To 13
                    oRow(i) = 0
                Next i
                tbData.Rows.Add(oRow)
            End If
            ' The month number is the column index, so month 3 goes to column "3" and column 13 is
            ' Total. For example, month 3 with 100 and month 5 with 50 give 100, 50 and a total of
            ' 150.
            i = G_objService.SB_MyVal(rs.Fields(1).Value)
            oRow(i) = oRow(i) + G_objService.SB_MyVal(rs.Fields(2).Value)
            oRow(13) = oRow(13) + G_objService.SB_MyVal(rs.Fields(2).Value)
            rs.MoveNext()
        Loop
        ' A TotalRowFlag above zero adds a total over the twelve months and the Total column.
        If bTotal Then Call modXMLGrid.MakeDataTableTotal(tbData, "1,2,3,4,5,6,7,8,9,10,11,12,13")

        ' Any lOpType other than 0 produces the print XML.
        If lOpType = 0 Then
            GetXMLMonthGrp = modXMLGrid.MakeToXML(oXML, tbData, True, -1, -1)
        Else
            GetXMLMonthGrp = modXMLPrt.MakeToXMLPrt(oXML, tbData, 0)
        End If
    End Function

End Module
