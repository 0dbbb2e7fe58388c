' Builds a port EDI XML document for one order bill, either a booking instruction (type 100) or an
' export declaration (type 200), and returns it as a string. GetXMBooking picks the set and record
' element names, loads the bill through SvcCBWholeBill, then calls the section builders one after
' another, each appending one section under the record element. Every builder writes through
' SysAddItem and SysAddAttri. Several builders resolve master-data codes by loading MTMaintain or
' MTContainerType objects, or by querying container tables through G_objService. The module-level
' conBase and conRoot carry the chosen element names from the type switch to the record
' construction.
Option Explicit On

Imports AWSvcMain.SvcCBWholeBill
Imports CalvoBex.SysConst
Imports AWSvcMain
Imports ADODB
Imports System

Imports System.Xml

Module modXiaMen

    ''' <summary>
    ''' Name of the outer set element, assigned by GetXMBooking on each call; being module-level,
    ''' its value persists between calls.
    ''' </summary>
    Public conBase As String

    ''' <summary>
    ''' Name of the per-bill record element created under the set element; assigned in the same
    ''' Select Case as conBase, before it is read.
    ''' </summary>
    Public conRoot As String

    'Return Object To BLL
    Function GetXMBooking(ByVal lType As Long, ByVal strOBLIDs As String, ByRef strFileName As String)
        Dim rootNode As XmlElement
        Dim objDoc As New XmlDocument

        Dim oOBL As New AWSvcMain.SvcCBWholeBill
        ' lType selects the document kind: 100 and 200 each set both element names and a root
        ' carrying an x-schema namespace attribute. The same lType is passed on to SvcReferenceNo
        ' and SvcEquipmentDetailSet, which vary their output on it.
        Select Case lType
            Case 100 ' 订舱单
                conBase = "XIAPENBookingInstructionSet"
                conRoot = "XIAPENBookingInstruction"
                rootNode = objDoc.CreateElement(conBase)
                SysAddAttri(objDoc, rootNode, "xmlns", "x-schema:XIAPENBookingInstruction.xml")
            Case 200 ' 装货单
                conBase = "XIAPENExportDeclarationSet"
                conRoot = "XIAPENExportDeclaration"
                rootNode = objDoc.CreateElement(conBase)
                SysAddAttri(objDoc, rootNode, "xmlns", "x-schema:XIAPENExportDeclaration.xml")
        End Select
        ' The service is attached before loading, the same order each master-data lookup below
        ' follows.
        oOBL.SetService(G_objService)
        ' When loading fails, no record element is built, the set element is returned without
        ' children, and strFileName is untouched.
        If oOBL.LoadFromDB(strOBLIDs) Then
            Dim oSgNode As XmlElement
            oSgNode = objDoc.CreateElement(conRoot)
            ' instructionIndex is fixed at 1 as exactly one bill is written per document;
            ' instructionType is always F.
            SysAddAttri(objDoc, oSgNode, "instructionIndex", "1")
            SysAddAttri(objDoc, oSgNode, "instructionType", "F")

            ' Each call appends its section as the next child of oSgNode, so the order of these
            ' calls is the order of sections in the output.
            SvcVessel(objDoc, oSgNode, oOBL)
            SvcCarrier(objDoc, oSgNode, oOBL)
            SvcForwarder(objDoc, oSgNode, oOBL)

            SvcFreightDescription(objDoc, oSgNode, oOBL)
            SvcPosition(objDoc, oSgNode, oOBL)
            SvcMiscellaneousDescription(objDoc, oSgNode, oOBL)
            SvcReferenceNo(objDoc, oSgNode, oOBL, lType)
            SvcItemSet(objDoc, oSgNode, oOBL)
            SvcEquipmentBookingSet(objDoc, oSgNode, oOBL)
            SvcEquipmentDetailSet(objDoc, oSgNode, oOBL, lType)
            SvcPartySet(objDoc, oSgNode, oOBL)
            SvcRemark(objDoc, oSgNode, oOBL)

            rootNode.AppendChild(oSgNode)

            If Len(oOBL.Obj_OrderBill.DRCode) > 0 Then
                strFileName = oOBL.Obj_OrderBill.DRCode & ".xml"
            End If
        End If

        ' The declaration node is appended before the root so it is the first child and leads the
        ' InnerXml text.
        objDoc.AppendChild(objDoc.CreateProcessingInstruction("xml", "version=""1.0"" encoding=""GB2312"""))
        objDoc.AppendChild(rootNode)
        GetXMBooking = objDoc.InnerXml

    End Function
    '*******************************************
    Private Sub SysAddAttri(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByVal strName As String, ByVal strValue As String)
        ' Creates the attribute from the owning document and appends it to oRoot; the value is set
        ' through InnerText, so markup characters are escaped when serialized.
        Dim myAttri As XmlAttribute
        myAttri = oXML.CreateAttribute(strName)
        myAttri.InnerText = strValue
        oRoot.Attributes.Append(myAttri)
    End Sub
    '*************************************************
    Private Function SysAddItem(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByVal strName As String, ByVal strValue As String) As XmlElement
        Dim myElement As XmlElement

        ' Creates a child element with text strValue under oRoot and returns it so callers can
        ' nest further elements under it; an empty strValue yields an empty container element.
        myElement = oXML.CreateElement(strName)
        myElement.InnerText = strValue
        oRoot.AppendChild(myElement)
        SysAddItem = myElement

    End Function
    '**************************************************************************
    Private Sub SvcVessel(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As AWSvcMain.SvcCBWholeBill)

        Dim rootNode As XmlElement
        Dim oMT As MTMaintain
        Dim strT As String

        oMT = New AWSvcMain.MTMaintain
        oMT.MaintainType = CommonConst.MT_VESSEL
        oMT.SetService(G_objService)
        ' The vessel master record is looked up by the bill's VessleNo; its StandarCode, MainName
        ' and SubName become the code, English name and Chinese name.
        oMT.LoadFromDB(oOBL.Obj_OrderBill.VessleNo)

        rootNode = SysAddItem(oXML, oRoot, "vessel", "")
        SysAddItem(oXML, rootNode, "vesselCode", oMT.StandarCode)
        SysAddItem(oXML, rootNode, "vesselEnglishName", oMT.MainName)
        SysAddItem(oXML, rootNode, "vesselChineseName", oMT.SubName)
        strT = oOBL.Obj_OrderBill.Voyage
        ' Voyages of length 0 or 1 are written as-is; longer ones lose their first two characters,
        ' e.g. "AB045" has length 5, so Right(strT, 3) gives "045".
        If Len(strT) < 2 Then
            SysAddItem(oXML, rootNode, "vesselVoyage", oOBL.Obj_OrderBill.Voyage)
        Else
            SysAddItem(oXML, rootNode, "vesselVoyage", Right(strT, Len(strT) - 2))
        End If

    End Sub
    '****************************************************************************************************
    Private Sub SvcCarrier(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As AWSvcMain.SvcCBWholeBill)
        Dim rootNode As XmlElement
        Dim oMT As MTMaintain

        oMT = New AWSvcMain.MTMaintain
        oMT.MaintainType = CommonConst.MT_CARRIER
        oMT.SetService(G_objService)
        ' Same lookup pattern as the vessel, with MT_CARRIER and the bill's CarrierNo; only the
        ' code and SubName are written.
        oMT.LoadFromDB(oOBL.Obj_OrderBill.CarrierNo)
        rootNode = SysAddItem(oXML, oRoot, "carrier", "")
        SysAddItem(oXML, rootNode, "carrierCode", oMT.StandarCode)
        SysAddItem(oXML, rootNode, "carrierName", oMT.SubName)

    End Sub
    '*************************************************************************************
    Private Sub SvcForwarder(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As AWSvcMain.SvcCBWholeBill)
        Dim rootNode As XmlElement

        ' Every forwarder field is a literal, so this section is identical for every bill
        ' regardless of oOBL.
        rootNode = SysAddItem(oXML, oRoot, "forwarder", "")
        SysAddItem(oXML, rootNode, "forwarderCode", "FSTH")
        SysAddItem(oXML, rootNode, "forwarderEnglishName", "Example Freight Services Co.,Ltd. Port Branch")
        SysAddItem(oXML, rootNode, "forwarderChineseName", "示例货运服务有限公司口岸分公司")
        SysAddItem(oXML, rootNode, "forwarderContact", "王明")
        SysAddItem(oXML, rootNode, "forwarderTelphone", "5550100")
        SysAddItem(oXML, rootNode, "forwarderFAX", "5550101")
        SysAddItem(oXML, rootNode, "forwarderEMail", "contact@forwarder.example")

    End Sub
    '*************************************************************************************
    Private Sub SvcFreightDescription(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As AWSvcMain.SvcCBWholeBill)
        Dim rootNode As XmlElement

        rootNode = SysAddItem(oXML, oRoot, "freightDescription", "")
        ' Prepaid, collect and third-party map to P, C and A; any other MstPayModeType adds no
        ' wayOfPayment attribute at all.
        Select Case oOBL.Obj_OrderBill.MstPayModeType
            Case CommonConst.PAY_PREPAID
                SysAddAttri(oXML, rootNode, "wayOfPayment", "P")
            Case CommonConst.PAY_COLLECT
                SysAddAttri(oXML, rootNode, "wayOfPayment", "C")
            Case CommonConst.PAY_THIRDPARTY
                SysAddAttri(oXML, rootNode, "wayOfPayment", "A")
        End Select
        ' The place-of-payment attributes are always present but empty.
        SysAddAttri(oXML, rootNode, "placeOfPaymentCode", "")
        SysAddAttri(oXML, rootNode, "placeOfPaymentName", "")

    End Sub
    '********************************************************************************
    Private Sub SvcPosition(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As AWSvcMain.SvcCBWholeBill)
        Dim rootNode As XmlElement
        Dim subNode As XmlElement
        Dim oMT As AWSvcMain.MTMaintain

        rootNode = SysAddItem(oXML, oRoot, "position", "")
        subNode = SysAddItem(oXML, rootNode, "loadingPort", "")
        ' Loading port, place of issue and place of acceptance are fixed to the Xiamen code and
        ' name, independent of the bill.
        SysAddItem(oXML, subNode, "loadingPortCode", "CNXIA")
        SysAddItem(oXML, subNode, "loadingPortName", "XIAMEN")
        subNode = SysAddItem(oXML, rootNode, "placeOfIssue", "")
        SysAddItem(oXML, subNode, "placeOfIssueCode", "CNXIA")
        SysAddItem(oXML, subNode, "placeOfIssueName", "XIAMEN")
        subNode = SysAddItem(oXML, rootNode, "placeOfAcceptance", "")
        SysAddItem(oXML, subNode, "placeOfAcceptanceCode", "CNXIA")
        SysAddItem(oXML, subNode, "placeOfAcceptanceName", "XIAMEN")

        ' One MTMaintain of type MT_PORT is reused for three lookups; each LoadFromDB replaces the
        ' loaded port, so every read must come before the next load.
        oMT = New AWSvcMain.MTMaintain
        oMT.MaintainType = CommonConst.MT_PORT
        oMT.SetService(G_objService)
        oMT.LoadFromDB(oOBL.Obj_DisVslvoyage.DischargePortNo)
        subNode = SysAddItem(oXML, rootNode, "nextCallingPort", "")
        SysAddItem(oXML, subNode, "nextCallingPortCode", oMT.StandarCode)
        SysAddItem(oXML, subNode, "nextCallingPortName", oMT.MainName)

        ' The discharge port comes from Obj_Port.MiddlePortNo, while nextCallingPort above used
        ' Obj_DisVslvoyage.DischargePortNo.
        oMT.LoadFromDB(oOBL.Obj_Port.MiddlePortNo)
        subNode = SysAddItem(oXML, rootNode, "dischargePort", "")
        SysAddItem(oXML, subNode, "dischargePortCode", oMT.StandarCode)
        SysAddItem(oXML, subNode, "dischargePortName", oMT.MainName)

        ' No new load happens here, so placeOfDelivery carries the same code and name as
        ' dischargePort.
        subNode = SysAddItem(oXML, rootNode, "placeOfDelivery", "")
        SysAddItem(oXML, subNode, "placeOfDeliveryCode", oMT.StandarCode)
        SysAddItem(oXML, subNode, "placeOfDeliveryName", oMT.MainName)

        oMT.LoadFromDB(oOBL.Obj_Port.DeliveryPortNo)
        subNode = SysAddItem(oXML, rootNode, "finalDestination", "")
        SysAddItem(oXML, subNode, "finalDestinationCode", oMT.StandarCode)
        SysAddItem(oXML, subNode, "finalDestinationName", oMT.MainName)

    End Sub
    '*************************************************************************************
    Private Sub SvcMiscellaneousDescription(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As AWSvcMain.SvcCBWholeBill)
        Dim rootNode As XmlElement
        Dim subNode As XmlElement
        Dim strT As String

        rootNode = SysAddItem(oXML, oRoot, "miscellaneousDescription", "")

        ' TransModeType 0 to 8 maps to C1 through C6, then D1 through D3, and 9 maps to an empty
        ' code; e.g. 6 gives D1.
        Select Case oOBL.Obj_OrderBill.TransModeType
            Case 0
                strT = "C1"
            Case 1
                strT = "C2"
            Case 2
                strT = "C3"
            Case 3
                strT = "C4"
            Case 4
                strT = "C5"
            Case 5
                strT = "C6"
            Case 6
                strT = "D1"
            Case 7
                strT = "D2"
            Case 8
                strT = "D3"
            Case 9
                strT = ""
        End Select


        subNode = SysAddItem(oXML, rootNode, "serviceType", "")
        SysAddAttri(oXML, subNode, "serviceTypeCode", strT)
        ' The readable service name comes from CO_ConvertToString with OBTransModeType_Begin and
        ' the same TransModeType, so the code and name are derived from one value.
        SysAddAttri(oXML, subNode, "serviceTypeName", G_objService.CO_ConvertToString(OBTransModeType_Begin, oOBL.Obj_OrderBill.TransModeType))

        subNode = SysAddItem(oXML, rootNode, "tradeTerm", "")
        ' The trade term is fixed to FOB and the original bill count to 3 for every bill.
        SysAddAttri(oXML, subNode, "tradeTermCode", "FOB")
        SysAddAttri(oXML, subNode, "tradeTermName", "FOB")

        SysAddItem(oXML, rootNode, "originalBLQuantity", "3")

    End Sub
    '*************************************************************
    Private Sub SvcReferenceNo(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As AWSvcMain.SvcCBWholeBill, ByVal lType As Integer)
        Dim rootNode As XmlElement

        rootNode = SysAddItem(oXML, oRoot, "referenceNo", "")
        ' BookingConfirmationNO is written only for type 200, from SubOrderBillCode; BLNO is
        ' written for both types and is the same DRCode that names the output file.
        If lType = 200 Then
            SysAddItem(oXML, rootNode, "BookingConfirmationNO", oOBL.Obj_OrderBill.SubOrderBillCode)
        End If
        SysAddItem(oXML, rootNode, "BLNO", oOBL.Obj_OrderBill.DRCode)

    End Sub
    '************************************************
    Private Sub SvcItemSet(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As AWSvcMain.SvcCBWholeBill)
        Dim rootNode As XmlElement
        Dim subNode As XmlElement


        ' A single item with index 0 summarizes the whole bill, with its cargo totals taken from
        ' Obj_Quantity rather than per-container rows.
        rootNode = SysAddItem(oXML, oRoot, "itemSet", "")
        rootNode = SysAddItem(oXML, rootNode, "item", "")
        SysAddAttri(oXML, rootNode, "itemIndex", "0")

        subNode = SysAddItem(oXML, rootNode, "itemNetWeight", "")
        ' Net and gross weight both take Obj_Quantity.WeightCount in KGS, converted to text
        ' implicitly when passed as the string argument.
        SysAddAttri(oXML, subNode, "itemWeightNum", oOBL.Obj_Quantity.WeightCount)
        SysAddAttri(oXML, subNode, "itemWeightUnit", "KGS")
        subNode = SysAddItem(oXML, rootNode, "itemGrossWeight", "")
        SysAddAttri(oXML, subNode, "itemWeightNum", oOBL.Obj_Quantity.WeightCount)
        SysAddAttri(oXML, subNode, "itemWeightUnit", "KGS")

        subNode = SysAddItem(oXML, rootNode, "itemMeasurement", "")
        SysAddAttri(oXML, subNode, "measurementNum", CStr(oOBL.Obj_Quantity.VolumnCount))
        SysAddAttri(oXML, subNode, "measurementUnitCode", "M3")
        SysAddAttri(oXML, subNode, "measurementUnitName", "M3")

        subNode = SysAddItem(oXML, rootNode, "itemPackage", "")
        SysAddAttri(oXML, subNode, "packageNum", oOBL.Obj_Quantity.QuantityCount)
        SysAddAttri(oXML, subNode, "packageUnitCode", oOBL.Obj_Quantity.PackageNo)
        SysAddAttri(oXML, subNode, "packageUnitName", oOBL.Obj_Quantity.Package)

        ' The short description is the Obj_Quantity CargoNameC; the detail description and marks
        ' come from Obj_CargoName.
        SysAddItem(oXML, rootNode, "itemShortDescription", oOBL.Obj_Quantity.CargoNameC)
        SysAddItem(oXML, rootNode, "itemDetailDescription", oOBL.Obj_CargoName.CargoName)
        SysAddItem(oXML, rootNode, "itemMarkDescription", oOBL.Obj_CargoName.Mark)

    End Sub
    '**********************************************
    Private Sub SvcEquipmentBookingSet(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As AWSvcMain.SvcCBWholeBill)
        Dim rootNode As XmlElement
        Dim subNode As XmlElement
        Dim oMT As AWSvcMain.MTMaintain
        Dim rsTemp As ADODB.Recordset

        rootNode = SysAddItem(oXML, oRoot, "equipmentBookingSet", "")

        oMT = New AWSvcMain.MTMaintain
        oMT.MaintainType = CommonConst.MT_CONTAINERTYPE
        oMT.SetService(G_objService)

        ' One equipmentBooking element is written per SvcOrderContainer row of this OrderBillID;
        ' with no rows the set element stays empty. The ID is concatenated into the SQL text.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * from SvcOrderContainer Where OrderBillID=" & CStr(oOBL.Obj_OrderBill.OrderBillID), False)
        Do Until rsTemp.EOF
            subNode = SysAddItem(oXML, rootNode, "equipmentBooking", "")
            ' The container-type code is split by position: e.g. a StandarCode of "22G1" gives
            ' size "22" from the left two characters and type "G1" from the right two.
            oMT.LoadFromDB(G_objService.SB_MyTrim(rsTemp.Fields("ContainerTypeNo").Value))
            SysAddAttri(oXML, subNode, "equipmentType", Right(oMT.StandarCode, 2))
            SysAddAttri(oXML, subNode, "equipmentSize", Left(oMT.StandarCode, 2))
            SysAddAttri(oXML, subNode, "equipmentQuty", G_objService.SB_MyTrim(rsTemp.Fields("ContainerCount").Value))
            rsTemp.MoveNext()
        Loop
        rsTemp.Close()

    End Sub
    '*********************************************************************************************************
    Private Sub SvcEquipmentDetailSet(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As AWSvcMain.SvcCBWholeBill, ByVal lType As Integer)
        Dim rootNode As XmlElement
        Dim subNode As XmlElement
        Dim oMT As AWSvcMain.MTContainerType
        Dim rsTemp As ADODB.Recordset

        rsTemp = New ADODB.Recordset
        oMT = New AWSvcMain.MTContainerType
        oMT.SetService(G_objService)
        ' For type 100 only an empty equipmentDetailSet is written, since container numbers and
        ' seals are read only for type 200; any other type adds no element.
        If lType = 100 Then
            SysAddItem(oXML, oRoot, "equipmentDetailSet", "")
        ElseIf lType = 200 Then
            rootNode = SysAddItem(oXML, oRoot, "equipmentDetailSet", "")

            ' One equipmentDetail per SvcConBill row; the MTContainerType reloaded for each row
            ' supplies the size and type split and the tare weight from ConWeight.
            rsTemp = G_objService.DB_ExecSelectSQL("Select * from SvcConBill Where OrderBillID=" & CStr(oOBL.Obj_OrderBill.OrderBillID), False)
            Do Until rsTemp.EOF
                subNode = SysAddItem(oXML, rootNode, "equipmentDetail", "")
                oMT.LoadFromDB(G_objService.SB_MyTrim(rsTemp.Fields("ContainerTypeNo").Value))
                SysAddAttri(oXML, subNode, "equipmentNO", G_objService.SB_MyTrim(rsTemp.Fields("ContainerCode").Value))
                SysAddAttri(oXML, subNode, "equipmentSealNO", G_objService.SB_MyTrim(rsTemp.Fields("SealCode").Value))
                SysAddAttri(oXML, subNode, "equipmentSize", Left(oMT.StandarCode, 2))
                SysAddAttri(oXML, subNode, "equipmentType", Right(oMT.StandarCode, 2))
                SysAddAttri(oXML, subNode, "packageNum", G_objService.SB_MyVal(rsTemp.Fields("TotalQty").Value))
                SysAddAttri(oXML, subNode, "measurementNum", G_objService.SB_MyVal(rsTemp.Fields("TotalVol").Value))
                ' Gross and net weight both come from the row's TotalWt, and the EFL status is
                ' always F.
                SysAddAttri(oXML, subNode, "equipmentGrossWeight", G_objService.SB_MyVal(rsTemp.Fields("TotalWt").Value))
                SysAddAttri(oXML, subNode, "equipmentNetWeight", G_objService.SB_MyVal(rsTemp.Fields("TotalWt").Value))
                SysAddAttri(oXML, subNode, "equipmentTareWeight", G_objService.SB_MyVal(oMT.ConWeight))
                SysAddAttri(oXML, subNode, "equipmentEFLStatus", "F")
                rsTemp.MoveNext()
            Loop
            rsTemp.Close()
        End If


    End Sub
    '****************************************************************************************
    Private Sub SvcPartySet(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As AWSvcMain.SvcCBWholeBill)
        Dim rootNode As XmlElement
        Dim subNode As XmlElement
        Dim oMT As AWSvcMain.MTMaintain

        ' The record loaded here uses MaintainType MT_CARRIER keyed by
        ' Obj_Customer.FixConsigneeNo, and its MainName is written as the shipper's Chinese name.
        oMT = New AWSvcMain.MTMaintain
        oMT.MaintainType = CommonConst.MT_CARRIER
        oMT.SetService(G_objService)
        oMT.LoadFromDB(oOBL.Obj_Customer.FixConsigneeNo)


        rootNode = SysAddItem(oXML, oRoot, "partySet", "")
        subNode = SysAddItem(oXML, rootNode, "partyShipper", "")
        ' The shipper code comes from the customer record and the English name from Obj_Shipper;
        ' consignee and notify party are single text elements with no sub-structure.
        SysAddItem(oXML, subNode, "partyShipperCode", oOBL.Obj_Customer.CustomerCode)
        SysAddItem(oXML, subNode, "partyShipperChineseName", oMT.MainName)
        SysAddItem(oXML, subNode, "partyShipperEnglishName", oOBL.Obj_Shipper.Shipper)

        SysAddItem(oXML, rootNode, "partyConsignee", oOBL.Obj_Shipper.Consignee)
        SysAddItem(oXML, rootNode, "partyNotify1", oOBL.Obj_Shipper.Notifier)
    End Sub
    '***********************************************
    Private Sub SvcRemark(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As AWSvcMain.SvcCBWholeBill)
        Dim rootNode As XmlElement

        ' The master bill note becomes the text of a single remark element, the last section of
        ' the record.
        rootNode = SysAddItem(oXML, oRoot, "remark", oOBL.Obj_OrderBill.MBLNote)
    End Sub

End Module
