' Blanks a house bill object and tracks how later edits change its save status. ClearData writes a
' fixed blank value into each field it lists and sets the object status to SysNull. SetDefaultNew
' reaches that same state by calling ClearData. ChangeObjStatus reads and updates the shared
' status field lObjStatus. Because clearing leaves the status at SysNull, edits made after a clear
' do not change it, and the object stays marked new. Only an object already in SysLoad is moved
' on, to SysUpdate.
Imports System
Imports ADODB
Imports CalvoBex.SysConst

Partial Public Class SvcHBill
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Resets every field to its blank value and the status to SysNull, so the next save treats the
    ''' object as a new record. Link IDs reset to -1 for no linked record. Flags, counts and type
    ''' codes reset to 0, text to an empty string, and dates to 1900-01-01 as the blank date.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Setting SysNull here decides how ChangeObjStatus treats later edits. A cleared object
        ' ignores those edits and keeps its new status, even if it held a loaded record before the
        ' clear.
        lObjStatus = SysObjStatusConstants.SysNull
        ' The object's own key takes the same -1 as the link IDs. A cleared object therefore keeps
        ' no row identity from the record it held before.
        lHBillID = -1
        lOrderBillID = -1
        lOrderCargoNameID = -1
        lOrderCustomID = -1
        lOrderProfitID = -1
        lOrderCustomerID = -1
        lOrderQuantityID = -1
        lOrderSubQtyID = -1
        lOrderAirID = -1
        lOrderShipperID = -1
        lOrderPortID = -1
        lTruckBillID = -1
        lOrderDangerID = -1
        lOrderStockID = -1
        lOrderDisVslvoyageID = -1
        ' Type codes such as this one reset to 0, not -1. Code that treats 0 as a real type cannot
        ' tell a blank object from one set to that type.
        lHBLType = 0
        strMasterCode = ""
        strMBLCode = ""
        strBLCode = ""
        strReferenceCode = ""
        strHBarCode = ""
        lHBillPayType = 0
        lHTransModeType = 0
        lHMstPayModeType = 0
        lHSubPayModeType = 0
        ' Every date field gets the same literal. A check for an unset date must compare against
        ' this exact value, and a new date field should use it too.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        lStatusHBillType = 0
        strHBLNote = ""
        strHBillNote = ""
        strClassNo = ""
        lHBLCloseFlag = 0
        dtHBLCloseDate = "1900-01-01"
        strHBLClosePersonNo = ""
        lHBLOverFlag = 0
        dtHBLOverDate = "1900-01-01"
        strHBLOverPersonNo = ""
        ' Unlike the other counts, this one resets to -1, the same value the link IDs use.
        lOrderBillIDsBitCount = -1
        lCommitFlag = 0
        dtCommitDate = "1900-01-01"
        strCommitPersonNo = ""
        lGrantFlag = 0
        dtGrantDate = "1900-01-01"
        strGrantPersonNo = ""
        lOrderVslvoyageID = -1
        lHBLInnerType = 0
        strBLManageNote = ""
        strBLSalesNo = ""
        strHBLDestination = ""
        lOrderHBLOpID = -1
        strHBLDestNo = ""
        lHBLOriCount = 0
        lHBLCopyCount = 0
        strHMstPayModeName = ""
        strHBLDistributeNo = ""
        lHBLDeliveryType = 0
        dtIssueDate = "1900-01-01"
        strIssuePlaceNo = ""
        strIssuePlaceName = ""
        strPayAtPlace = ""
        strOnBrdVslvoy = ""
        strOnBrdLoading = ""
        dtOnBrdDate = "1900-01-01"
        lLEACount = 0
        lSEACount = 0
        ' Fields with the c prefix are numeric, like the l-prefix flags and counts, so they also
        ' reset to 0.
        cCertifyFlag = 0
        lHOPType = 0
        lHOPResult = 0
        strHDepNo = ""
        strHCommitDepNo = ""
        strHBLConChar = ""
        dtTrcIssueDODate = "1900-01-01"
        dtTrcChangeDODate = "1900-01-01"
        dtTrcReleaseDate = "1900-01-01"
        strTrcHBadNote = ""
        lTrcHEDIFlag = 0
        lWebHBLFlag = 0
        dtWebHBLDate = "1900-01-01"
        strWebHBLPersonNo = ""
        dtTrcCustomDate = "1900-01-01"
        ' The three lHOut IDs are references, like the Order IDs above, so they reset to -1 rather
        ' than 0.
        lHOut1ID = -1
        lHOut2ID = -1
        lHOut3ID = -1
        lOrderCusQtyID = -1
        ' The edit stamp also goes back to 0. A cleared object keeps no stamp from the record it
        ' held before.
        lEditTimeStamp = 0
        lOrderSeaID = -1
        strUserDefined1 = ""
        strUserDefined2 = ""
        strUserDefined3 = ""
        strUserDefined4 = ""
        cUserDefined5 = 0
        cUserDefined6 = 0
        dtUserDefined7 = "1900-01-01"
        dtUserDefined8 = "1900-01-01"
        strSignPersonNo = ""
        dtSignDate = "1900-01-01"
        strDepartmentNo = ""
        strSectionNo = ""
        strOpNo = ""
        lImExType = 0
        lAirSeaType = 0
        lSupplyType = 0
        lCashFlag = 0
        dtCashDate = "1900-01-01"
        lMBLCloseFlag = 0
        dtMBLCloseDate = "1900-01-01"
        strMBLClosePerNo = ""
        lLockFeeFlag = 0
        dtLockFeeDate = "1900-01-01"
        strLockFeePersonNo = ""
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPerNo = ""
        lIOType = 0
        dtIODate = "1900-01-01"
        strIOPerNo = ""
        lChFlag = 0
        dtChDate = "1900-01-01"
        strChPerNo = ""
        lFinFlag = 0
        dtFinDate = "1900-01-01"
        strFinPerNo = ""
        strBLOPNo = ""
        dtOrderDate = "1900-01-01"
        strSDepNo = ""
        dtPlanDate = "1900-01-01"
        dtMBLSaveDate = "1900-01-01"
        dtMBLAddDate = "1900-01-01"
        ' This ID sits among date and text fields but follows the link-ID rule and resets to -1. A
        ' new ID field added here must pick -1 or 0 the same way, or blank checks will not match.
        lOMSLSOrderID = -1
        strPOSONO = ""
        dtETDDate = "1900-01-01"
        dtETADate = "1900-01-01"
        strWMSNote = ""
        strBookingNote = ""
        strCustomsNote = ""
        strTrkNote = ""
        strTepNote = ""
        lHBLPayType = 0
        lTradeModeType = 0
        lCargoType = 0
        dtFlightDate = "1900-01-01"
        lTransType = 0
        ' This index resets to 0, unlike the -1 used for IDs. A 0 here may not be told apart from
        ' a real first index.
        lHBLObjIdx = 0
        strHBLSalesNo = ""
        dtEDISendDate = "1900-01-01"
        strCusPerNo = ""
        strHOPNo = ""
        strOPDepNo = ""
        strWearHouseNo = ""
        dtETD = "1900-01-01"
        dtETA = "1900-01-01"
        strOPDep1No = ""
        lOrderFlag = 0
        strOrderPerNo = ""
        lDeleteFlag = 0
        dtDeleteDate = "1900-01-01"
        strDeletePersonNo = ""
        strCustomRelPerNo = ""
        dtCustomRelDate = "1900-01-01"
        strOPSessionNo = ""
        lSuperFlag = 0
        dtDeliveryDate = "1900-01-01"
        ' lRadomFile and lRadomFileFlag (below) both reset to 0, so neither keeps a value from the
        ' previous record.
        lRadomFile = 0
        cPreQty = 0
        cPreWT = 0
        cPreVol = 0
        lPreFlag = 0
        strShipNote = ""
        strSPNote = ""
        strHBLFeeNote = ""
        lRemQty = 0
        lCustomRelFlag = 0
        lPlanFlag = 0
        strPlanPerNo = ""
        lLineFlag = 0
        lArrCargoType = 0
        lInsurance = 0
        cSmallNum = 0
        lOverType = 0
        cPreFeeWeightCount = 0
        lRadomFileFlag = 0
        lisCon = 0
        lisTruck = 0
        lisDanger = 0
        lisCustom = 0
        lisAbroadTruck = 0
        lisStock = 0
        lCODFlag = 0
        dtCODDate = "1900-01-01"
        strVessleName = ""
        strShiprevotionNo = ""
        strSmallPackageNo = ""
        lHReceiptFlag = 0
        dtHReceiptDate = "1900-01-01"
        strHReceiptNo = ""
        lFinancialOKflag = 0
        dtFinancialOKDate = "1900-01-01"
        strFinancialOKPerSonNo = ""
        lImExTypes = 0
        lAirSeaTypes = 0
        lFCLFlag = 0
        lMode = 0
        strVoyage = ""
        strCarrierName = ""
        strCarrierNo = ""
        cWMCount = 0
        dtATADate = "1900-01-01"
        dtChangeDocDate = "1900-01-01"
        dtReservationDate = "1900-01-01"
        dtArrivalNoticeDate = "1900-01-01"
        dtBookingDate = "1900-01-01"
        strShipperName = ""
        strShipperNo = ""
        strCustomerName = ""
        strCustomerNo = ""
        strDSVPIC = ""
        strAgentName = ""
        strAgentNo = ""
        strReservationPersonName = ""
        strEMail = ""
        lReservationFlag = 0
        lChangeDocFlag = 0
        strChangeDocPersonNo = ""
        lAppKPFlag = 0
        dtAppKPDate = "1900-01-01"
        strAppKPName = ""
        lKPFlag = 0
        dtKPDate = "1900-01-01"
        strKPPersonNo = ""
        lChkAccFlag = 0
        dtChkAccDate = "1900-01-01"
        strChkAccPersonNo = ""
        lOPFeeFlag = 0
        cChgFeeAmount = 0
        lAllowInvoFlag = 0
        dtAllowInvoDate = "1900-01-01"
        strAllowInvoPersonNo = ""
        strCusBLCode = ""
        lAllowOrderFlag = 0
        dtAllowOrderDate = "1900-01-01"
        strAllowOrderPersonNo = ""
        lOrderIngFlag = 0
        dtOrderIngDate = "1900-01-01"
        strOrderIngPersonNo = ""
        lInvoIngFlag = 0
        dtInvoIngDate = "1900-01-01"
        strInvoIngPersonNo = ""
        strJobOperator = ""
        lCNRemarks1 = 0
        lChannel = 0
        strConsolID = ""
        strFullNameShipperName = ""
        strFullNameShipperNo = ""
        strCNRemarks2 = ""
        lReturnFlag = 0
        dtReturnDate = "1900-01-01"
        strReturnPersonNo = ""
        strReservationPersonNo = ""
        strArrivalNoticePersonNo = ""
        lMailCount = 0
        lMatchFlag = 0
        dtMatchDate = "1900-01-01"
        strMatchPersonNo = ""
        dtJOBOperDate = "1900-01-01"
        strCusMLCode = ""
        strShipCompanyNo = ""
        lHPayWayNo = 0
        lHbillPort = 0
        strContractNo = ""
        strHTradeCorpNo = ""
        strHOwnCorpNo = ""
        strHAgentNo = ""
        strDestCorpNo = ""
        strHTransTeam = ""
        lHPreferential = 0
        strHTradeModeNo = ""
        strHCutModeNo = ""
        strHOriginCode = ""
        dtHTxtBLDate = "1900-01-01"
        lJoabBox = 0
        strJoabBoxCheck = ""
        strCosetAddress = ""
        dtCosetDate = "1900-01-01"
        dtCancelDate = "1900-01-01"
        dtAvoidBoxDate = "1900-01-01"
        strTradeAreadNo = ""
        strTradeCountryNo = ""
        dtSigningDate = "1900-01-01"
        strPackageNo = ""
        lFreeDateType = 0
        lHbBusinessType = 0
        lOrderSDFlag = 0
        lMTSDFlag = 0
        ' The last assignment. A field added to the class but left out of this list keeps its old
        ' value through a clear, and SetDefaultNew then starts new objects with stale data.
        lTrkConSDFlag = 0
    End Sub
    ''' <summary>
    ''' New objects start from the same blank state that ClearData produces.
    ''' </summary>
    Private Sub SetDefaultNew()
        ' Through ClearData, a new object starts in SysNull. ChangeObjStatus then leaves it there
        ' on each edit until a save or load sets another status.
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Called when a property setter really changes a value. A loaded record (SysLoad) becomes
    ''' SysUpdate so that the next save issues an update.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' The Select has no Case Else, so a status outside the four listed values passes through
        ' unchanged. Example: from SysLoad, the first edit gives SysUpdate. A second edit finds
        ' SysUpdate and does nothing, so repeated edits leave one pending update.
        Select Case lObjStatus
            ' Nothing to do here. A new record is still inserted whole on save, and a record
            ' already marked changed stays changed.
            Case SysObjStatusConstants.SysNull, _
                SysObjStatusConstants.SysUpdate
            Case SysObjStatusConstants.SysLoad
                ' Only this case writes lObjStatus. The move from SysLoad is one-way, and nothing
                ' in this method sets the status back to SysLoad.
                lObjStatus = SysObjStatusConstants.SysUpdate
            ' Later edits do not turn a record marked SysDelete back into an update.
            Case SysObjStatusConstants.SysDelete
        End Select
    End Sub
End Class
