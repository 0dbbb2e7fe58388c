' Creates fee and account lines for a house bill, turns an Excel worksheet into a DataTable, and
' runs read queries over bills, fees, invoices and object master records, most of which return the
' rows as a JSON string. The shared functions take the service object as a parameter and return an
' empty string when no row matches. The instance methods use G_objService and report failure
' through strErrorMsg. SubFormatIDList rebuilds each comma-separated fee ID list before it is
' placed in an IN clause. ChkAndMakeMTObject and OperateMTObject create objects with the same
' numbering, type bit and affiliation steps that GetSQBObjList later filters on.
Imports Newtonsoft.Json

Imports CalvoBex
Imports CalvoBex.SysConst
Imports LanleTec
Imports Fennoza.AWFinMain
Imports AWTruckMain
Imports AWTruckBase
Imports CargoWeb.Commons.CommHelper
Partial Public Class SvcHBill
    Inherits LanleTec.SvcHBill

#Region "港建单对象"
    ''' <summary>
    ''' Builds and saves one fee with its account line on house bill lHBLID, with fixed branch,
    ''' department, cost center, tax, currency and rate values. A zero amount returns True without
    ''' saving. Types 1 and 3 use fee object "1477", and type 2 uses an empty fee object. If
    ''' lFeeType is anything other than 1, 2 or 3, the Select matches no case, so the fee object,
    ''' direction, account type and fee type stay as ClearData left them, and the record is still
    ''' saved.
    ''' </summary>
    Public Function MakeBRIVEVIOFeeAcc(ByVal lHBLID As Integer, lFeeType As Integer, cFeeAmount As Decimal) As Boolean
        If cFeeAmount = 0 Then
            Return True
        End If
        Dim objFee As New FinFee
        objFee.SetService(G_objService)
        objFee.ClearData()
        objFee.ObjStatus = SysObjStatusConstants.EMode_NewObj
        objFee.Obj_Fee.HBillID = lHBLID
        objFee.Obj_Acc.HBillID = lHBLID
        objFee.Obj_Acc.CostBranchNo = "UTC"
        objFee.Obj_Acc.DepartmentNo = "UTC"
        objFee.Obj_Acc.InnerFeeType = 0
        objFee.Obj_Acc.Unit = 1
        objFee.Obj_Acc.TaxRateType = 1000
        objFee.Obj_Acc.Costcenter = "057"
        objFee.Obj_Acc.ExternalAuthority = 1
        objFee.Obj_Acc.CurrencyType = 0
        objFee.Obj_Acc.ExchangeRate = 1
        objFee.Obj_Acc.MakingDate = Now
        objFee.Obj_Acc.MakingPersonNo = G_objService.LG_GetParaStr(EPara.Employee_ID)
        objFee.Obj_Fee.LatestDate = Now
        objFee.Obj_Fee.LatestPersonNo = G_objService.LG_GetParaStr(EPara.Employee_ID)
        objFee.Obj_Acc.LatestDate = Now
        objFee.Obj_Acc.LatestPersonNo = G_objService.LG_GetParaStr(EPara.Employee_ID)
        objFee.Obj_Acc.UnitPrice = cFeeAmount
        objFee.Obj_Acc.TotalFeeAmount = cFeeAmount
        ' Fee and account always get the same CreditDebitType and AccountType. Type 3 differs from
        ' type 1 only in direction 0 and fee type "037".
        Select Case lFeeType
            Case 1
                objFee.Obj_Acc.FeeObjectNo = "1477"
                objFee.Obj_Acc.CreditDebitType = 1
                objFee.Obj_Fee.CreditDebitType = 1
                objFee.Obj_Acc.AccountType = 0
                objFee.Obj_Fee.AccountType = 0
                objFee.Obj_Acc.FeeTypeNo = "342"
            Case 2
                objFee.Obj_Acc.FeeObjectNo = ""
                objFee.Obj_Acc.CreditDebitType = 1
                objFee.Obj_Fee.CreditDebitType = 1
                objFee.Obj_Acc.AccountType = 0
                objFee.Obj_Fee.AccountType = 0
                objFee.Obj_Acc.FeeTypeNo = "037"
            Case 3
                objFee.Obj_Acc.FeeObjectNo = "1477"
                objFee.Obj_Acc.CreditDebitType = 0
                objFee.Obj_Fee.CreditDebitType = 0
                objFee.Obj_Acc.AccountType = 0
                objFee.Obj_Fee.AccountType = 0
                objFee.Obj_Acc.FeeTypeNo = "037"
        End Select
        ' On a failed save, the fee object's message is written to the debug log under
        ' "DSVMKFeeErro" and copied to strErrorMsg before the method returns False.
        If Not objFee.SaveToDB Then
            G_objService.Sys_WriteDebug("DSVMKFeeErro", objFee.ErrorMessage)
            strErrorMsg = objFee.ErrorMessage
            Return False
        End If
        Return True
    End Function
