''' <summary>
''' Shared helpers for the web forms. It holds key names and separators, safe conversions of stored
''' form values, small code lookups, and queries through CalvoBex.SysServer. The queries return a
''' customer's summed FeeAmount minus FeeOverAmount, an employee's login type, the latest exchange
''' rate, and the first house bill of an order. Each helper takes the service object as a parameter
''' instead of holding state. SQL is built by concatenation, with single quotes doubled where a
''' customer or employee number is embedded. MakeRsToTableAndCvtConst copies an ADODB recordset into
''' a DataTable and can append a subtotal row.
''' </summary>
Module modGlobal
    ''' <summary>
    ''' Key strings must stay stable, because a changed value no longer finds entries saved under
    ''' the old one.
    ''' </summary>
    Public Const ConVSstrKey As String = "VS_strKey"        '保存thisform.tag
    '数据区数据
    Public Const ConVSIDKey As String = "VS_IDKey"          'AllID主键
    Public Const ConVSObjStatus As String = "VS_ObjStatus"  '状态值
    Public Const ConNewLine As String = vbCrLf
    ''' <summary>
    ''' Default separator for G_GetItem and for the column list passed to MakeRsToTableAndCvtConst.
    ''' </summary>
    Public Const ConCapSeperator As String = ","

    Public Const ConLGUserNo As String = "LGUserNo"         '当前登录缺省业务员

    ''' <summary>
    ''' Returns an empty string for Nothing; any other value goes through Convert.ToString.
    ''' </summary>
    Public Function G_GetFormIDKeyStr(ByRef oValue As Object) As String
        Dim strRes As String = ""
        If oValue IsNot Nothing Then strRes = Convert.ToString(oValue)
        Return strRes
    End Function
    ''' <summary>
    ''' Returns -1 both for Nothing and for any value Convert.ToInt32 rejects; for example, "12"
    ''' gives 12 and "abc" gives -1, so a stored -1 looks the same as a failure.
    ''' </summary>
    Public Function G_GetFormIDKeyInt(ByRef oValue As Object) As Integer
        Dim strRes As Integer = -1
        Try
            If oValue IsNot Nothing Then strRes = Convert.ToInt32(oValue)
        Catch ex As Exception
            Return -1
        End Try
        Return strRes
    End Function
    '销售单状态
    Public Function G_GetFormObjStatus(ByRef oValue As Object) As CalvoBex.SysConst.SysObjStatusConstants
        ' New on an enum yields its zero value, which is what Nothing returns. Otherwise the
        ' integer is cast without checking that it is a defined member, and non-numeric input
        ' throws.
        Dim intRes As New CalvoBex.SysConst.SysObjStatusConstants
        If oValue IsNot Nothing Then intRes = CType(Convert.ToInt32(oValue), CalvoBex.SysConst.SysObjStatusConstants)
        Return intRes
    End Function
    '判断是否一票单类型的柜
    Public Function IsPartType(ByVal lWholePartType As Integer) As Boolean
        ' Only 1 and 1100 return False; any other value, including 0, returns True.
        If lWholePartType = 1 Or lWholePartType = 1100 Then
            IsPartType = False
        Else
            IsPartType = True
        End If
    End Function

    '取主单对应订单流水，只有一个返回该订单，多个返回第一个，没有则返回-1
    Public Function GetHBLIDFromMBL(ByVal G_objService As CalvoBex.SysServer, ByVal oOBL As AWSvcMain.SvcCBWholeBill) As Integer
        Dim rs As ADODB.Recordset
        ' A cached HBillID above zero is returned without a query. Otherwise the lowest HBillID
        ' for the order is written back onto the order bill object, so later calls skip the
        ' database.
        If oOBL.Obj_OrderBill.HBillID > 0 Then Return oOBL.Obj_OrderBill.HBillID
        rs = G_objService.DB_ExecSelectSQL("Select HBillID From SvcHBill Where OrderBillID=" & oOBL.Obj_OrderBill.OrderBillID.ToString & " Order By HBillID", False)
        If rs.EOF = False Then
            oOBL.Obj_OrderBill.HBillID = G_objService.SB_MyVal(rs.Fields("HBillID").Value)
            Return oOBL.Obj_OrderBill.HBillID
        End If
        ' Reached only when the order has no row in SvcHBill.
        Return -1
    End Function
    Public Function GetImExHead(ByVal lAirSeaType As Integer, ByVal lImExType As Integer) As String
        If lAirSeaType = 1 Then
            If (lImExType = 1) Then
                GetImExHead = "AI"
            Else
                GetImExHead = "AE"
            End If
        Else
            If (lImExType = 1) Then
                GetImExHead = "SI"
            Else
                GetImExHead = "SE"
            End If
        End If
    End Function
    Public Function GetUseCount(ByVal G_objService As CalvoBex.SysServer, ByVal strCustomerNo As String) As String
        Dim dTotalAmount As Double
        Dim rs As ADODB.Recordset
        Dim strSql As String
        Dim rs_TMS As ADODB.Recordset
        Dim strSql_TMS As String
        ' System value 10035 picks the branch, and 0 and 1 run the same sum over SvcOrderFee. For
        ' any other value neither branch assigns GetUseCount, so the function returns Nothing.
        dTotalAmount = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(10035))
        '财务
        If dTotalAmount = 0 Then
            strSql = "Select Sum(FeeAmount-FeeOverAmount) From SvcOrderFee Where SvcOrderFee.CreditDebitType=1 And SvcOrderFee.FeeOverFlag!=1 And (SvcOrderFee.FeeObjectNo='" & Replace(strCustomerNo, "'", "''") & "')"
            rs = G_objService.DB_ExecSelectSQL(strSql, False)
            If Not rs.EOF Then
                ' SUM without GROUP BY returns one row even when nothing matches, with a NULL
                ' value, so the Else branch runs only if the query returns no row at all.
                GetUseCount = G_objService.SB_MyVal(rs.Fields(0).Value)
            Else
                GetUseCount = "0"
            End If
        ElseIf dTotalAmount = 1 Then
            '陆运
            strSql_TMS = "Select Sum(FeeAmount-FeeOverAmount) From SvcOrderFee Where SvcOrderFee.CreditDebitType=1 And SvcOrderFee.FeeOverFlag!=1 And (SvcOrderFee.FeeObjectNo='" & Replace(strCustomerNo, "'", "''") & "')"
            rs_TMS = G_objService.DB_ExecSelectSQL(strSql_TMS, False)
            If Not rs_TMS.EOF Then
                GetUseCount = G_objService.SB_MyVal(rs_TMS.Fields(0).Value)
            Else
                GetUseCount = "0"
            End If
        End If
        Return GetUseCount
    End Function
    Public Function G_GetItem(ByVal G_objService As CalvoBex.SysServer, ByVal strRow As String, ByVal lCol As Integer, _
                              Optional ByVal strDiv As String = conCapSeperator) As String
        Dim lCount As Integer
        Dim strCol As String = ""
        '取内容
        lCount = G_objService.SB_SeperateGetCount(strRow, strDiv)
        If lCol > lCount Then
            strCol = ""
        Else
            strCol = G_objService.SB_SeperateGetItem(strRow, lCol, strDiv)
        End If
        Return strCol
    End Function
    '作用:设置ListView字段必选权限
    Public Function CheckListviewMustPrv(ByVal oListView As WelraVio.CustomControls.CtlListView)
        ' Only switches IsMustPrvQry on for the given list view.
        oListView.IsMustPrvQry = True
    End Function
    Public Function GetLoginType(ByVal G_objService As CalvoBex.SysServer, ByVal strUID As String) As Integer
        'definition
        Dim rs As ADODB.Recordset
        'execute
        rs = G_objService.DB_ExecSelectSQL("Select * from MTEmployee Where ValidFlag=1 And EmployeeNo='" & Replace(strUID, "'", "''") & "'", False)

        If Not rs.EOF Then
            ' Takes LoginType from the first matching row; 0 stands for no valid employee with
            ' that number.
            GetLoginType = G_objService.SB_MyVal(rs.Fields("LoginType").Value)
        Else
            '找不到人员
            GetLoginType = 0
        End If
    End Function

    Public Function GetDefTsExchRateNew(ByVal G_objService As CalvoBex.SysServer, ByVal lCurrType As Integer, ByVal strAttSQL As String) As Decimal
        Dim lBaseCurr As Integer
        Dim rsTmp As ADODB.Recordset
        Dim strSql As String
        Try
            ' Currency type 0 short-circuits to a rate of 1 without reading any parameter.
            If lCurrType = 0 Then Return 1
            lBaseCurr = G_objService.LG_GetParaInt(101)
            ' Login parameter 101 selects the base currency filter: 1 USD, 2 HKD, 3 EUR, 4 JPY,
            ' and anything else stays RMB. The filter is appended to the caller's strAttSQL, which
            ' must be empty or begin with " And".
            strSql = " And BaseCurrText='RMB'"
            Select Case lBaseCurr
                Case 1
                    strSql = " And BaseCurrText='USD'"
                Case 2
                    strSql = " And BaseCurrText='HKD'"
                Case 3
                    strSql = " And BaseCurrText='EUR'"
                Case 4
                    strSql = " And BaseCurrText='JPY'"
            End Select
            strAttSQL = strAttSQL & strSql
            ' Picks the newest rate by ExchDate for the target currency; 0 comes back both when no
            ' rate exists and when anything throws.
            rsTmp = G_objService.DB_ExecSelectSQL("Select Top 1 ExchRate From TsExchRate Where CurrTo=" & lCurrType.ToString & strAttSQL & " Order By ExchDate Desc", False)
            If Not rsTmp.EOF Then
                GetDefTsExchRateNew = G_objService.SB_MyVal(rsTmp.Fields("ExchRate").Value)
            Else
                GetDefTsExchRateNew = 0
            End If
        Catch ex As Exception
            GetDefTsExchRateNew = 0
        End Try
    End Function
    Public Function HandleGetURLBase(ByVal G_objService As CalvoBex.SysServer, ByVal strURL As String) As String
        Dim strReturn As String
        strReturn = G_objService.SB_SeperateGetItem(strURL, 1, "/")
        strReturn = strReturn & "/" & G_objService.SB_SeperateGetItem(strURL, 2, "/")
        strReturn = strReturn & "/" & G_objService.SB_SeperateGetItem(strURL, 3, "/")
        strReturn = strReturn & "/" & G_objService.SB_SeperateGetItem(strURL, 4, "/")
        strReturn = strReturn & "/"
        Return strReturn
    End Function
    ''' <summary>
    ''' Adds one DataTable row per recordset row from the current position to EOF, placing field i
    ''' in column i + lBaseCol, and returns how many rows it added. oData must already have columns
    ''' covering every shifted index. With bChkCol True, date and time fields go through GetShowDate
    ''' and all other fields through SB_MyTrim.
    ''' </summary>
    Public Function MakeRsToTableAndCvtConst(ByVal G_objService As CalvoBex.SysServer, ByRef oData As DataTable, ByRef rs As ADODB.Recordset, ByVal strTotalCols As String, ByVal lBaseCol As Integer, Optional ByVal bChkCol As Boolean = False) As Integer
        Dim lRGet As Integer = 0
        Dim orow As DataRow
        Dim i As Integer
        Dim col As Integer
        Dim lsum As Double
        Dim lSumCol As Integer
        '如果收到lBaseCol，则表明使用原ListView，否则使用DataTable
        '将RecordSet转化为oData
        While rs.EOF = False
            lRGet = lRGet + 1
            orow = oData.NewRow
            For i = 0 To rs.Fields.Count - 1
                If bChkCol = False Then
                    orow(i + lBaseCol) = G_objService.SB_MyTrim(rs.Fields(i).Value)
                Else
                    '日期类型
                    Select Case rs.Fields(i).Type
                        Case ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate, ADODB.DataTypeEnum.adDBTime, ADODB.DataTypeEnum.adDBTimeStamp
                            orow(i + lBaseCol) = G_objService.GetShowDate(rs.Fields(i).Value)
                        Case Else
                            orow(i + lBaseCol) = G_objService.SB_MyTrim(rs.Fields(i).Value)
                    End Select
                End If
            Next
            oData.Rows.Add(orow)
            rs.MoveNext()
        End While

        ' A non-empty list such as "3,5" appends a SubTotal row. Column 1 holds the label, and
        ' each listed column, not shifted by lBaseCol, holds its sum over the rows added by this
        ' call; for example, new rows with 10 and 2.5 in column 3 give 12.5.
        If Len(strTotalCols) > 0 Then
            lsum = 0
            orow = oData.NewRow
            orow(1) = "SubTotal"
            For i = 1 To G_objService.SB_SeperateGetCount(strTotalCols, conCapSeperator)
                lsum = 0
                lSumCol = Convert.ToInt32(G_objService.SB_SeperateGetItem(strTotalCols, i, conCapSeperator))
                For col = 0 To lRGet - 1
                    ' Walks back from the last row lRGet times, so rows already in oData before
                    ' this call are left out of the total.
                    lsum = lsum + G_objService.SB_MyVal(oData.Rows(oData.Rows.Count - 1 - col).Item(lSumCol))
                Next
                orow(lSumCol) = lsum
            Next
            oData.Rows.Add(orow)
        End If
        Return lRGet
    End Function
End Module
