' Builds a comma-separated text export of one financial voucher, with one CRLF-terminated line for
' each FinVoucherFee row belonging to that voucher. The date, department and making person come
' from the FinVoucher header and are repeated on every line. The row columns come from the fee
' recordset, and many columns are fixed empty strings or zeros. The private U8_Trim helper strips
' line breaks and commas from free-text columns so that they cannot break the row layout. When the
' voucher does not load or has no fee rows, the result is an empty string.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Module modExToU8

    ''' <summary>
    ''' Each field is followed by a comma, including the last one, so every line ends with ",".
    ''' Lines are built in the order the recordset returns its rows.
    ''' </summary>
    Function ExU8_Voucher(ByVal G_objservice As CalvoBex.SysServer, ByVal lVoucherID As Integer) As String
        Dim mstrTemp As String = ""
        Dim oRs As New ADODB.Recordset
        Dim oVoucher As New FinVoucher
        oVoucher.SetService(G_objservice)
        If oVoucher.LoadFromDB(lVoucherID) Then
            ' Counts lines from 1; the running value is written later as the line's number column,
            ' so the first row gets 1, the second 2, and so on.
            Dim lItemCount As Integer = 0
            ' lVoucherID is an Integer, so only digits are concatenated into the SQL.
            Dim strTemp As String = "Select * from FinVoucherFee Where VoucherID=" & lVoucherID
            oRs = G_objservice.DB_ExecSelectSQL(strTemp, False)
            Do While Not oRs.EOF
                lItemCount = lItemCount + 1
                '6、制单日期(CHAR(10))
                mstrTemp = mstrTemp & Format(oVoucher.VoucherDate, "yyyy-MM-dd") & ","
                '7、凭证类别(varchar2(60))
                mstrTemp = mstrTemp & "" & "记,"
                '8、附单据数(NUMBER(5))
                mstrTemp = mstrTemp & G_objservice.SB_MyTrim(oRs.Fields("RefCode").Value) & ","
                '9、会计分录序号(NUMBER(5))
                mstrTemp = mstrTemp & 0 & ","
                '10、科目编码(varchar2(60))
                mstrTemp = mstrTemp & U8_Trim(G_objservice, oRs.Fields("FeeNote").Value) & ","
                '11、摘要(varchar2(510))
                mstrTemp = mstrTemp & G_objservice.SB_MyTrim(oRs.Fields("FinFeeTypeNo").Value) & ","

                mstrTemp = mstrTemp & G_objservice.SB_MyTrim(oRs.Fields("VouCreditFee").Value) & ","
                '12、借方金额(NUMBER(10))
                mstrTemp = mstrTemp & G_objservice.SB_MyTrim(oRs.Fields("VouDebitFee").Value) & ","
                '13、贷方金额(NUMBER(10))
                '14、贷方数量(NUMBER(10))
                mstrTemp = mstrTemp & 0 & ","
                '15、贷方单价(NUMBER(10))
                If G_objservice.SB_MyTrim(oRs.Fields("CurrencyType").Value) > 0 Then
                    mstrTemp = mstrTemp & G_objservice.SB_MyTrim(oRs.Fields("FeeAmount").Value) & ","
                Else
                    mstrTemp = mstrTemp & 0 & ","

                End If
                '16、借方数量(NUMBER(10))
                '17、借方单价(NUMBER(10))
                If G_objservice.SB_MyTrim(oRs.Fields("CurrencyType").Value) > 0 Then
                    mstrTemp = mstrTemp & G_objservice.SB_MyTrim(oRs.Fields("VouExchRate").Value) & ","
                Else
                    mstrTemp = mstrTemp & 0 & ","
                End If
                '18、附件数量(NUMBER(5))
                '19、制单人(VARCHAR2(60))
                mstrTemp = mstrTemp & G_objservice.MT_GetFieldContent(SysConst.MaintainTypeConstants.STAFF_ID, oVoucher.MakingPersonNo) & ","
                '20、签字(varchar2(60))
                mstrTemp = mstrTemp & "" & ","
                '21、签字日期(NUMBER(5))
                '22、核算项目(varchar2(60))
                mstrTemp = mstrTemp & G_objservice.SB_MyTrim(oRs.Fields("FentryCode").Value) & ","
                '23、外币币种(varchar2(80))
                '24、汇率(NUMBER(10))
                '25、发票号(varchar2(80))
                '26、发票日期(CHAR(10))
                '27、对应科目(VARCHAR2(60))
                mstrTemp = mstrTemp & "" & ","
                '28、对应摘要(VARCHAR2(200))
                mstrTemp = mstrTemp & "" & ","
                '29、请假人(VARCHAR2(80))
                mstrTemp = mstrTemp & "" & ","
                '30、请假事由(VARCHAR2(80))
                '31、请假天数(NUMBER(5))
                '32、开始时间(CHAR(5))
                '33、终止时间(CHAR(5))
                '34、销帐日期(varchar2(20))
                mstrTemp = mstrTemp & U8_Trim(G_objservice, oRs.Fields("FeeOjbectName").Value) & ","
                '35、结账单号(varchar2(60))
                mstrTemp = mstrTemp & U8_Trim(G_objservice, oRs.Fields("FeeOjbectName").Value) & ","
                '36、记账、结账(CHAR(10))
                mstrTemp = mstrTemp & "" & ","
                '37、结算日期(CHAR(10))
                mstrTemp = mstrTemp & "" & ","
                mstrTemp = mstrTemp & G_objservice.SB_MyTrim(oRs.Fields("RefCode").Value) & ","
                '41、单机码

                mstrTemp = mstrTemp & "" & ","
                '42、客户标识
                '43、文本1(varchar2(60))
                '44、文本2(varchar2(255))
                '45、类别(varchar2(60))
                '46、类别代码(varchar2(60))
                '47、关键字(varchar2(60))
                '48、关键字值(varchar2(60))
                mstrTemp = mstrTemp & "" & ",,,,,,,,,,"
                mstrTemp = mstrTemp & "" & ","
                mstrTemp = mstrTemp & "" & ","
                mstrTemp = mstrTemp & "" & ","
                mstrTemp = mstrTemp & "" & ","
                mstrTemp = mstrTemp & "" & ","
                '57、凭证计数(NUMBER(5))
                mstrTemp = mstrTemp & 0 & ","
                '58、凭证分录(NUMBER(5))
                mstrTemp = mstrTemp & 0 & ","
                '59、现金货币(NUMBER(5))
                mstrTemp = mstrTemp & 0 & ","
                mstrTemp = mstrTemp & "0" & ","
                mstrTemp = mstrTemp & "0" & ","
                mstrTemp = mstrTemp & "" & ","
                mstrTemp = mstrTemp & "0" & ","
                mstrTemp = mstrTemp & "0" & ","
                mstrTemp = mstrTemp & "0" & ","
                mstrTemp = mstrTemp & "0" & ","
                mstrTemp = mstrTemp & "" & ","
                '== 75 账薄号 
                Select Case oVoucher.DepartmentNo
                    Case "SHA"
                        mstrTemp = mstrTemp & "上海" & ","
                    Case Else
                        mstrTemp = mstrTemp & "" & ","
                End Select
                '== 76 年度   
                mstrTemp = mstrTemp & oVoucher.VoucherDate.Year & ","
                '== 77 月份   
                mstrTemp = mstrTemp & oVoucher.VoucherDate.Month & ","
                mstrTemp = mstrTemp & "" & "1,"
                '== 79 类目1  
                mstrTemp = mstrTemp & "" & ","
                '== 80 类目2  
                mstrTemp = mstrTemp & "" & ","
                '== 81 制单人 
                mstrTemp = mstrTemp & G_objservice.MT_GetFieldContent(SysConst.MaintainTypeConstants.STAFF_ID, oVoucher.MakingPersonNo) & ","
                mstrTemp = mstrTemp & "" & "0,"
                mstrTemp = mstrTemp & "" & ","
                '== 84 编号   
                mstrTemp = mstrTemp & lItemCount & ","
                '== 85 按银行 
                mstrTemp = mstrTemp & "" & ","

                mstrTemp = mstrTemp & "0" & ","
                '== 86 f1     
                mstrTemp = mstrTemp & G_objservice.MT_GetFieldContent(SysConst.MaintainTypeConstants.FINANCE_FEE_TYPE, G_objservice.SB_MyTrim(oRs.Fields("FinFeeTypeNo").Value)) & ","

                '== 87 f2     
                mstrTemp = mstrTemp & "" & ","
                '== 88 f3     
                mstrTemp = mstrTemp & "" & ","
                '== 89 f4    
                mstrTemp = mstrTemp & "" & ","
                '== 90 f5     
                mstrTemp = mstrTemp & "" & ","
                '== 91 f6     
                mstrTemp = mstrTemp & "" & ","
                '== 92 f7     
                mstrTemp = mstrTemp & "" & ","
                '== 93 f8     
                mstrTemp = mstrTemp & "" & ","
                '== 94 f9     
                mstrTemp = mstrTemp & "" & ","
                '== 96 审核   
                mstrTemp = mstrTemp & "0" & ","
                '== 97 记账   
                mstrTemp = mstrTemp & "0" & ","
                mstrTemp = mstrTemp & "0" & ","
                '== 99 k1    
                mstrTemp = mstrTemp & "" & ","
                '== 100 数量
                mstrTemp = mstrTemp & "0" & ","
                '== 101 会计账薄
                mstrTemp = mstrTemp & "0" & ","
                '== 102 数量
                mstrTemp = mstrTemp & "" & ","
                '== 103 分期  
                mstrTemp = mstrTemp & "" & ","
                '== 105 科目借方合计 
                mstrTemp = mstrTemp & "1" & ","
                '== 106 科目贷合计
                mstrTemp = mstrTemp & "" & ","
                '== 107 保留
                mstrTemp = mstrTemp & G_objservice.SB_MyVal(oRs.Fields("VoucherFeeID").Value) & ","
                mstrTemp = mstrTemp & vbCrLf
                oRs.MoveNext()
            Loop
            ' The recordset is closed only in the loaded branch, after the loop has consumed every
            ' row.
            oRs.Close()
        End If

        ExU8_Voucher = mstrTemp
    End Function
    ''' <summary>
    ''' SB_MyTrim is applied first, then line breaks are removed so that a multi-line note cannot
    ''' split an export row. CRLF is replaced before the lone CR and LF characters. A comma becomes
    ''' a full-width comma so that the value stays in one column.
    ''' </summary>
    Private Function U8_Trim(ByVal G_objservice As CalvoBex.SysServer, ByVal oStr As Object) As String
        Dim oStr1 As String = G_objservice.SB_MyTrim(oStr)
        oStr1 = oStr1.Replace(vbCrLf, "")
        oStr1 = oStr1.Replace(vbCr, "")
        oStr1 = oStr1.Replace(vbLf, "")
        oStr1 = oStr1.Replace(",", "，")
        Return oStr1
    End Function


End Module