#End Region
#Region "普通导入"
    ''' <summary>
    ''' Row startRows supplies the column names and each later row becomes one DataRow. Headers and
    ''' cell values are both upper-cased. The last row, endRows, is skipped unless isNeedEndRow is
    ''' True. For example, startRows 1 and endRows 5 without isNeedEndRow reads sheet row 1 as
    ''' headers and rows 2, 3 and 4 as data.
    ''' </summary>
    Private Function SubWorksheetToTable(worksheet As OfficeOpenXml.ExcelWorksheet, startRows As Integer, endRows As Integer, Optional isNeedEndRow As Boolean = False) As DataTable
        Dim otherrows = 1
        If isNeedEndRow Then otherrows = 0
        Dim table As New DataTable
        Dim tr As DataRow
        tr = Nothing
        ' Each data row stores its sheet row number in "ID". That column is created when the first
        ' data row is added, so it comes after every header column and does not shift the cell
        ' positions.
        For m As Integer = startRows To endRows - otherrows
            If m > startRows Then
                tr = table.Rows.Add()
                If table.Columns.Contains("ID") Then
                    tr("ID") = m
                Else
                    table.Columns.Add("ID")
                    tr("ID") = m
                End If
            End If
            For n As Integer = worksheet.Dimension.Start.Column To worksheet.Dimension.End.Column
                If m = startRows Then
                    table.Columns.Add(GetString(worksheet.GetValue(m, n)).ToUpper)
                Else
                    ' Sheet column n is written to table column index n-1. This matches the header
                    ' columns only when the sheet's used range starts at column 1. A repeated
                    ' header name makes Columns.Add throw a DuplicateNameException.
                    tr(n - 1) = GetString(worksheet.GetValue(m, n)).ToUpper
                End If
            Next
        Next
        Return table
    End Function

    ''' <summary>
    ''' Reads the column map for table strMyCap and keeps only rows with a non-empty OfferField. The
    ''' first column is OfferColNameE for English and OfferColNameC for Chinese or any other
    ''' language, so callers reading it by name must handle both names.
    ''' </summary>
    Private Function SubGetColData(strMyCap As String) As DataTable
        Dim strSQL As String = ""
        Select Case G_objService.LG_GetParaInt(EPara.LanguageType)
            Case ELanguageType.Name_CH
                strSQL = "select OfferColNameC,OfferFieldTable,OfferField from OfferColMap where OfferTableName  ='" & G_objService.SB_FormatSQLString(strMyCap) & "'  and OfferField<>''"
            Case ELanguageType.Name_EN
                strSQL = "select OfferColNameE,OfferFieldTable,OfferField from OfferColMap where OfferTableName  ='" & G_objService.SB_FormatSQLString(strMyCap) & "'  and OfferField<>''"
            Case Else
                strSQL = "select OfferColNameC,OfferFieldTable,OfferField from OfferColMap where OfferTableName  ='" & G_objService.SB_FormatSQLString(strMyCap) & "'  and OfferField<>''"
        End Select
        Return G_objService.DB_ExecSelectSQLTable(strSQL, False)
    End Function

    ''' <summary>
    ''' Returns the ConstValue of the first SysConst row in group lMyConst whose Language0 text
    ''' equals strMyCode, or -1 when no row matches. The value passes through GetDecimal and then
    ''' CInt, which rounds half to even, so 2.5 gives 2.
    ''' </summary>
    Private Function SubGetConst(ByVal strMyCode As String, ByVal lMyConst As Integer) As Integer
        Dim strSQL As String = ""
        strSQL = "select ConstValue from SysConst where ConvertIdx =" & lMyConst & " and Language0 ='" & G_objService.SB_FormatSQLString(strMyCode) & "'"
        Dim objTable As New DataTable
        objTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If objTable.Rows.Count > 0 Then
            Return CInt(GetDecimal(objTable.Rows(0)("ConstValue")))
        Else
            Return -1
        End If
    End Function
