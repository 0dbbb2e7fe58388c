' Builds a comma-separated text export of one accounting voucher, with one line per fee row in a
' fixed column layout. ExU8_Voucher loads the voucher header through FinVoucher, then reads the
' voucher's FinVoucherFee rows. For each row it writes a long run of columns: header values such
' as the date, year, month and maker, row values such as the reference code, amounts and fee type,
' and many constant or empty columns that hold later values in their positions. U8_Trim cleans
' free-text values so they cannot split a column or a line.
Imports CalvoBex.SysConst

Module modExToU8
    ''' <summary>
    ''' Returns the rows joined together, each ending in a comma and CRLF, in the order the SELECT
    ''' yields them. There is no error handler, so a failed load, query or field read raises to the
    ''' caller.
    ''' </summary>
    Function ExU8_Voucher(ByVal G_objservice As CalvoBex.SysServer, ByVal lVoucherID As Integer) As String
        Dim rs As New ADODB.Recordset
        Dim objVoucher As New FinVoucher
        Dim strVS As String = ""
        Dim strVSQL As String
        Dim bReadOK As Boolean
        Dim lFenCode As Integer

        objVoucher.SetService(G_objservice)
        ' The header supplies the date, maker and department for every row, so nothing is written
        ' unless it loads.
        bReadOK = objVoucher.LoadFromDB(lVoucherID)

        If bReadOK Then
            lFenCode = 0
            ' lVoucherID is an Integer, so the text joined into the WHERE clause is only its
            ' decimal digits.
            strVSQL = "Select * from FinVoucherFee " & _
                      "Where VoucherID=" & lVoucherID
            rs = G_objservice.DB_ExecSelectSQL(strVSQL, False)
            Do While (Not rs.EOF)
                ' Incremented before the row is written, so the first row gets 1, the second 2,
                ' and so on; the number is written later as the row's sequence column.
                lFenCode = lFenCode + 1
                '凭证日期
                strVS = strVS & Format(objVoucher.VoucherDate, "yyyy-MM-dd") & ","
                '凭证类型
                strVS = strVS & "记" & ","
                '单据号
                strVS = strVS & G_objservice.SB_MyTrim(rs.Fields("RefCode").Value) & ","
                ' Constant and empty columns like this one hold the fixed positions that later
                ' columns depend on.
                strVS = strVS & "0" & ","
                '摘要
                strVS = strVS & U8_Trim(G_objservice, rs.Fields("FeeNote").Value) & ","
                strVS = strVS & G_objservice.SB_MyTrim(rs.Fields("FinFeeTypeNo").Value) & ","
                strVS = strVS & G_objservice.SB_MyTrim(rs.Fields("VouCreditFee").Value) & ","
                strVS = strVS & G_objservice.SB_MyTrim(rs.Fields("VouDebitFee").Value) & ","
                strVS = strVS & "0" & ","
                ' Foreign-currency columns. When CurrencyType, compared as a number, is above 0,
                ' the row's FeeAmount and VouExchRate are written; otherwise both columns get 0.
                ' For example, CurrencyType 1 with FeeAmount 100 writes 100, while CurrencyType 0
                ' writes 0 and 0.
                If G_objservice.SB_MyTrim(rs.Fields("CurrencyType").Value) > 0 Then
                    strVS = strVS & G_objservice.SB_MyTrim(rs.Fields("FeeAmount").Value) & ","
                Else
                    strVS = strVS & "0" & ","
                End If
                If G_objservice.SB_MyTrim(rs.Fields("CurrencyType").Value) > 0 Then
                    strVS = strVS & G_objservice.SB_MyTrim(rs.Fields("VouExchRate").Value) & ","
                Else
                    strVS = strVS & "0" & ","
                End If
                ' The maker's value comes from MT_GetFieldContent with K_MTC_PERSON and
                ' MakingPersonNo; the same lookup fills a later column.
                strVS = strVS & G_objservice.MT_GetFieldContent(MaintainTypeConstants.K_MTC_PERSON, objVoucher.MakingPersonNo) & ","
                strVS = strVS & "" & ","
                strVS = strVS & G_objservice.SB_MyTrim(rs.Fields("FentryCode").Value) & ","
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                ' FeeOjbectName fills two adjacent columns, both passed through U8_Trim.
                strVS = strVS & U8_Trim(G_objservice, rs.Fields("FeeOjbectName").Value) & ","
                strVS = strVS & U8_Trim(G_objservice, rs.Fields("FeeOjbectName").Value) & ","
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                strVS = strVS & G_objservice.SB_MyTrim(rs.Fields("RefCode").Value) & ","
                strVS = strVS & "" & ","
                ' This literal adds ten empty columns at once; changing the count of commas shifts
                ' every later column.
                strVS = strVS & ",,,,,,,,,,"
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "0" & ","
                strVS = strVS & "0" & ","
                strVS = strVS & "0" & ","
                strVS = strVS & "0" & ","
                strVS = strVS & "0" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "0" & ","
                strVS = strVS & "0" & ","
                strVS = strVS & "0" & ","
                strVS = strVS & "0" & ","
                strVS = strVS & "" & ","
                ' Only department number SHA writes "上海" in this column; any other department
                ' leaves it empty.
                If objVoucher.DepartmentNo = "SHA" Then
                    strVS = strVS & "上海" & ","
                Else
                    strVS = strVS & "" & ","
                End If
                ' Year and month come from the voucher date as plain integers, so month 3 is
                ' written as 3, not 03.
                strVS = strVS & objVoucher.VoucherDate.Year & ","
                strVS = strVS & objVoucher.VoucherDate.Month & ","
                strVS = strVS & "1" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                strVS = strVS & G_objservice.MT_GetFieldContent(MaintainTypeConstants.K_MTC_PERSON, objVoucher.MakingPersonNo) & ","
                strVS = strVS & "0" & ","
                strVS = strVS & "" & ","
                ' The row's sequence number, 1-based within this voucher.
                strVS = strVS & lFenCode & ","
                strVS = strVS & "" & ","
                strVS = strVS & "0" & ","
                ' The fee-type column comes from MT_GetFieldContent with K_MTC_FINFEETYPE and the
                ' row's FinFeeTypeNo.
                strVS = strVS & G_objservice.MT_GetFieldContent(MaintainTypeConstants.K_MTC_FINFEETYPE, G_objservice.SB_MyTrim(rs.Fields("FinFeeTypeNo").Value)) & ","
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "0" & ","
                strVS = strVS & "0" & ","
                strVS = strVS & "0" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "0" & ","
                strVS = strVS & "0" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "" & ","
                strVS = strVS & "1" & ","
                strVS = strVS & "" & ","
                'frid
                strVS = strVS & G_objservice.SB_MyVal(rs.Fields("VoucherFeeID").Value) & ","

                ' CRLF ends the row right after the trailing comma.
                strVS = strVS & vbCrLf
                rs.MoveNext()
            Loop
            rs.Close()
        End If
        ' Empty when the voucher fails to load or has no fee rows.
        ExU8_Voucher = strVS
    End Function

    ''' <summary>
    ''' Trims the value with SB_MyTrim, then removes CRLF, lone CR and lone LF without putting a
    ''' space in their place, so "a" CRLF "b" becomes "ab". A comma becomes a full-width comma
    ''' so that the value stays in one column.
    ''' </summary>
    Private Function U8_Trim(ByVal G_objservice As CalvoBex.SysServer, ByVal oStr As Object) As String
        U8_Trim = G_objservice.SB_MyTrim(oStr)
        ' Line breaks are removed because each exported row must end only at the CRLF that
        ' ExU8_Voucher appends.
        U8_Trim = U8_Trim.Replace(vbCrLf, "")
        U8_Trim = U8_Trim.Replace(Chr(13), "")
        U8_Trim = U8_Trim.Replace(Chr(10), "")
        U8_Trim = U8_Trim.Replace(",", "，")
    End Function
End Module
