' Reads the single SvcHBill row whose HBillID matches the given key into the class's fields. Each
' column is fetched by name and passed through a G_objService helper: SB_MyVal for numeric
' columns, SB_MyTrim for text and DB_MyDate for dates. If no row matches, the method returns False
' without touching any field. Otherwise it copies every listed column and closes the recordset.
' Any runtime error, including a column name the result set lacks, jumps to the handler, which
' appends the message to strErrorMsg, closes the recordset if it is open and returns False. Option
' Strict Off lets the Object column values and helper results be assigned to typed fields by
' implicit conversion.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Public Class SvcHBill
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Private, so only the class's own members call it. It returns True only when a matching row
    ''' was found and every assignment below completed without error. Example: lKey = 42 builds the
    ''' query text "Select * From SvcHBill Where HBillID= 42".
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Unstructured error handling: any error raised between here and the Exit Function near
        ' the end transfers control to ErrorHandler instead of propagating to the caller.
        On Error GoTo ErrorHandler
        ' Declared without New, so it stays Nothing until DB_ExecSelectSQL returns. That is why
        ' the handler tests for Nothing before reading State.
        Dim objRecordSet As ADODB.Recordset

        Dim strSQL As String
        ' The key is an Integer, so CStr yields only digits and an optional leading minus sign.
        ' For example, -7 gives "HBillID= -7", which is still a plain numeric comparison. Select *
        ' fetches every column, and the code below reads columns by name, so table column order is
        ' irrelevant, but each named column must exist.
        strSQL = "Select * From SvcHBill" & " Where " & "HBillID= " & CStr(lKey)

        ' The second argument is passed as the literal False. If this call raises an error,
        ' control reaches ErrorHandler with objRecordSet still Nothing.
        objRecordSet = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' The With block makes the recordset the implicit target of every .Fields and .Close call
        ' below, so all reads come from the same current row.
        With objRecordSet
            ' EOF straight after the query means no row matched. The function then reports False
            ' without assigning any field, so the object keeps whatever values it held before the
            ' call.
            If .EOF Then
                LoadDataFromDB = False
                ' Closed here because the early Exit Function skips the Close at the end of the
                ' With block.
                .Close()
                Exit Function
            Else
                ' Set before the copying so the normal path ends with True. If any later
                ' assignment raises an error, the handler overrides this with False.
                LoadDataFromDB = True
            End If

            'Copies fields from record set to local variables

            'Long Type
            lOrderBillID = G_objService.SB_MyVal(.Fields("OrderBillID").Value)
            ' Only the current row, the first one returned, is read. If several rows shared the
            ' HBillID, the others would be ignored. Each value passes through SB_MyVal, and with
            ' Option Strict Off the result is converted implicitly to the receiving field's
            ' declared type.
            lOrderCargoNameID = G_objService.SB_MyVal(.Fields("OrderCargoNameID").Value)
            lOrderCustomID = G_objService.SB_MyVal(.Fields("OrderCustomID").Value)
            lOrderProfitID = G_objService.SB_MyVal(.Fields("OrderProfitID").Value)
            lOrderCustomerID = G_objService.SB_MyVal(.Fields("OrderCustomerID").Value)
            lOrderQuantityID = G_objService.SB_MyVal(.Fields("OrderQuantityID").Value)
            lOrderSubQtyID = G_objService.SB_MyVal(.Fields("OrderSubQtyID").Value)
            lOrderAirID = G_objService.SB_MyVal(.Fields("OrderAirID").Value)
            lOrderShipperID = G_objService.SB_MyVal(.Fields("OrderShipperID").Value)
            lOrderPortID = G_objService.SB_MyVal(.Fields("OrderPortID").Value)
            lTruckBillID = G_objService.SB_MyVal(.Fields("TruckBillID").Value)
            lOrderDangerID = G_objService.SB_MyVal(.Fields("OrderDangerID").Value)
            lOrderStockID = G_objService.SB_MyVal(.Fields("OrderStockID").Value)
            lOrderDisVslvoyageID = G_objService.SB_MyVal(.Fields("OrderDisVslvoyageID").Value)
            lHBLType = G_objService.SB_MyVal(.Fields("HBLType").Value)

            'String Type
            strMasterCode = G_objService.SB_MyTrim(.Fields("MasterCode").Value)
            ' Text columns pass through SB_MyTrim, and its result is stored as is. Any normalising
            ' of blanks or empty values therefore comes from that helper, not from this method.
            strMBLCode = G_objService.SB_MyTrim(.Fields("MBLCode").Value)
            strBLCode = G_objService.SB_MyTrim(.Fields("BLCode").Value)
            strReferenceCode = G_objService.SB_MyTrim(.Fields("ReferenceCode").Value)
            strHBarCode = G_objService.SB_MyTrim(.Fields("HBarCode").Value)

            'Long Type
            lHBillPayType = G_objService.SB_MyVal(.Fields("HBillPayType").Value)
            lHTransModeType = G_objService.SB_MyVal(.Fields("HTransModeType").Value)
            lHMstPayModeType = G_objService.SB_MyVal(.Fields("HMstPayModeType").Value)
            lHSubPayModeType = G_objService.SB_MyVal(.Fields("HSubPayModeType").Value)

            'Date Type
            dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)

            'String Type
            strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)

            'Date Type
            dtLatestDate = G_objService.DB_MyDate(.Fields("LatestDate").Value)

            'String Type
            strLatestPersonNo = G_objService.SB_MyTrim(.Fields("LatestPersonNo").Value)

            'Long Type
            lStatusHBillType = G_objService.SB_MyVal(.Fields("StatusHBillType").Value)

            'String Type
            strHBLNote = G_objService.SB_MyTrim(.Fields("HBLNote").Value)
            ' Assignments run in code order, not table order. Because an error abandons the rest
            ' of the list, a failure at any column leaves the fields above it already updated and
            ' every field below it holding its previous value.
            strHBillNote = G_objService.SB_MyTrim(.Fields("HBillNote").Value)
            strClassNo = G_objService.SB_MyTrim(.Fields("ClassNo").Value)

            'Long Type
            lHBLCloseFlag = G_objService.SB_MyVal(.Fields("HBLCloseFlag").Value)

            'Date Type
            dtHBLCloseDate = G_objService.DB_MyDate(.Fields("HBLCloseDate").Value)

            'String Type
            strHBLClosePersonNo = G_objService.SB_MyTrim(.Fields("HBLClosePersonNo").Value)

            'Long Type
            lHBLOverFlag = G_objService.SB_MyVal(.Fields("HBLOverFlag").Value)

            'Date Type
            dtHBLOverDate = G_objService.DB_MyDate(.Fields("HBLOverDate").Value)

            'String Type
            strHBLOverPersonNo = G_objService.SB_MyTrim(.Fields("HBLOverPersonNo").Value)

            'Long Type
            lOrderBillIDsBitCount = G_objService.SB_MyVal(.Fields("OrderBillIDsBitCount").Value)
            ' Columns sharing a stem, such as CommitFlag, CommitDate and CommitPersonNo, are
            ' loaded as independent fields. No consistency between them is checked here, so a set
            ' flag with an empty date or person number loads exactly as stored.
            lCommitFlag = G_objService.SB_MyVal(.Fields("CommitFlag").Value)

            'Date Type
            dtCommitDate = G_objService.DB_MyDate(.Fields("CommitDate").Value)

            'String Type
            strCommitPersonNo = G_objService.SB_MyTrim(.Fields("CommitPersonNo").Value)

            'Long Type
            lGrantFlag = G_objService.SB_MyVal(.Fields("GrantFlag").Value)

            'Date Type
            dtGrantDate = G_objService.DB_MyDate(.Fields("GrantDate").Value)

            'String Type
            strGrantPersonNo = G_objService.SB_MyTrim(.Fields("GrantPersonNo").Value)

            'Long Type
            lOrderVslvoyageID = G_objService.SB_MyVal(.Fields("OrderVslvoyageID").Value)
            lHBLInnerType = G_objService.SB_MyVal(.Fields("HBLInnerType").Value)

            'String Type
            strBLManageNote = G_objService.SB_MyTrim(.Fields("BLManageNote").Value)
            strBLSalesNo = G_objService.SB_MyTrim(.Fields("BLSalesNo").Value)
            strHBLDestination = G_objService.SB_MyTrim(.Fields("HBLDestination").Value)

            'Long Type
            lOrderHBLOpID = G_objService.SB_MyVal(.Fields("OrderHBLOpID").Value)

            'String Type
            strHBLDestNo = G_objService.SB_MyTrim(.Fields("HBLDestNo").Value)

            'Long Type
            lHBLOriCount = G_objService.SB_MyVal(.Fields("HBLOriCount").Value)
            ' Both counts come straight from their columns. Nothing here computes them or compares
            ' one with the other.
            lHBLCopyCount = G_objService.SB_MyVal(.Fields("HBLCopyCount").Value)

            'String Type
            strHMstPayModeName = G_objService.SB_MyTrim(.Fields("HMstPayModeName").Value)
            strHBLDistributeNo = G_objService.SB_MyTrim(.Fields("HBLDistributeNo").Value)

            'Long Type
            lHBLDeliveryType = G_objService.SB_MyVal(.Fields("HBLDeliveryType").Value)

            'Date Type
            dtIssueDate = G_objService.DB_MyDate(.Fields("IssueDate").Value)

            'String Type
            strIssuePlaceNo = G_objService.SB_MyTrim(.Fields("IssuePlaceNo").Value)
            strIssuePlaceName = G_objService.SB_MyTrim(.Fields("IssuePlaceName").Value)
            strPayAtPlace = G_objService.SB_MyTrim(.Fields("PayAtPlace").Value)
            strOnBrdVslvoy = G_objService.SB_MyTrim(.Fields("OnBrdVslvoy").Value)
            strOnBrdLoading = G_objService.SB_MyTrim(.Fields("OnBrdLoading").Value)

            'Date Type
            dtOnBrdDate = G_objService.DB_MyDate(.Fields("OnBrdDate").Value)

            'Long Type
            lLEACount = G_objService.SB_MyVal(.Fields("LEACount").Value)
            lSEACount = G_objService.SB_MyVal(.Fields("SEACount").Value)

            'Decimal Type
            cCertifyFlag = G_objService.SB_MyVal(.Fields("CertifyFlag").Value)

            'Long Type
            lHOPType = G_objService.SB_MyVal(.Fields("HOPType").Value)
            lHOPResult = G_objService.SB_MyVal(.Fields("HOPResult").Value)

            'String Type
            strHDepNo = G_objService.SB_MyTrim(.Fields("HDepNo").Value)
            strHCommitDepNo = G_objService.SB_MyTrim(.Fields("HCommitDepNo").Value)
            strHBLConChar = G_objService.SB_MyTrim(.Fields("HBLConChar").Value)

            'Date Type
            dtTrcIssueDODate = G_objService.DB_MyDate(.Fields("TrcIssueDODate").Value)
            ' Date columns go through DB_MyDate, a separate helper from the SB_ ones used for
            ' numbers and text. Each date field is filled from its own column, and none is derived
            ' from another.
            dtTrcChangeDODate = G_objService.DB_MyDate(.Fields("TrcChangeDODate").Value)
            dtTrcReleaseDate = G_objService.DB_MyDate(.Fields("TrcReleaseDate").Value)

            'String Type
            strTrcHBadNote = G_objService.SB_MyTrim(.Fields("TrcHBadNote").Value)

            'Long Type
            lTrcHEDIFlag = G_objService.SB_MyVal(.Fields("TrcHEDIFlag").Value)
            lWebHBLFlag = G_objService.SB_MyVal(.Fields("WebHBLFlag").Value)

            'Date Type
            dtWebHBLDate = G_objService.DB_MyDate(.Fields("WebHBLDate").Value)

            'String Type
            strWebHBLPersonNo = G_objService.SB_MyTrim(.Fields("WebHBLPersonNo").Value)

            'Date Type
            dtTrcCustomDate = G_objService.DB_MyDate(.Fields("TrcCustomDate").Value)

            'Long Type
            lHOut1ID = G_objService.SB_MyVal(.Fields("HOut1ID").Value)
            lHOut2ID = G_objService.SB_MyVal(.Fields("HOut2ID").Value)
            lHOut3ID = G_objService.SB_MyVal(.Fields("HOut3ID").Value)
            lOrderCusQtyID = G_objService.SB_MyVal(.Fields("OrderCusQtyID").Value)
            ' EditTimeStamp is read like any other numeric column. This method only stores it and
            ' does not compare it with a value the object already held.
            lEditTimeStamp = G_objService.SB_MyVal(.Fields("EditTimeStamp").Value)
            lOrderSeaID = G_objService.SB_MyVal(.Fields("OrderSeaID").Value)

            'String Type
            strUserDefined1 = G_objService.SB_MyTrim(.Fields("UserDefined1").Value)
            ' The UserDefined columns (four text, two numeric, two date) use the same helpers as
            ' the named columns and get no special handling here.
            strUserDefined2 = G_objService.SB_MyTrim(.Fields("UserDefined2").Value)
            strUserDefined3 = G_objService.SB_MyTrim(.Fields("UserDefined3").Value)
            strUserDefined4 = G_objService.SB_MyTrim(.Fields("UserDefined4").Value)

            'Decimal Type
            cUserDefined5 = G_objService.SB_MyVal(.Fields("UserDefined5").Value)
            ' Decimal columns use the same SB_MyVal helper as the integer columns. Only the
            ' declared type of the receiving field decides, through the implicit conversion,
            ' whether fractional digits survive.
            cUserDefined6 = G_objService.SB_MyVal(.Fields("UserDefined6").Value)

            'Date Type
            dtUserDefined7 = G_objService.DB_MyDate(.Fields("UserDefined7").Value)
            dtUserDefined8 = G_objService.DB_MyDate(.Fields("UserDefined8").Value)

            'String Type
            strSignPersonNo = G_objService.SB_MyTrim(.Fields("SignPersonNo").Value)

            'Date Type
            dtSignDate = G_objService.DB_MyDate(.Fields("SignDate").Value)

            'String Type
            strDepartmentNo = G_objService.SB_MyTrim(.Fields("DepartmentNo").Value)
            strSectionNo = G_objService.SB_MyTrim(.Fields("SectionNo").Value)
            strOpNo = G_objService.SB_MyTrim(.Fields("OpNo").Value)

            'Long Type
            lImExType = G_objService.SB_MyVal(.Fields("ImExType").Value)
            ' Type codes such as ImExType and AirSeaType are stored as read. This method checks
            ' them against no allowed set, so any number in the column loads and the function
            ' still returns True.
            lAirSeaType = G_objService.SB_MyVal(.Fields("AirSeaType").Value)
            lSupplyType = G_objService.SB_MyVal(.Fields("SupplyType").Value)
            lCashFlag = G_objService.SB_MyVal(.Fields("CashFlag").Value)

            'Date Type
            dtCashDate = G_objService.DB_MyDate(.Fields("CashDate").Value)

            'Long Type
            lMBLCloseFlag = G_objService.SB_MyVal(.Fields("MBLCloseFlag").Value)

            'Date Type
            dtMBLCloseDate = G_objService.DB_MyDate(.Fields("MBLCloseDate").Value)

            'String Type
            strMBLClosePerNo = G_objService.SB_MyTrim(.Fields("MBLClosePerNo").Value)

            'Long Type
            lLockFeeFlag = G_objService.SB_MyVal(.Fields("LockFeeFlag").Value)

            'Date Type
            dtLockFeeDate = G_objService.DB_MyDate(.Fields("LockFeeDate").Value)

            'String Type
            strLockFeePersonNo = G_objService.SB_MyTrim(.Fields("LockFeePersonNo").Value)

            'Long Type
            lOverFlag = G_objService.SB_MyVal(.Fields("OverFlag").Value)

            'Date Type
            dtOverDate = G_objService.DB_MyDate(.Fields("OverDate").Value)

            'String Type
            strOverPerNo = G_objService.SB_MyTrim(.Fields("OverPerNo").Value)

            'Long Type
            lIOType = G_objService.SB_MyVal(.Fields("IOType").Value)

            'Date Type
            dtIODate = G_objService.DB_MyDate(.Fields("IODate").Value)

            'String Type
            strIOPerNo = G_objService.SB_MyTrim(.Fields("IOPerNo").Value)

            'Long Type
            lChFlag = G_objService.SB_MyVal(.Fields("ChFlag").Value)

            'Date Type
            dtChDate = G_objService.DB_MyDate(.Fields("ChDate").Value)

            'String Type
            strChPerNo = G_objService.SB_MyTrim(.Fields("ChPerNo").Value)

            'Long Type
            lFinFlag = G_objService.SB_MyVal(.Fields("FinFlag").Value)

            'Date Type
            dtFinDate = G_objService.DB_MyDate(.Fields("FinDate").Value)

            'String Type
            strFinPerNo = G_objService.SB_MyTrim(.Fields("FinPerNo").Value)
            strBLOPNo = G_objService.SB_MyTrim(.Fields("BLOPNo").Value)

            'Date Type
            dtOrderDate = G_objService.DB_MyDate(.Fields("OrderDate").Value)

            'String Type
            strSDepNo = G_objService.SB_MyTrim(.Fields("SDepNo").Value)

            'Date Type
            dtPlanDate = G_objService.DB_MyDate(.Fields("PlanDate").Value)
            ' Each date column is read into its own field. Whether a date is empty or set is
            ' decided by the stored value and DB_MyDate, not by any flag read alongside it.
            dtMBLSaveDate = G_objService.DB_MyDate(.Fields("MBLSaveDate").Value)
            dtMBLAddDate = G_objService.DB_MyDate(.Fields("MBLAddDate").Value)

            'Long Type
            lOMSLSOrderID = G_objService.SB_MyVal(.Fields("OMSLSOrderID").Value)

            'String Type
            strPOSONO = G_objService.SB_MyTrim(.Fields("POSONO").Value)

            'Date Type
            dtETDDate = G_objService.DB_MyDate(.Fields("ETDDate").Value)
            dtETADate = G_objService.DB_MyDate(.Fields("ETADate").Value)

            'String Type
            strWMSNote = G_objService.SB_MyTrim(.Fields("WMSNote").Value)
            strBookingNote = G_objService.SB_MyTrim(.Fields("BookingNote").Value)
            strCustomsNote = G_objService.SB_MyTrim(.Fields("CustomsNote").Value)
            strTrkNote = G_objService.SB_MyTrim(.Fields("TrkNote").Value)
            strTepNote = G_objService.SB_MyTrim(.Fields("TepNote").Value)

            'Long Type
            lHBLPayType = G_objService.SB_MyVal(.Fields("HBLPayType").Value)
            lTradeModeType = G_objService.SB_MyVal(.Fields("TradeModeType").Value)
            lCargoType = G_objService.SB_MyVal(.Fields("CargoType").Value)

            'Date Type
            dtFlightDate = G_objService.DB_MyDate(.Fields("FlightDate").Value)

            'Long Type
            lTransType = G_objService.SB_MyVal(.Fields("TransType").Value)

            ' This and the following lines have no type comments. The helper each one calls
            ' (SB_MyVal, SB_MyTrim or DB_MyDate) shows which kind of field it fills.
            lHBLObjIdx = G_objService.SB_MyVal(.Fields("HBLObjIdx").Value)

            strHBLSalesNo = G_objService.SB_MyTrim(.Fields("HBLSalesNo").Value)
            dtEDISendDate = G_objService.DB_MyDate(.Fields("EDISendDate").Value)
            strCusPerNo = G_objService.SB_MyTrim(.Fields("CusPerNo").Value)
            strHOPNo = G_objService.SB_MyTrim(.Fields("HOPNo").Value)
            strOPDepNo = G_objService.SB_MyTrim(.Fields("OPDepNo").Value)
            strWearHouseNo = G_objService.SB_MyTrim(.Fields("WearHouseNo").Value)

            ' ETD and ETA are separate columns from ETDDate and ETADate read earlier. Both pairs
            ' are loaded into distinct fields, and neither is derived from the other.
            dtETD = G_objService.DB_MyDate(.Fields("ETD").Value)
            dtETA = G_objService.DB_MyDate(.Fields("ETA").Value)

            strOPDep1No = G_objService.SB_MyTrim(.Fields("OPDep1No").Value)

            lOrderFlag = G_objService.SB_MyVal(.Fields("OrderFlag").Value)
            strOrderPerNo = G_objService.SB_MyTrim(.Fields("OrderPerNo").Value)
            ' The query selects by HBillID alone and does not filter on DeleteFlag. A row whose
            ' DeleteFlag is set still loads here, and the function returns True for it.
            lDeleteFlag = G_objService.SB_MyVal(.Fields("DeleteFlag").Value)
            dtDeleteDate = G_objService.DB_MyDate(.Fields("DeleteDate").Value)
            strDeletePersonNo = G_objService.SB_MyTrim(.Fields("DeletePersonNo").Value)

            'String Type
            strCustomRelPerNo = G_objService.SB_MyTrim(.Fields("CustomRelPerNo").Value)

            '  Date Type
            dtCustomRelDate = G_objService.DB_MyDate(.Fields("CustomRelDate").Value)

            strOPSessionNo = G_objService.SB_MyTrim(.Fields("OPSessionNo").Value)

            'Long Type
            lSuperFlag = G_objService.SB_MyVal(.Fields("SuperFlag").Value)

            dtDeliveryDate = G_objService.DB_MyDate(.Fields("DeliveryDate").Value)
            ' Column names are looked up by their exact text, such as RadomFile here or VessleName
            ' further down. Changing the spelling in the string without the table column makes the
            ' lookup raise an error, which sends control to the handler and makes the whole load
            ' return False.
            lRadomFile = G_objService.SB_MyVal(.Fields("RadomFile").Value)
            'Decimal Type
            cPreQty = G_objService.SB_MyVal(.Fields("PreQty").Value)
            cPreWT = G_objService.SB_MyVal(.Fields("PreWT").Value)
            cPreVol = G_objService.SB_MyVal(.Fields("PreVol").Value)
            lPreFlag = G_objService.SB_MyVal(.Fields("PreFlag").Value)

            'String Type
            strShipNote = G_objService.SB_MyTrim(.Fields("ShipNote").Value)

            'String Type
            strSPNote = G_objService.SB_MyTrim(.Fields("SPNote").Value)

            'String Type
            strHBLFeeNote = G_objService.SB_MyTrim(.Fields("HBLFeeNote").Value)

            'Long Type
            lRemQty = G_objService.SB_MyVal(.Fields("RemQty").Value)
            lCustomRelFlag = G_objService.SB_MyVal(.Fields("CustomRelFlag").Value)

            lPlanFlag = G_objService.SB_MyVal(.Fields("PlanFlag").Value)
            strPlanPerNo = G_objService.SB_MyTrim(.Fields("PlanPerNo").Value)

            'Long Type
            lLineFlag = G_objService.SB_MyVal(.Fields("LineFlag").Value)
            lArrCargoType = G_objService.SB_MyVal(.Fields("ArrCargoType").Value)
            lInsurance = G_objService.SB_MyVal(.Fields("Insurance").Value)

            'Decimal Type
            cSmallNum = G_objService.SB_MyVal(.Fields("SmallNum").Value)

            'Long Type
            lOverType = G_objService.SB_MyVal(.Fields("OverType").Value)

            'Decimal Type
            cPreFeeWeightCount = G_objService.SB_MyVal(.Fields("PreFeeWeightCount").Value)

            'Long Type
            lRadomFileFlag = G_objService.SB_MyVal(.Fields("RadomFileFlag").Value)
            ' The is-prefixed columns are copied through SB_MyVal into numeric fields. They are
            ' not converted to Boolean, so the stored number itself is what the fields hold.
            lisCon = G_objService.SB_MyVal(.Fields("isCon").Value)
            lisTruck = G_objService.SB_MyVal(.Fields("isTruck").Value)
            lisDanger = G_objService.SB_MyVal(.Fields("isDanger").Value)
            lisCustom = G_objService.SB_MyVal(.Fields("isCustom").Value)
            lisAbroadTruck = G_objService.SB_MyVal(.Fields("isAbroadTruck").Value)
            lisStock = G_objService.SB_MyVal(.Fields("isStock").Value)
            lCODFlag = G_objService.SB_MyVal(.Fields("CODFlag").Value)
            dtCODDate = G_objService.DB_MyDate(.Fields("CODDate").Value)
            strVessleName = G_objService.SB_MyTrim(.Fields("VessleName").Value)
            strShiprevotionNo = G_objService.SB_MyTrim(.Fields("ShiprevotionNo").Value)
            strSmallPackageNo = G_objService.SB_MyTrim(.Fields("SmallPackageNo").Value)
            lHReceiptFlag = G_objService.SB_MyVal(.Fields("HReceiptFlag").Value)
            dtHReceiptDate = G_objService.DB_MyDate(.Fields("HReceiptDate").Value)
            strHReceiptNo = G_objService.SB_MyTrim(.Fields("HReceiptNo").Value)
            lFinancialOKflag = G_objService.SB_MyVal(.Fields("FinancialOKflag").Value)
            dtFinancialOKDate = G_objService.DB_MyDate(.Fields("FinancialOKDate").Value)
            strFinancialOKPerSonNo = G_objService.SB_MyTrim(.Fields("FinancialOKPerSonNo").Value)
            ' ImExTypes and AirSeaTypes are distinct columns from ImExType and AirSeaType loaded
            ' earlier. Each keeps its own field, and neither overwrites the other.
            lImExTypes = G_objService.SB_MyVal(.Fields("ImExTypes").Value)
            lAirSeaTypes = G_objService.SB_MyVal(.Fields("AirSeaTypes").Value)
            lFCLFlag = G_objService.SB_MyVal(.Fields("FCLFlag").Value)
            lMode = G_objService.SB_MyVal(.Fields("Mode").Value)
            strVoyage = G_objService.SB_MyTrim(.Fields("Voyage").Value)
            strCarrierName = G_objService.SB_MyTrim(.Fields("CarrierName").Value)
            strCarrierNo = G_objService.SB_MyTrim(.Fields("CarrierNo").Value)
            cWMCount = G_objService.SB_MyVal(.Fields("WMCount").Value)
            dtATADate = G_objService.DB_MyDate(.Fields("ATADate").Value)
            dtChangeDocDate = G_objService.DB_MyDate(.Fields("ChangeDocDate").Value)
            dtReservationDate = G_objService.DB_MyDate(.Fields("ReservationDate").Value)
            dtArrivalNoticeDate = G_objService.DB_MyDate(.Fields("ArrivalNoticeDate").Value)
            dtBookingDate = G_objService.DB_MyDate(.Fields("BookingDate").Value)
            strShipperName = G_objService.SB_MyTrim(.Fields("ShipperName").Value)
            strShipperNo = G_objService.SB_MyTrim(.Fields("ShipperNo").Value)
            strCustomerName = G_objService.SB_MyTrim(.Fields("CustomerName").Value)
            strCustomerNo = G_objService.SB_MyTrim(.Fields("CustomerNo").Value)
            strDSVPIC = G_objService.SB_MyTrim(.Fields("DSVPIC").Value)
            strAgentName = G_objService.SB_MyTrim(.Fields("AgentName").Value)
            strAgentNo = G_objService.SB_MyTrim(.Fields("AgentNo").Value)
            strReservationPersonName = G_objService.SB_MyTrim(.Fields("ReservationPersonName").Value)
            strEMail = G_objService.SB_MyTrim(.Fields("EMail").Value)
            ' Related reservation columns are read at different points in this list. Since each
            ' column is fetched by name, their position in the code has no effect on which value
            ' lands in which field.
            lReservationFlag = G_objService.SB_MyVal(.Fields("ReservationFlag").Value)
            lChangeDocFlag = G_objService.SB_MyVal(.Fields("ChangeDocFlag").Value)
            strChangeDocPersonNo = G_objService.SB_MyTrim(.Fields("ChangeDocPersonNo").Value)
            lAppKPFlag = G_objService.SB_MyVal(.Fields("AppKPFlag").Value)
            dtAppKPDate = G_objService.DB_MyDate(.Fields("AppKPDate").Value)
            strAppKPName = G_objService.SB_MyTrim(.Fields("AppKPName").Value)
            lKPFlag = G_objService.SB_MyVal(.Fields("KPFlag").Value)
            dtKPDate = G_objService.DB_MyDate(.Fields("KPDate").Value)
            strKPPersonNo = G_objService.SB_MyTrim(.Fields("KPPersonNo").Value)
            lChkAccFlag = G_objService.SB_MyVal(.Fields("ChkAccFlag").Value)
            dtChkAccDate = G_objService.DB_MyDate(.Fields("ChkAccDate").Value)
            strChkAccPersonNo = G_objService.SB_MyTrim(.Fields("ChkAccPersonNo").Value)
            lOPFeeFlag = G_objService.SB_MyVal(.Fields("OPFeeFlag").Value)
            cChgFeeAmount = G_objService.SB_MyVal(.Fields("ChgFeeAmount").Value)
            lAllowInvoFlag = G_objService.SB_MyVal(.Fields("AllowInvoFlag").Value)
            dtAllowInvoDate = G_objService.DB_MyDate(.Fields("AllowInvoDate").Value)
            strAllowInvoPersonNo = G_objService.SB_MyTrim(.Fields("AllowInvoPersonNo").Value)
            strCusBLCode = G_objService.SB_MyTrim(.Fields("CusBLCode").Value)
            lAllowOrderFlag = G_objService.SB_MyVal(.Fields("AllowOrderFlag").Value)
            dtAllowOrderDate = G_objService.DB_MyDate(.Fields("AllowOrderDate").Value)
            strAllowOrderPersonNo = G_objService.SB_MyTrim(.Fields("AllowOrderPersonNo").Value)
            lOrderIngFlag = G_objService.SB_MyVal(.Fields("OrderIngFlag").Value)
            dtOrderIngDate = G_objService.DB_MyDate(.Fields("OrderIngDate").Value)
            strOrderIngPersonNo = G_objService.SB_MyTrim(.Fields("OrderIngPersonNo").Value)
            lInvoIngFlag = G_objService.SB_MyVal(.Fields("InvoIngFlag").Value)
            dtInvoIngDate = G_objService.DB_MyDate(.Fields("InvoIngDate").Value)
            strInvoIngPersonNo = G_objService.SB_MyTrim(.Fields("InvoIngPersonNo").Value)
            strJobOperator = G_objService.SB_MyTrim(.Fields("JobOperator").Value)
            ' CNRemarks1 goes through SB_MyVal into a numeric field, while CNRemarks2 goes through
            ' SB_MyTrim into a text field. The two columns are converted differently despite the
            ' shared stem.
            lCNRemarks1 = G_objService.SB_MyVal(.Fields("CNRemarks1").Value)
            lChannel = G_objService.SB_MyVal(.Fields("Channel").Value)
            strConsolID = G_objService.SB_MyTrim(.Fields("ConsolID").Value)
            strFullNameShipperName = G_objService.SB_MyTrim(.Fields("FullNameShipperName").Value)
            strFullNameShipperNo = G_objService.SB_MyTrim(.Fields("FullNameShipperNo").Value)
            strCNRemarks2 = G_objService.SB_MyTrim(.Fields("CNRemarks2").Value)
            lReturnFlag = G_objService.SB_MyVal(.Fields("ReturnFlag").Value)
            dtReturnDate = G_objService.DB_MyDate(.Fields("ReturnDate").Value)
            strReturnPersonNo = G_objService.SB_MyTrim(.Fields("ReturnPersonNo").Value)
            strReservationPersonNo = G_objService.SB_MyTrim(.Fields("ReservationPersonNo").Value)
            strArrivalNoticePersonNo = G_objService.SB_MyTrim(.Fields("ArrivalNoticePersonNo").Value)
            lMailCount = G_objService.SB_MyVal(.Fields("MailCount").Value)
            lMatchFlag = G_objService.SB_MyVal(.Fields("MatchFlag").Value)
            dtMatchDate = G_objService.DB_MyDate(.Fields("MatchDate").Value)
            strMatchPersonNo = G_objService.SB_MyTrim(.Fields("MatchPersonNo").Value)

            'Date Type
            dtJOBOperDate = G_objService.DB_MyDate(.Fields("JOBOperDate").Value)

            'String Type
            strCusMLCode = G_objService.SB_MyTrim(.Fields("CusMLCode").Value)
            strShipCompanyNo = G_objService.SB_MyTrim(.Fields("ShipCompanyNo").Value)

            'Long Type
            lHPayWayNo = G_objService.SB_MyVal(.Fields("HPayWayNo").Value)
            lHbillPort = G_objService.SB_MyVal(.Fields("HbillPort").Value)

            'String Type
            strContractNo = G_objService.SB_MyTrim(.Fields("ContractNo").Value)
            strHTradeCorpNo = G_objService.SB_MyTrim(.Fields("HTradeCorpNo").Value)
            strHOwnCorpNo = G_objService.SB_MyTrim(.Fields("HOwnCorpNo").Value)
            strHAgentNo = G_objService.SB_MyTrim(.Fields("HAgentNo").Value)
            strDestCorpNo = G_objService.SB_MyTrim(.Fields("DestCorpNo").Value)

            'String Type
            strHTransTeam = G_objService.SB_MyTrim(.Fields("HTransTeam").Value)
            'Long Type
            lHPreferential = G_objService.SB_MyVal(.Fields("HPreferential").Value)

            'String Type
            strHTradeModeNo = G_objService.SB_MyTrim(.Fields("HTradeModeNo").Value)
            strHCutModeNo = G_objService.SB_MyTrim(.Fields("HCutModeNo").Value)
            strHOriginCode = G_objService.SB_MyTrim(.Fields("HOriginCode").Value)

            'Date Type
            dtHTxtBLDate = G_objService.DB_MyDate(.Fields("HTxtBLDate").Value)

            'Long Type
            lJoabBox = G_objService.SB_MyVal(.Fields("JoabBox").Value)

            'String Type
            strJoabBoxCheck = G_objService.SB_MyTrim(.Fields("JoabBoxCheck").Value)
            strCosetAddress = G_objService.SB_MyTrim(.Fields("CosetAddress").Value)

            'Date Type
            dtCosetDate = G_objService.DB_MyDate(.Fields("CosetDate").Value)
            dtCancelDate = G_objService.DB_MyDate(.Fields("CancelDate").Value)
            dtAvoidBoxDate = G_objService.DB_MyDate(.Fields("AvoidBoxDate").Value)

            'String Type
            strTradeAreadNo = G_objService.SB_MyTrim(.Fields("TradeAreadNo").Value)
            strTradeCountryNo = G_objService.SB_MyTrim(.Fields("TradeCountryNo").Value)

            'Date Type
            dtSigningDate = G_objService.DB_MyDate(.Fields("SigningDate").Value)

            'String Type
            strPackageNo = G_objService.SB_MyTrim(.Fields("PackageNo").Value)

            'Long Type
            lFreeDateType = G_objService.SB_MyVal(.Fields("FreeDateType").Value)
            ' These flag columns end the list. Select * still fetches any other table columns, but
            ' only the columns named in this method are ever copied into fields.
            lHbBusinessType = G_objService.SB_MyVal(.Fields("HbBusinessType").Value)
            lOrderSDFlag = G_objService.SB_MyVal(.Fields("OrderSDFlag").Value)
            lMTSDFlag = G_objService.SB_MyVal(.Fields("MTSDFlag").Value)
            lTrkConSDFlag = G_objService.SB_MyVal(.Fields("TrkConSDFlag").Value)
            ' Closed inside the With block so the recordset is released on the success path. The
            ' handler closes it on the failure path.
            .Close()
        End With
        ' Without this exit, control would fall into ErrorHandler and the function would return
        ' False even after every field was loaded successfully.
        Exit Function

ErrorHandler:
        ' The message is appended rather than assigned, so text from earlier failed calls stays in
        ' strErrorMsg. ErrorToString with no argument returns the message of the error that
        ' triggered the jump.
        strErrorMsg += ErrorToString()
        ' AndAlso short-circuits, so when the failure came from DB_ExecSelectSQL and objRecordSet
        ' is still Nothing, State is never read. Close is called only while the recordset reports
        ' adStateOpen.
        If Not objRecordSet Is Nothing AndAlso objRecordSet.State = ADODB.ObjectStateEnum.adStateOpen Then
            objRecordSet.Close()
        End If
        ' The caller sees only False here. The detail of what went wrong is available solely
        ' through strErrorMsg, and fields assigned before the error keep their new values.
        Return False
    End Function

End Class