#End Region
#Region "根据报关单ID获取PDFURL"
    ''' <summary>
    ''' Serializes the invoice header's PDFURL when it is set. Otherwise it serializes the non-empty
    ''' PDFURL values of the invoice's detail rows, and it returns an empty string when neither has
    ''' one. strAttSQL is appended unchanged to both queries, so it must be a condition fragment
    ''' that starts with a connector and is valid against both joins.
    ''' </summary>
    Public Shared Function GetPDFURL(ByVal G_objService As SysServer, lInvoID As Integer, strAttSQL As String) As String
        Dim dtResult As New DataTable
        Dim strSQL As String = "select PDFURL from SvcInvoice where InvoiceID=" & lInvoID
        strSQL += " And SvcInvoice.PDFURL<>''"
        strSQL += strAttSQL
        dtResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Dim strJson As String = String.Empty
        If dtResult.Rows.Count > 0 Then
            strJson = JsonConvert.SerializeObject(dtResult)
            Return strJson
        Else
            strSQL = " select SvcInvoiceDtl.PDFURL from SvcInvoiceDtl"
            strSQL += " inner join SvcInvoice on SvcInvoice.InvoiceID=SvcInvoiceDtl.InvoiceID"
            strSQL += " And SvcInvoiceDtl.PDFURL<>''"
            strSQL += "and SvcInvoice.InvoiceID =" & lInvoID
            strSQL += strAttSQL
            dtResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If dtResult.Rows.Count > 0 Then
                strJson = JsonConvert.SerializeObject(dtResult)
                Return strJson
            End If
        End If
        Return ""
    End Function
#End Region
#Region "DSV对象列表"
    ''' <summary>
    ''' Parses each comma-separated item as a Long using the invariant culture and joins the numbers
    ''' again, so only plain integers reach the SQL text. Blank items are dropped. For example, "
    ''' 12, ,007" gives "12,7". One unparseable item, such as in "12,a", makes the whole result
    ''' "NULL". Nothing or an all-blank input also gives "NULL", and IN (NULL) matches no row.
    ''' </summary>
    Private Shared Function SubFormatIDList(ByVal strIDs As String) As String
        Dim lstIDs As New System.Collections.Generic.List(Of String)
        If strIDs IsNot Nothing Then
            For Each strItem As String In strIDs.Split(","c)
                Dim strTrim As String = strItem.Trim()
                If strTrim.Length = 0 Then Continue For
                Dim lID As Long
                If Not Long.TryParse(strTrim, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, lID) Then
                    Return "NULL"
                End If
                lstIDs.Add(lID.ToString(System.Globalization.CultureInfo.InvariantCulture))
            Next
        End If
        If lstIDs.Count = 0 Then Return "NULL"
        Return String.Join(",", lstIDs)
    End Function

    ''' <summary>
    ''' Returns one row per selected fee, without grouping, holding the fee object's master details.
    ''' The left join keeps fees whose object has no valid MTObject row, with empty detail columns.
    ''' The inner join drops fees whose account has no house bill. When lBrivevioType is not 0,
    ''' Channel is the constant 1 instead of the stored column.
    ''' </summary>
    Public Shared Function GetFeeOBJList(ByVal G_objService As SysServer, strFeeIDs As String, lBrivevioType As Integer) As String
        Dim dtResult As New DataTable
        Dim strSQL As String = "select ObjectNo,ObjectNameC,RemberCode,TaxCode,EMail3,RMBBankName,RMBBankCode  "
        If lBrivevioType = 0 Then
            strSQL += ",Channel"
        Else
            strSQL += ",1 Channel"
        End If
        strSQL += " from SvcOrderFee "
        strSQL += " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID"
        strSQL += " and SvcOrderFee.OrderFeeID in(" & SubFormatIDList(strFeeIDs) & ")"
        strSQL += " inner join SvcHBill on SvcHBill.HBillID =SvcAccount.HBillID "
        strSQL += " left join MTObject on SvcAccount.FeeObjectNo=MTObject.ObjectNo and MTObject.ValidFlag =1 "
        dtResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Dim strJson As String = String.Empty
        If dtResult.Rows.Count > 0 Then
            strJson = JsonConvert.SerializeObject(dtResult)
            Return strJson
        End If
        Return strJson
    End Function
