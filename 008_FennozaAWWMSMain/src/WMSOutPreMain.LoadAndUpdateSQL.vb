' Loads one row of the WMSOutPreMain table into this class's member fields and builds an UPDATE
' statement that writes those same fields back. LoadDataFromDB fills the fields from the row whose
' OutPreMainID matches the given key, and GetUpdateSQL reads them to produce the SQL text, keyed
' by lOutPreMainID. Column values are converted on the way in through G_objService helpers:
' SB_MyVal for numbers, SB_MyTrim for text and DB_MyDate for dates. Text values on the way out
' pass through SB_FormatSQLString before being quoted. The two methods list the same columns in
' the same order, so a new column has to be added to both to round-trip.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

Partial Public Class WMSOutPreMain
    Inherits SysBaseCargo
    '外来车辆预报主档

    '从数据库中获取相关数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Any runtime error jumps to the handler at the end of the function, which records the
        ' message, closes the recordset if it is still open and returns False.
        On Error GoTo err_LoadDataFromDB
        Dim iRecordset As ADODB.Recordset

        ' lKey is an Integer, so only a number is ever concatenated into the query; for example,
        ' lKey 42 gives "Select * From WMSOutPreMain Where OutPreMainID = 42".
        iRecordset = G_objService.DB_ExecSelectSQL("Select * From WMSOutPreMain Where OutPreMainID = " & lKey, False)
        With iRecordset
            ' EOF right after the query means no row has this key; the function then returns False
            ' and leaves every member field as it was.
            If .EOF Then
                LoadDataFromDB = False
            Else
                ' The result is set to True before any field is copied, so if a conversion below
                ' raises, the handler turns it back to False, but the fields already assigned keep
                ' their new values.
                LoadDataFromDB = True

                ' Only the first row of the recordset is read. Each numeric column goes through
                ' SB_MyVal, each text column through SB_MyTrim and each date column through
                ' DB_MyDate, matching the prefix of the member it fills.
                lOrderBillID = G_objService.SB_MyVal(.Fields("OrderBillID").Value)
                lHBillID = G_objService.SB_MyVal(.Fields("HBillID").Value)
                lOutPreMainType = G_objService.SB_MyVal(.Fields("OutPreMainType").Value)
                strOutPreMainCode = G_objService.SB_MyTrim(.Fields("OutPreMainCode").Value)
                ' Date columns are read through DB_MyDate, and GetUpdateSQL writes these same
                ' members back with Format, so the two sides have to stay in step for each date
                ' field.
                dtOutPreMainDate = G_objService.DB_MyDate(.Fields("OutPreMainDate").Value)
                strOutPreMainTime = G_objService.SB_MyTrim(.Fields("OutPreMainTime").Value)
                cOutPreMainQuantity = G_objService.SB_MyVal(.Fields("OutPreMainQuantity").Value)
                lOutPreMainStatus = G_objService.SB_MyVal(.Fields("OutPreMainStatus").Value)
                strOutPreMainNote = G_objService.SB_MyTrim(.Fields("OutPreMainNote").Value)
                strOutPrePersonNo = G_objService.SB_MyTrim(.Fields("OutPrePersonNo").Value)
                strDepartmentNo = G_objService.SB_MyTrim(.Fields("DepartmentNo").Value)
                lPreCommitFlag = G_objService.SB_MyVal(.Fields("PreCommitFlag").Value)
                dtPreCommitDate = G_objService.DB_MyDate(.Fields("PreCommitDate").Value)
                strPreCommitPersonNo = G_objService.SB_MyTrim(.Fields("PreCommitPersonNo").Value)
                lPreConfirmFlag = G_objService.SB_MyVal(.Fields("PreConfirmFlag").Value)
                dtPreConfirmDate = G_objService.DB_MyDate(.Fields("PreConfirmDate").Value)
                strPreConfirmPersonNo = G_objService.SB_MyTrim(.Fields("PreConfirmPersonNo").Value)
                strWareHouseNo = G_objService.SB_MyTrim(.Fields("WareHouseNo").Value)
                strPreBuyerNo = G_objService.SB_MyTrim(.Fields("PreBuyerNo").Value)
                strPreOutCustomerNo = G_objService.SB_MyTrim(.Fields("PreOutCustomerNo").Value)
                strFeeObjectNo = G_objService.SB_MyTrim(.Fields("FeeObjectNo").Value)
                lOutMainID = G_objService.SB_MyVal(.Fields("OutMainID").Value)
                strOutPreMainFlowNo = G_objService.SB_MyTrim(.Fields("OutPreMainFlowNo").Value)
                cOutPreMainPkgQty = G_objService.SB_MyVal(.Fields("OutPreMainPkgQty").Value)
                cOutPreMainWT = G_objService.SB_MyVal(.Fields("OutPreMainWT").Value)
                cOutPreMainVol = G_objService.SB_MyVal(.Fields("OutPreMainVol").Value)
                dtOrderOutDate = G_objService.DB_MyDate(.Fields("OrderOutDate").Value)
                strPreSendAddr = G_objService.SB_MyTrim(.Fields("PreSendAddr").Value)
                dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
                strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
                strOutPreContractCode = G_objService.SB_MyTrim(.Fields("OutPreContractCode").Value)
                strPreVenderNo = G_objService.SB_MyTrim(.Fields("PreVenderNo").Value)
                strVenderContactor = G_objService.SB_MyTrim(.Fields("VenderContactor").Value)
                strVenderTel = G_objService.SB_MyTrim(.Fields("VenderTel").Value)
                strVenderFax = G_objService.SB_MyTrim(.Fields("VenderFax").Value)
                strVenderEmail = G_objService.SB_MyTrim(.Fields("VenderEmail").Value)
                strCustomerContactor = G_objService.SB_MyTrim(.Fields("CustomerContactor").Value)
                strCustomerTel = G_objService.SB_MyTrim(.Fields("CustomerTel").Value)
                strCustomerFax = G_objService.SB_MyTrim(.Fields("CustomerFax").Value)
                strCustomerEmail = G_objService.SB_MyTrim(.Fields("CustomerEmail").Value)
                strBuyAgentNo = G_objService.SB_MyTrim(.Fields("BuyAgentNo").Value)
                strBuyAgentContactor = G_objService.SB_MyTrim(.Fields("BuyAgentContactor").Value)
                strBuyAgentTel = G_objService.SB_MyTrim(.Fields("BuyAgentTel").Value)
                strBuyAgentFax = G_objService.SB_MyTrim(.Fields("BuyAgentFax").Value)
                strBuyAgentEmail = G_objService.SB_MyTrim(.Fields("BuyAgentEmail").Value)
                strPreBuyerName = G_objService.SB_MyTrim(.Fields("PreBuyerName").Value)
                strVenderContactorName = G_objService.SB_MyTrim(.Fields("VenderContactorName").Value)
                strBuyAgentName = G_objService.SB_MyTrim(.Fields("BuyAgentName").Value)
                strBuyAgentContactorName = G_objService.SB_MyTrim(.Fields("BuyAgentContactorName").Value)
                strTruckCompanyName = G_objService.SB_MyTrim(.Fields("TruckCompanyName").Value)
                strCustomerCode = G_objService.SB_MyTrim(.Fields("CustomerCode").Value)
                strTransportCode = G_objService.SB_MyTrim(.Fields("TransportCode").Value)
                strOutPreMainOrder = G_objService.SB_MyTrim(.Fields("OutPreMainOrder").Value)
                strOutPreBarCode = G_objService.SB_MyTrim(.Fields("OutPreBarCode").Value)
                strInvoiceCode = G_objService.SB_MyTrim(.Fields("InvoiceCode").Value)
                ' The picking columns form a flag, date and person triple, in the same pattern as
                ' the commit and confirm triples above; all three are loaded independently, with
                ' no check that they agree.
                lPickingFlag = G_objService.SB_MyVal(.Fields("PickingFlag").Value)
                dtPickingDate = G_objService.DB_MyDate(.Fields("PickingDate").Value)
                strPickingPerson = G_objService.SB_MyTrim(.Fields("PickingPerson").Value)
                lWMSInnerType = G_objService.SB_MyVal(.Fields("WMSInnerType").Value)
                cOutPreMainFeeWT = G_objService.SB_MyVal(.Fields("OutPreMainFeeWT").Value)
                lOutPreMainPalletCount = G_objService.SB_MyVal(.Fields("OutPreMainPalletCount").Value)
                strOutFeeGrpNo = G_objService.SB_MyTrim(.Fields("OutFeeGrpNo").Value)
                lBillCount = G_objService.SB_MyVal(.Fields("BillCount").Value)
                lMaxBillCount = G_objService.SB_MyVal(.Fields("MaxBillCount").Value)
                lSelectBillStatus = G_objService.SB_MyVal(.Fields("SelectBillStatus").Value)
                lOutFeePayType = G_objService.SB_MyVal(.Fields("OutFeePayType").Value)
                lOutPreMainCarType = G_objService.SB_MyVal(.Fields("OutPreMainCarType").Value)
                strOutPreMainCarNum = G_objService.SB_MyTrim(.Fields("OutPreMainCarNum").Value)
                strOutPreMainDriverName = G_objService.SB_MyTrim(.Fields("OutPreMainDriverName").Value)
                strOutPreMainDriverTel = G_objService.SB_MyTrim(.Fields("OutPreMainDriverTel").Value)
                ' OutPreMainID itself is not copied here, so lOutPreMainID, which GetUpdateSQL
                ' uses as its key, is not set from lKey by this method.
                strOutCostGrpNo = G_objService.SB_MyTrim(.Fields("OutCostGrpNo").Value)
            End If
        End With
        ' Close runs after both branches, so the recordset is released whether or not a row was
        ' found.
        iRecordset.Close()

        Exit Function