#End Region
#Region "DSV搬移单列表"
    ''' <summary>
    ''' Lists house bills with AirSeaType 6, ImExType 6 and DeleteFlag 0, one row per bill, with
    ''' dates formatted by SQL Server style 111 as yyyy/mm/dd. The result is always serialized, so
    ''' an empty result gives "[]" rather than an empty string.
    ''' </summary>
    Public Shared Function GetHdbbList(ByVal G_objService As SysServer, strSQLattr As String) As String
        Dim dtResult As New DataTable
        Dim strSQL As String = ""
        strSQL = "SELECT SVCHBILL.HBILLID,CONVERT(varchar(100),JOBOperDate,111) JOBOperDate" 'JOB作业日期
        strSQL += " ,CONVERT(varchar(100),ReturnDate,111) ReturnDate" '回柜日期
        strSQL += " ,SVCHBILL.BLCODE,SVCHBILL.CARRIERNAME,SVCHBILL.CUSBLCODE" 'DSV单号
        strSQL += " ,(case when SvcHBill.FCLFlag =0 then 'FCL' else 'LCL' end)  FCLType"
        strSQL += " ,JOBOPERATOR.EMPLOYEENAMEC,SVCHBILL.CONSOLID,SVCHBILL.FULLNAMESHIPPERNAME,SVCHBILL.CUSTOMERNAME,SVCORDERPORT.LOADINGPORTNAME,SVCORDERPORT.DELIVERYPORTNAME"
        strSQL += " ,CONVERT(varchar(100),ETDDate,111) ETDDate" 'ETD
        strSQL += " ,CONVERT(varchar(100),ETADate,111) ETADate" 'ETA日期
        strSQL += " ,CONVERT(varchar(100),ATADate,111) ATADate"
        strSQL += " ,SVCHBILL.MBLCODE,SVCHBILL.VESSLENAME,SVCHBILL.VOYAGE"        'MBL, 船名航次
        strSQL += " ,(select Language0  from sysconst Where ListIdx =7000014 and ConstValue=SVCHBILL.TRADEMODETYPE) TRADEMODETYPE"
        strSQL += " ,SVCHBILL.PREQTY,SVCORDERQUANTITY.PACKAGE,SVCHBILL.PREWT,'KG' UW,SVCHBILL.PREVOL,'M3'UVW,JOBOPERATOR.EMPLOYEENAMEC"
        strSQL += " ,(case when SVCHBILL.CARGOTYPE=1 then 'Y' else ''end) CARGOTYPE"
        strSQL += " ,JobOperator.Team"
        strSQL += " ,CONVERT(varchar(100),SVCHBILL.MAKINGDATE,111) MAKINGDATE"
        strSQL += " ,[DBO].[FUN_DSVHDFEE](SVCHBILL.HBILLID) as HDFEE,ISNULL(SUM(CASE WHEN  FEETYPENO!='037' AND FEETYPENO!='342' AND FEETYPENO!='026' AND CREDITDEBITTYPE =1  THEN TOTALFEEAMOUNT ELSE 0 END),0) AS FEEAGENCY,SVCHBILL.HBILLNOTE"
        strSQL += " ,CONVERT(varchar(100),ChangeDocDate,111) ChangeDocDate,MAKINGPERSONNO.EMPLOYEENAMEC,ISNULL(SUM(CASE WHEN  FEETYPENO='026' AND CREDITDEBITTYPE =1  THEN TOTALFEEAMOUNT ELSE 0 END),0) as KDFEE,ISNULL(SUM(CASE WHEN  FEETYPENO='342' AND CREDITDEBITTYPE =1 THEN TOTALFEEAMOUNT ELSE 0 END),0) AS FEESINGLESERVICE,SHIPPERNO.OBJECTNAMEC "
        ' "*=" is the old outer-join form, so bills without a matching maker, job operator,
        ' carrier or shipper still appear. The plain equality joins to port, quantity, account and
        ' order customer drop bills that have no such row. In particular, a bill needs at least
        ' one SvcAccount line to be listed at all.
        strSQL += " FROM SVCHBILL,MTEMPLOYEE AS MAKINGPERSONNO,MTDSVEMPLOYEE AS JOBOPERATOR,MTOBJECT AS CARRIERNO,SVCORDERPORT,MTOBJECT AS SHIPPERNO,SVCORDERQUANTITY,SVCACCOUNT,SvcOrderCustomer WHERE  SVCHBILL.MAKINGPERSONNO *= MAKINGPERSONNO.EMPLOYEENO"
        strSQL += " AND SVCHBILL.JOBOPERATOR *= JOBOPERATOR.REMBERCODE"
        strSQL += " And SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID "
        strSQL += " AND SVCHBILL.CARRIERNO*= CARRIERNO.OBJECTNO"
        strSQL += " AND SVCHBILL.SHIPPERNO *= SHIPPERNO.OBJECTNO"
        strSQL += " AND SVCHBILL.HBILLID > 0 AND SVCHBILL.AIRSEATYPE = 6 AND SVCHBILL.IMEXTYPE = 6 AND SVCHBILL.DELETEFLAG = 0"
        strSQL += " AND SVCHBILL.ORDERPORTID =SVCORDERPORT.ORDERPORTID"
        strSQL += " AND SVCHBILL.ORDERQUANTITYID=SVCORDERQUANTITY.ORDERQUANTITYID"
        ' strSQLattr is inserted between the WHERE conditions and GROUP BY, so it must be a
        ' condition fragment that begins with AND.
        strSQL += " AND SVCHBILL.HBILLID= SVCACCOUNT.HBILLID  " & strSQLattr
        strSQL += " GROUP BY JobOperator.Team,SVCHBILL.HBILLID,SVCHBILL.JOBOPERDATE,SVCHBILL.RETURNDATE,SVCHBILL.BLCODE,SVCHBILL.CARRIERNAME,SVCHBILL.CUSBLCODE,SVCHBILL.FCLFLAG,JOBOPERATOR.EMPLOYEENAMEC,SVCHBILL.CONSOLID,SVCHBILL.FULLNAMESHIPPERNAME,SVCHBILL.CUSTOMERNAME,SVCORDERPORT.LOADINGPORTNAME,SVCORDERPORT.DELIVERYPORTNAME,SVCHBILL.ETDDATE,SVCHBILL.ETADATE,SVCHBILL.ATADATE,SVCHBILL.MBLCODE,SVCHBILL.VESSLENAME,SVCHBILL.VOYAGE,SVCHBILL.TRADEMODETYPE,SVCHBILL.PREQTY,SVCORDERQUANTITY.PACKAGE,SVCHBILL.PREWT,SVCHBILL.PREVOL,JOBOPERATOR.EMPLOYEENAMEC,SVCHBILL.CARGOTYPE,SVCHBILL.MAKINGDATE,SVCHBILL.WMCOUNT,SVCHBILL.CHANGEDOCDATE,SVCHBILL.HBILLNOTE,SHIPPERNO.OBJECTNAMEC,MAKINGPERSONNO.EMPLOYEENAMEC ORDER BY SVCHBILL.HBILLID"
        dtResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Dim strJson As String = String.Empty
        strJson = JsonConvert.SerializeObject(dtResult)
        Return strJson
    End Function
#End Region
#Region "申请抬头基本信息"
    ''' <summary>
    ''' Lists valid objects that either are the customer of the register row whose MTDSVRegistID
    ''' equals strEmployeeNo or are affiliated to that customer. Register rows with an empty
    ''' CustomerNo match nothing. Only objects with bit 28 set in ObjTypeIdx are returned, and
    ''' Channel is always 2. strQ must not be Nothing; an empty strQ means no text filter.
    ''' </summary>
    Public Shared Function GetSQBObjList(ByVal G_objService As SysServer, ByVal strEmployeeNo As String, strQ As String) As String
        Dim dtResult As New DataTable
        '通过报关单抬头对象
        Dim strSQL As String = "select ObjectNo,ObjectNameC,MTObject.RemberCode,TaxCode,EMail3,RMBBankName,RMBBankCode,2 Channel " '默认2
        strSQL += " from MTObject "
        strSQL += " inner join MTDSVRegist on (MTObject.AffiliatedNo =MTDSVRegist.CustomerNo or MTObject.ObjectNo=MTDSVRegist.CustomerNo) "
        strSQL += " And MTDSVRegist.CustomerNo<>'' And  MTDSVRegist.MTDSVRegistID='" & G_objService.SB_FormatSQLString(strEmployeeNo) & "' "
        strSQL += " And (ObjTypeIdx & Power(2,28))!=0  and MTObject.ValidFlag =1  "
        If strQ.Length > 0 Then
            Dim strSafeQ As String = G_objService.SB_FormatSQLString(strQ)
            ' The search text is escaped once and matched as a substring of the object number,
            ' both names and RemberCode.
            strSQL += " And (ObjectNo like '%" & strSafeQ & "%' OR ObjectNameC like '%" & strSafeQ & "%' OR MTObject.RemberCode like '%" & strSafeQ & "%' OR ObjectNameE like '%" & strSafeQ & "%' )"
        End If
        dtResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Dim strJson As String = String.Empty
        If dtResult.Rows.Count > 0 Then
            strJson = JsonConvert.SerializeObject(dtResult)
        End If
        Return strJson
    End Function

    ''' <summary>
    ''' Combines two sources of objects for one register ID. The first is objects billed as fee type
    ''' 037 with direction 1 on bills whose ReservationPersonNo equals strRegistID. The second is
    ''' objects linked to that register's customer. UNION removes duplicates, so an object found
    ''' both ways appears once. Unlike GetSQBObjList, there is no ObjTypeIdx bit filter and no
    ''' Channel column.
    ''' </summary>
    Public Shared Function GetSQBOBJListNew(ByVal G_objService As SysServer, ByVal strRegistID As String, strQ As String) As String
        Dim dtResult As New DataTable
        '通过DSV单ID收获人&抬头对象
        Dim strSQL As String = ""
        Dim strSafeRegistID As String = G_objService.SB_FormatSQLString(strRegistID)

        strSQL = "select ObjectNo,ObjectNameC,MTObject.RemberCode,TaxCode,EMail3,RMBBankName,RMBBankCode  from SvcHBill"
        strSQL += " inner join  SvcAccount on SvcHBill.HBillID =SvcAccount.HBillID "
        strSQL += " and  ReservationPersonNo='" & strSafeRegistID & "'  "
        strSQL += " and FeeTypeNo='037' and CreditDebitType=1 "
        strSQL += " inner join MTObject on SvcAccount.FeeObjectNo =MTObject.ObjectNo and MTObject.ValidFlag=1"
        If strQ.Length > 0 Then
            Dim strSafeQ As String = G_objService.SB_FormatSQLString(strQ)
            strSQL += " And (ObjectNo like '%" & strSafeQ & "%' OR ObjectNameC like '%" & strSafeQ & "%' OR MTObject.RemberCode like '%" & strSafeQ & "%' OR ObjectNameE like '%" & strSafeQ & "%' )"
        End If
        ' Each half of the UNION is filtered on its own, which is why the same strQ condition is
        ' appended twice.
        strSQL += " union "
        '通过关单抬头对象
        strSQL += " select ObjectNo,ObjectNameC,MTObject.RemberCode,TaxCode,EMail3,RMBBankName,RMBBankCode from MTObject "
        strSQL += " inner join MTDSVRegist on (MTObject.AffiliatedNo =MTDSVRegist.CustomerNo or MTObject.ObjectNo=MTDSVRegist.CustomerNo) "
        strSQL += " And MTDSVRegist.CustomerNo<>'' And  MTDSVRegist.MTDSVRegistID='" & strSafeRegistID & "' "
        strSQL += " and MTObject.ValidFlag =1"
        If strQ.Length > 0 Then
            Dim strSafeQ As String = G_objService.SB_FormatSQLString(strQ)
            strSQL += " And (ObjectNo like '%" & strSafeQ & "%' OR ObjectNameC like '%" & strSafeQ & "%' OR MTObject.RemberCode like '%" & strSafeQ & "%' OR ObjectNameE like '%" & strSafeQ & "%' )"
        End If
        dtResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Dim strJson As String = String.Empty
        If dtResult.Rows.Count > 0 Then
            strJson = JsonConvert.SerializeObject(dtResult)
        End If
        Return strJson
    End Function
    '获取艘数收获人
    Public Shared Function GetSHRName(ByVal G_objService As SysServer, ByVal strEmployeeNo As String, strQ As String) As String
        Dim dtResult As New DataTable
        Dim strSQL As String = ""
        ' Returns the distinct customer names on AirSeaType 6 and ImExType 6 bills reserved by
        ' strEmployeeNo. GROUP BY collapses repeats. strQ, when non-empty, is matched as a
        ' substring.
        strSQL = "select CustomerName from svchbill "
        strSQL += " where AirSeaType=6 and ImExType =6 "
        strSQL += " and ReservationPersonNo='" & G_objService.SB_FormatSQLString(strEmployeeNo) & "'"
        If strQ.Length > 0 Then
            strSQL += " and CustomerName like '%" & G_objService.SB_FormatSQLString(strQ) & "%'"
        End If
        strSQL += " Group by CustomerName "
        dtResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Dim strJson As String = String.Empty
        If dtResult.Rows.Count > 0 Then
            strJson = JsonConvert.SerializeObject(dtResult)
        End If
        Return strJson
    End Function
    '获取发货人
    Public Shared Function GetShipperNo(ByVal G_objService As SysServer, ByVal strEmployeeNo As String, strQ As String) As String
        Dim dtResult As New DataTable
        Dim strSQL As String = ""
        ' Returns the distinct shipper names on every bill reserved by strEmployeeNo, with no
        ' AirSeaType filter. Because of the left join, bills whose ShipperNo has no MTObject row
        ' add one NULL name. That NULL row disappears when strQ is given, because LIKE never
        ' matches NULL.
        strSQL = "select MTObject.ObjectNameC  "
        strSQL += " from SvcHBill left join MTObject on SvcHBill.ShipperNo=MTObject.ObjectNo "
        strSQL += " where SvcHBill.ReservationPersonNo='" & G_objService.SB_FormatSQLString(strEmployeeNo) & "'"
        If strQ.Length > 0 Then
            strSQL += " and MTObject.ObjectNameC like '%" & G_objService.SB_FormatSQLString(strQ) & "%'"
        End If
        strSQL += " Group by MTObject.ObjectNameC "
        dtResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Dim strJson As String = String.Empty
        If dtResult.Rows.Count > 0 Then
            strJson = JsonConvert.SerializeObject(dtResult)
        End If
        Return strJson
    End Function
#End Region
#Region "判断费用选择是否符合毛利开票"
    ''' <summary>
    ''' Returns True only when the selected fees collapse to exactly one group of object details and
    ''' currency, with Channel added to the group when lBrivevioType is 0. For example, three fees
    ''' to the same object in currency 0 give one group and True. If one of them is in currency 1,
    ''' there are two groups and the result is False. An empty or invalid ID list yields no rows and
    ''' also returns False.
    ''' </summary>
    Public Function ChkFeeInfo(strFeeIDs As String, lBrivevioType As Integer) As Boolean
        Dim dtResult As New DataTable
        Dim strSQL As String = " select ObjectNo,ObjectNameC,RemberCode,TaxCode,EMail3,RMBBankName,RMBBankCode,SvcAccount.CurrencyType "
        If lBrivevioType = 0 Then
            strSQL += ",Channel"
        Else
            strSQL += ",1 Channel"
        End If
        strSQL += " from SvcOrderFee "
        strSQL += " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID "
        strSQL += " and SvcOrderFee.OrderFeeID in(" & SubFormatIDList(strFeeIDs) & ")"
        strSQL += " left join MTObject on SvcAccount.FeeObjectNo=MTObject.ObjectNo and MTObject.ValidFlag =1 "
        strSQL += " inner join SvcHBill on SvcHBill.HBillID =SvcAccount.HBillID "
        strSQL += " group by ObjectNo,ObjectNameC,RemberCode,TaxCode,EMail3,RMBBankName,RMBBankCode,SvcAccount.CurrencyType "
        If lBrivevioType = 0 Then
            strSQL += ",Channel"
        End If
        dtResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Dim strJson As String = String.Empty
        If dtResult.Rows.Count = 1 Then
            Return True
        End If
        Return False
    End Function
    '判断是否创建对象
    Public Function ChkAndMakeMTObject(strName As String, strTaxCode As String, strTaxAddress As String, strBankCode As String, strBankname As String) As String
        Dim strRetOBJ As String = ""
        ' A valid object with the same trimmed Chinese name is reused, and only the first match's
        ' number is returned. A new object is created only when none exists.
        Dim strSQL As String = "select ObjectNo from MTObject where ObjectNameC ='" & G_objService.SB_FormatSQLString(LTrim(RTrim(strName))) & "' and MTObject.ValidFlag =1 "
        Dim objTable As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not objTable Is Nothing Then
            If objTable.Rows.Count > 0 Then
                Dim mRow As DataRow = objTable.Rows(0)
                strRetOBJ = G_objService.SB_MyTrim(mRow("ObjectNo"))
                Return strRetOBJ
            End If
        End If
        Dim objOBJ As New MTObject
        objOBJ.SetService(G_objService)
        objOBJ.ObjStatus = SysObjStatusConstants.EMode_NewObj
        ' New objects get the next number from SB_GetNextIndex and a RemberCode of "BRIVEVIO" plus
        ' that number. ObjTypeIdx is set to 2^28, which is 268435456, as the only type bit; this
        ' is the bit GetSQBObjList filters on. CInt is needed because ^ yields a Double.
        objOBJ.ObjectNo = G_objService.SB_GetNextIndex("MTObject", "ObjectNo", "", "0001")
        objOBJ.ObjectNameC = strName
        objOBJ.ValidFlag = 1
        objOBJ.RemberCode = "BRIVEVIO" & objOBJ.ObjectNo
        objOBJ.ObjTypeIdx = CInt(2 ^ 28)
        objOBJ.TaxCode = strTaxCode
        objOBJ.EMail3 = strTaxAddress
        objOBJ.RMBBankCode = strBankCode
        objOBJ.RMBBankName = strBankname
        ' The new object is affiliated to the customer on the current user's register row, which
        ' lets GetSQBObjList find it through AffiliatedNo. With no register row, AffiliatedNo
        ' stays unset.
        strSQL = "select CustomerNo from MTDSVRegist where MTDSVRegistID='" & G_objService.LG_GetParaStr(EPara.Employee_ID) & "'"
        objTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If Not objTable Is Nothing Then
            If objTable.Rows.Count > 0 Then
                objOBJ.AffiliatedNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("CustomerNo"))
            End If
        End If
        ' A failed save returns an empty string and sets no error message, so callers must treat
        ' an empty result as failure.
        If objOBJ.SaveToDB Then
            strRetOBJ = objOBJ.ObjectNo
        End If
        Return strRetOBJ
    End Function

    ''' <summary>
    ''' A non-empty strObjNo loads and edits that object. An empty strObjNo creates a new one, but
    ''' fails with a message if a valid object already has the trimmed name, whereas
    ''' ChkAndMakeMTObject would reuse it. On success, strNO receives the object number.
    ''' </summary>
    Public Function OperateMTObject(strObjNo As String, strName As String, strTaxCode As String, strTaxAddress As String, strBankCode As String, strBankname As String, Optional ByRef strNO As String = "") As Boolean
        Dim objOBJ As New MTObject
        objOBJ.SetService(G_objService)
        If strObjNo.Length > 0 Then
            If Not objOBJ.LoadFromDB(strObjNo) Then
                strErrorMsg = "加载信息失败"
                Return False
            End If
        Else '新建
            Dim strSQL As String = ""
            strSQL = "select ObjectNo from MTObject where ObjectNameC ='" & G_objService.SB_FormatSQLString(LTrim(RTrim(strName))) & "' and MTObject.ValidFlag =1 "
            Dim objTable As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If Not objTable Is Nothing Then
                If objTable.Rows.Count > 0 Then
                    strErrorMsg = "该对象名称已存在"
                    Return False
                End If
            End If
            objOBJ.ObjStatus = SysObjStatusConstants.EMode_NewObj
            objOBJ.ObjectNo = G_objService.SB_GetNextIndex("MTObject", "ObjectNo", "", "0001")
            objOBJ.ObjectNameC = strName
            objOBJ.ValidFlag = 1
            objOBJ.RemberCode = "BRIVEVIO" & objOBJ.ObjectNo
            objOBJ.ObjTypeIdx = CInt(2 ^ 28)
            strSQL = "select CustomerNo from MTDSVRegist where MTDSVRegistID='" & G_objService.LG_GetParaStr(EPara.Employee_ID) & "'"
            objTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If Not objTable Is Nothing Then
                If objTable.Rows.Count > 0 Then
                    objOBJ.AffiliatedNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("CustomerNo"))
                End If
            End If
        End If
        ' These four fields are written in both the edit and the create paths, and EMail3 holds
        ' the tax address. The name is set only when creating, so editing never renames an object.
        objOBJ.TaxCode = strTaxCode
        objOBJ.EMail3 = strTaxAddress
        objOBJ.RMBBankCode = strBankCode
        objOBJ.RMBBankName = strBankname
        If Not objOBJ.SaveToDB Then
            strErrorMsg = objOBJ.ErrorMessage
            Return False
        End If
        strNO = objOBJ.ObjectNo
        Return True
    End Function

    Public Shared Function GetObjInfo(ByVal G_objService As CalvoBex.SysServer, strNameC As String) As String
        Dim dtResult As New DataTable
        ' Matches the trimmed name exactly against valid objects only. The query does not limit
        ' the result, so several rows come back when more than one valid object has that name.
        Dim strSQL As String = "select ObjectNo,TaxCode,EMail3,RMBBankName,RMBBankCode,ObjectNameC from MTObject where ObjectNameC ='" & G_objService.SB_FormatSQLString(LTrim(RTrim(strNameC))) & "' and MTObject.ValidFlag =1 "
        dtResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Dim strJson As String = String.Empty
        If dtResult.Rows.Count > 0 Then
            strJson = JsonConvert.SerializeObject(dtResult)
            Return strJson
        End If
        Return strJson
    End Function


#End Region


End Class