err_LoadDataFromDB:
        ' The message is appended to strErrorMsg rather than replacing it, so errors from several
        ' calls build up in the same string until something clears it.
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The state check covers an error raised before the recordset was assigned, or one raised
        ' after it was already closed, so the handler does not fail again while cleaning up.
        If Not iRecordset Is Nothing AndAlso iRecordset.State = ADODB.ObjectStateEnum.adStateOpen Then iRecordset.Close()
        LoadDataFromDB = False
    End Function

    '生成有效的UPDATE语句的SQL
    Friend Function GetUpdateSQL() As String
        ' The statement is built as one string and every column is written unconditionally, so
        ' executing it overwrites the whole row with the current member values, including ones
        ' that were never loaded or changed.
        Dim iSQL As String

        iSQL = "Update WMSOutPreMain Set "

        ' Numeric members are turned into text with CStr and written without quotes.
        iSQL = iSQL & "OrderBillID=" & CStr(lOrderBillID) & ","
        iSQL = iSQL & "HBillID=" & CStr(lHBillID) & ","
        iSQL = iSQL & "OutPreMainType=" & CStr(lOutPreMainType) & ","
        ' Text members pass through SB_FormatSQLString and are then wrapped in single quotes,
        ' giving the form Column='value'.
        iSQL = iSQL & "OutPreMainCode='" & G_objService.SB_FormatSQLString(CStr(strOutPreMainCode)) & "',"
        ' Dates are written as text in yyyy-MM-dd HH:mm:ss form with a 24-hour clock; a time of
        ' 3:05:09 PM, for example, appears as 15:05:09 after the date part.
        iSQL = iSQL & "OutPreMainDate='" & Format(dtOutPreMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        iSQL = iSQL & "OutPreMainTime='" & G_objService.SB_FormatSQLString(CStr(strOutPreMainTime)) & "',"
        iSQL = iSQL & "OutPreMainQuantity=" & CStr(cOutPreMainQuantity) & ","
        iSQL = iSQL & "OutPreMainStatus=" & CStr(lOutPreMainStatus) & ","
        iSQL = iSQL & "OutPreMainNote='" & G_objService.SB_FormatSQLString(CStr(strOutPreMainNote)) & "',"
        iSQL = iSQL & "OutPrePersonNo='" & G_objService.SB_FormatSQLString(CStr(strOutPrePersonNo)) & "',"
        iSQL = iSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(CStr(strDepartmentNo)) & "',"
        iSQL = iSQL & "PreCommitFlag=" & CStr(lPreCommitFlag) & ","
        iSQL = iSQL & "PreCommitDate='" & Format(dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        iSQL = iSQL & "PreCommitPersonNo='" & G_objService.SB_FormatSQLString(CStr(strPreCommitPersonNo)) & "',"
        iSQL = iSQL & "PreConfirmFlag=" & CStr(lPreConfirmFlag) & ","
        iSQL = iSQL & "PreConfirmDate='" & Format(dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        iSQL = iSQL & "PreConfirmPersonNo='" & G_objService.SB_FormatSQLString(CStr(strPreConfirmPersonNo)) & "',"
        iSQL = iSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(CStr(strWareHouseNo)) & "',"
        iSQL = iSQL & "PreBuyerNo='" & G_objService.SB_FormatSQLString(CStr(strPreBuyerNo)) & "',"
        iSQL = iSQL & "PreOutCustomerNo='" & G_objService.SB_FormatSQLString(CStr(strPreOutCustomerNo)) & "',"
        iSQL = iSQL & "FeeObjectNo='" & G_objService.SB_FormatSQLString(CStr(strFeeObjectNo)) & "',"
        ' OutMainID is written back with the value LoadDataFromDB read, or with whatever the
        ' caller assigned since.
        iSQL = iSQL & "OutMainID=" & CStr(lOutMainID) & ","
        iSQL = iSQL & "OutPreMainFlowNo='" & G_objService.SB_FormatSQLString(CStr(strOutPreMainFlowNo)) & "',"
        iSQL = iSQL & "OutPreMainPkgQty=" & CStr(cOutPreMainPkgQty) & ","
        iSQL = iSQL & "OutPreMainWT=" & CStr(cOutPreMainWT) & ","
        iSQL = iSQL & "OutPreMainVol=" & CStr(cOutPreMainVol) & ","
        iSQL = iSQL & "OrderOutDate='" & Format(dtOrderOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        iSQL = iSQL & "PreSendAddr='" & G_objService.SB_FormatSQLString(CStr(strPreSendAddr)) & "',"
        iSQL = iSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        iSQL = iSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(CStr(strMakingPersonNo)) & "',"
        iSQL = iSQL & "OutPreContractCode='" & G_objService.SB_FormatSQLString(CStr(strOutPreContractCode)) & "',"
        iSQL = iSQL & "PreVenderNo='" & G_objService.SB_FormatSQLString(CStr(strPreVenderNo)) & "',"
        iSQL = iSQL & "VenderContactor='" & G_objService.SB_FormatSQLString(CStr(strVenderContactor)) & "',"
        iSQL = iSQL & "VenderTel='" & G_objService.SB_FormatSQLString(CStr(strVenderTel)) & "',"
        iSQL = iSQL & "VenderFax='" & G_objService.SB_FormatSQLString(CStr(strVenderFax)) & "',"
        iSQL = iSQL & "VenderEmail='" & G_objService.SB_FormatSQLString(CStr(strVenderEmail)) & "',"
        iSQL = iSQL & "CustomerContactor='" & G_objService.SB_FormatSQLString(CStr(strCustomerContactor)) & "',"
        iSQL = iSQL & "CustomerTel='" & G_objService.SB_FormatSQLString(CStr(strCustomerTel)) & "',"
        iSQL = iSQL & "CustomerFax='" & G_objService.SB_FormatSQLString(CStr(strCustomerFax)) & "',"
        iSQL = iSQL & "CustomerEmail='" & G_objService.SB_FormatSQLString(CStr(strCustomerEmail)) & "',"
        iSQL = iSQL & "BuyAgentNo='" & G_objService.SB_FormatSQLString(CStr(strBuyAgentNo)) & "',"
        iSQL = iSQL & "BuyAgentContactor='" & G_objService.SB_FormatSQLString(CStr(strBuyAgentContactor)) & "',"
        iSQL = iSQL & "BuyAgentTel='" & G_objService.SB_FormatSQLString(CStr(strBuyAgentTel)) & "',"
        iSQL = iSQL & "BuyAgentFax='" & G_objService.SB_FormatSQLString(CStr(strBuyAgentFax)) & "',"
        iSQL = iSQL & "BuyAgentEmail='" & G_objService.SB_FormatSQLString(CStr(strBuyAgentEmail)) & "',"
        iSQL = iSQL & "PreBuyerName='" & G_objService.SB_FormatSQLString(CStr(strPreBuyerName)) & "',"
        iSQL = iSQL & "VenderContactorName='" & G_objService.SB_FormatSQLString(CStr(strVenderContactorName)) & "',"
        iSQL = iSQL & "BuyAgentName='" & G_objService.SB_FormatSQLString(CStr(strBuyAgentName)) & "',"
        iSQL = iSQL & "BuyAgentContactorName='" & G_objService.SB_FormatSQLString(CStr(strBuyAgentContactorName)) & "',"
        iSQL = iSQL & "TruckCompanyName='" & G_objService.SB_FormatSQLString(CStr(strTruckCompanyName)) & "',"
        iSQL = iSQL & "CustomerCode='" & G_objService.SB_FormatSQLString(CStr(strCustomerCode)) & "',"
        iSQL = iSQL & "TransportCode='" & G_objService.SB_FormatSQLString(CStr(strTransportCode)) & "',"
        iSQL = iSQL & "OutPreMainOrder='" & G_objService.SB_FormatSQLString(CStr(strOutPreMainOrder)) & "',"
        iSQL = iSQL & "OutPreBarCode='" & G_objService.SB_FormatSQLString(CStr(strOutPreBarCode)) & "',"
        iSQL = iSQL & "InvoiceCode='" & G_objService.SB_FormatSQLString(CStr(strInvoiceCode)) & "',"
        iSQL = iSQL & "PickingFlag=" & CStr(lPickingFlag) & ","
        iSQL = iSQL & "PickingDate='" & Format(dtPickingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        iSQL = iSQL & "PickingPerson='" & G_objService.SB_FormatSQLString(CStr(strPickingPerson)) & "',"
        iSQL = iSQL & "WMSInnerType=" & CStr(lWMSInnerType) & ","
        iSQL = iSQL & "OutPreMainFeeWT=" & CStr(cOutPreMainFeeWT) & ","
        iSQL = iSQL & "OutPreMainPalletCount=" & CStr(lOutPreMainPalletCount) & ","
        ' The columns from here to the end follow the same order as the reads in LoadDataFromDB.
        iSQL = iSQL & "OutFeeGrpNo='" & G_objService.SB_FormatSQLString(CStr(strOutFeeGrpNo)) & "',"

        ' The bill count fields are written as plain numbers, with nothing here checking that
        ' BillCount stays within MaxBillCount.
        iSQL = iSQL & "BillCount=" & CStr(lBillCount) & ","
        iSQL = iSQL & "MaxBillCount=" & CStr(lMaxBillCount) & ","
        iSQL = iSQL & "SelectBillStatus=" & CStr(lSelectBillStatus) & ","
        iSQL = iSQL & "OutFeePayType=" & CStr(lOutFeePayType) & ","
        iSQL = iSQL & "OutPreMainCarType=" & CStr(lOutPreMainCarType) & ","
        iSQL = iSQL & "OutPreMainCarNum='" & G_objService.SB_FormatSQLString(CStr(strOutPreMainCarNum)) & "',"
        iSQL = iSQL & "OutPreMainDriverName='" & G_objService.SB_FormatSQLString(CStr(strOutPreMainDriverName)) & "',"
        iSQL = iSQL & "OutPreMainDriverTel='" & G_objService.SB_FormatSQLString(CStr(strOutPreMainDriverTel)) & "',"
        ' This last assignment has no trailing comma, because the WHERE clause follows directly; a
        ' column added after it must put a comma on this line first.
        iSQL = iSQL & "OutCostGrpNo='" & G_objService.SB_FormatSQLString(CStr(strOutCostGrpNo)) & "'"

        ' The row is chosen by lOutPreMainID, which neither method in this class assigns, so the
        ' caller has to set it to the intended key before using the returned SQL.
        iSQL = iSQL & " Where OutPreMainID=" & CStr(lOutPreMainID)

        ' Only the SQL text is returned; running it, and handling any database error from it, is
        ' left to the caller.
        GetUpdateSQL = iSQL
    End Function

End Class
