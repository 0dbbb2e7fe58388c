' Builds one XML document from a master bill (SvcCBWholeBill) and a house bill (SvcCBPartBill),
' each loaded from the database by ID. lType 300 gives a booking instruction set and 400 gives an
' export declaration set. GetXMLCLBooking picks the root names, loads both bills and calls the Svc
' section writers in a fixed order, and that order becomes the order of the child elements under
' the single instruction element. Every writer builds its nodes through SysAddItem and SysAddAttri
' and does its lookups through the shared G_objService, which must already be set, as
' SysEDI.SetService does. The caller gets InnerXml back, and strFileName is set from the house
' bill code.
Imports AWSvcMain.SvcCBWholeBill
Imports AWSvcMain.SvcCBPartBill
Imports CalvoBex.SysConst
Imports System.Xml


Module modXiaMenLCL

    ''' <summary>
    ''' Returns the document as a string. If the master bill fails to load, the result holds only
    ''' the declaration and an empty root, and strFileName is left unchanged. If only the house bill
    ''' fails, no instruction element is added, but strFileName can still be set from whatever
    ''' BLCode the house bill object holds.
    ''' </summary>
    Public Function GetXMLCLBooking(ByVal lType As Long, ByVal strOBLIDs As String, _
                    ByVal strHBLIDs As String, ByRef strFileName As String) As Object
        Dim i As Integer
        Dim oRoot As XmlElement
        Dim oOBLElement As XmlElement
        Dim oHBLElement As XmlElement
        Dim oXML As New XmlDocument
        Dim oOBL As New SvcCBWholeBill
        Dim oHBL As New SvcCBPartBill

        ' conBase names the set-level root and conRoot the per-instruction element. These are
        ' shared values assigned here on each call. Only 300 and 400 create oRoot.
        Select Case lType
            Case 300
                conBase = "XIAPENBookingInstructionSet"
                conRoot = "XIAPENBookingInstruction"
                oRoot = oXML.CreateElement(conBase)
                SysAddAttri(oXML, oRoot, "xmlns", "x-schema:XIAPENBookingInstruction.xml")
            Case 400
                conBase = "XIAPENExportDeclarationSet"
                conRoot = "XIAPENExportDeclaration"
                oRoot = oXML.CreateElement(conBase)
                SysAddAttri(oXML, oRoot, "xmlns", "x-schema:XIAPENExportDeclaration.xml")
        End Select

        oOBL.SetService(G_objService)
        oHBL.SetService(G_objService)
        ' The instruction element is built only when both loads succeed, so a document never
        ' contains half of an instruction.
        If oOBL.LoadFromDB(strOBLIDs) Then
            If oHBL.LoadFromDB(strHBLIDs) Then
                oOBLElement = oXML.CreateElement(conRoot)
                SysAddAttri(oXML, oOBLElement, "instructionIndex", "1")

                ' InstructionType
                If oOBL.Obj_OrderBill.DRCode = oHBL.Obj_HBill.BLCode Then
                    ' The instruction type is "A" when the master DRCode equals the house BLCode,
                    ' and "L" otherwise. The value of i is handed to SvcReferenceNo as lMstType,
                    ' where 0 adds a BLNO-A element. For example, DRCode "M1" with BLCode "H1"
                    ' gives "L" and BLNO-A "M1". Equal codes give "A" and no BLNO-A.
                    SysAddAttri(oXML, oOBLElement, "instructionType", "A")
                    i = 1
                Else
                    SysAddAttri(oXML, oOBLElement, "instructionType", "L")
                    i = 0
                End If

                ' Each writer appends to oOBLElement, so reordering these calls reorders the
                ' sections in the output. The first five sections read the master bill and the
                ' rest mix master and house data.
                SvcVessel(oXML, oOBLElement, oOBL)
                SvcCarrier(oXML, oOBLElement, oOBL)
                SvcForwarder(oXML, oOBLElement, oOBL)
                SvcFreightDescription(oXML, oOBLElement, oOBL)
                SvcPosition(oXML, oOBLElement, oOBL)

                SvcMiscellaneousDescription(oXML, oOBLElement, oHBL)
                SvcReferenceNo(oXML, oOBLElement, oHBL, oOBL.Obj_OrderBill.DRCode, lType, i)
                SvcItemSet(oXML, oOBLElement, oHBL)
                SvcEquipmentBookingSet(oXML, oOBLElement, oOBL)
                SvcEquipmentDetailSet(oXML, oOBLElement, oOBL, lType)
                SvcPartySet(oXML, oOBLElement, oHBL)

                SvcRemark(oXML, oOBLElement, oOBL)

            End If
            If Not oOBLElement Is Nothing Then oRoot.AppendChild(oOBLElement)
            ' The file name is the house bill code plus ".xml", for example "H1" gives "H1.xml".
            ' An empty code keeps the caller's previous name.
            If Len(oHBL.Obj_HBill.BLCode) > 0 Then
                strFileName = oHBL.Obj_HBill.BLCode & ".xml"
            End If
        End If

        ' The declaration is appended before the root so that it comes first in InnerXml.
        oXML.AppendChild(oXML.CreateProcessingInstruction("xml", "version=""1.0"" encoding=""GB2312"""))
        oXML.AppendChild(oRoot)
        GetXMLCLBooking = oXML.InnerXml
    End Function

    ''' <summary>
    ''' The value is assigned through InnerText, so the XML library escapes any markup characters
    ''' when the document is serialised.
    ''' </summary>
    Private Sub SysAddAttri(ByRef oXML As XmlDocument, _
                                   ByRef oRoot As XmlElement, _
                                   ByVal strName As String, _
                                   ByVal strValue As String)
        Dim oAttri As XmlAttribute

        oAttri = oXML.CreateAttribute(strName)
        oAttri.InnerText = strValue
        oRoot.Attributes.Append(oAttri)

    End Sub

    ''' <summary>
    ''' Returns the new child so that callers can nest further items under it. Passing "" produces
    ''' an empty element that serves as a container.
    ''' </summary>
    Private Function SysAddItem(ByRef oXML As XmlDocument, _
                                   ByRef oRoot As XmlElement, _
                                   ByVal strName As String, _
                                   ByVal strValue As String) As XmlElement
        SysAddItem = oXML.CreateElement(strName)
        SysAddItem.InnerText = strValue
        oRoot.AppendChild(SysAddItem)
    End Function

    Private Sub SvcVessel(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, _
                                ByRef oOBL As SvcCBWholeBill)
        Dim oElement As XmlElement
        Dim oMaintain As New AWSvcMain.MTMaintain

        ' MaintainType is set before SetService and LoadFromDB. The vessel's StandarCode, MainName
        ' and SubName fill the three name and code items below.
        With oMaintain
            .MaintainType = MaintainTypeConstants.MdShip
            .SetService(G_objService)
            .LoadFromDB(oOBL.Obj_OrderBill.VessleNo)
        End With

        oElement = SysAddItem(oXML, oRoot, "vessel", "")
        SysAddItem(oXML, oElement, "vesselCode", oMaintain.StandarCode)
        SysAddItem(oXML, oElement, "vesselEnglishName", oMaintain.MainName)
        SysAddItem(oXML, oElement, "vesselChineseName", oMaintain.SubName)

        Dim strVoyage As String

        strVoyage = oOBL.Obj_OrderBill.Voyage
        ' A voyage shorter than two characters is written unchanged, because Len - 2 would be
        ' negative. Otherwise the first two characters are dropped, for example "XX012E" becomes "012E".
        If Len(strVoyage) < 2 Then
            SysAddItem(oXML, oElement, "vesselVoyage", oOBL.Obj_OrderBill.Voyage)
        Else
            SysAddItem(oXML, oElement, "vesselVoyage", Right(strVoyage, Len(strVoyage) - 2))
        End If

    End Sub

    Private Sub SvcCarrier(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As SvcCBWholeBill)

        Dim oElement As XmlElement
        Dim oMaintain As New AWSvcMain.MTMaintain

        ' The carrier lookup uses the MdLine type. The carrier name comes from SubName, not
        ' MainName.
        With oMaintain
            'Carrier
            .MaintainType = MaintainTypeConstants.MdLine
            .SetService(G_objService)
            .LoadFromDB(oOBL.Obj_OrderBill.CarrierNo)
        End With

        oElement = SysAddItem(oXML, oRoot, "carrier", "")
        SysAddItem(oXML, oElement, "carrierCode", oMaintain.StandarCode)
        SysAddItem(oXML, oElement, "carrierName", oMaintain.SubName)

    End Sub

    Private Sub SvcForwarder(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As SvcCBWholeBill)


        'Forwarder 可以改为取DB的一个值
        Dim oElement As XmlElement

        ' oOBL is not read here, so every document carries the same fixed forwarder block.
        oElement = SysAddItem(oXML, oRoot, "forwarder", "")
        SysAddItem(oXML, oElement, "forwarderCode", "FSTH")
        SysAddItem(oXML, oElement, "forwarderEnglishName", "Sample Freight Services Inc.")
        SysAddItem(oXML, oElement, "forwarderChineseName", "示例货运服务社")
        SysAddItem(oXML, oElement, "forwarderContact", "王明")
        SysAddItem(oXML, oElement, "forwarderTelphone", "5550100")
        SysAddItem(oXML, oElement, "forwarderFAX", "5550101")
        SysAddItem(oXML, oElement, "forwarderEMail", "contact@forwarder.example")

    End Sub

    Private Sub SvcFreightDescription(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As SvcCBWholeBill)
        Dim oElement As XmlElement

        oElement = SysAddItem(oXML, oRoot, "freightDescription", "")
        ' Pay mode 0 maps to "P", 1 to "C" and 2 to "A". Any other value leaves wayOfPayment out.
        ' The two place-of-payment attributes are always written empty.
        Select Case oOBL.Obj_OrderBill.MstPayModeType
            Case 0
                SysAddAttri(oXML, oElement, "wayOfPayment", "P")
            Case 1
                SysAddAttri(oXML, oElement, "wayOfPayment", "C")
            Case 2
                SysAddAttri(oXML, oElement, "wayOfPayment", "A")
        End Select
        SysAddAttri(oXML, oElement, "placeOfPaymentCode", "")
        SysAddAttri(oXML, oElement, "placeOfPaymentName", "")

    End Sub

    Private Sub SvcPosition(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As SvcCBWholeBill)

        'Position
        Dim oMaintain As AWSvcMain.MTMaintain
        Dim oElement As XmlElement
        Dim oElmtPosi As XmlElement

        ' The loading port, place of issue and place of acceptance are fixed to the same code and
        ' name for every bill.
        oElmtPosi = SysAddItem(oXML, oRoot, "position", "")

        'loadingPort
        oElement = SysAddItem(oXML, oElmtPosi, "loadingPort", "")
        SysAddItem(oXML, oElement, "loadingPortCode", "CNXIA")
        SysAddItem(oXML, oElement, "loadingPortName", "XIAMEN")

        'placeOfIssue
        oElement = SysAddItem(oXML, oElmtPosi, "placeOfIssue", "")
        SysAddItem(oXML, oElement, "placeOfIssueCode", "CNXIA")
        SysAddItem(oXML, oElement, "placeOfIssueName", "XIAMEN")

        'placeOfAcceptance
        oElement = SysAddItem(oXML, oElmtPosi, "placeOfAcceptance", "")
        SysAddItem(oXML, oElement, "placeOfAcceptanceCode", "CNXIA")
        SysAddItem(oXML, oElement, "placeOfAcceptanceName", "XIAMEN")

        'nextCallingPort
        oMaintain = New AWSvcMain.MTMaintain
        oMaintain.MaintainType = MaintainTypeConstants.MdDisPort
        oMaintain.SetService(G_objService)
        oMaintain.LoadFromDB(oOBL.Obj_DisVslvoyage.DischargePortNo)

        ' nextCallingPort comes from the discharge vessel-voyage record's DischargePortNo, not
        ' from the port record.
        oElement = SysAddItem(oXML, oElmtPosi, "nextCallingPort", "")
        SysAddItem(oXML, oElement, "nextCallingPortCode", oMaintain.StandarCode)
        SysAddItem(oXML, oElement, "nextCallingPortName", oMaintain.MainName)

        'Discharge Port
        oMaintain.LoadFromDB(oOBL.Obj_Port.MiddlePortNo)

        oElement = SysAddItem(oXML, oElmtPosi, "dischargePort", "")
        SysAddItem(oXML, oElement, "dischargePortCode", oMaintain.StandarCode)
        SysAddItem(oXML, oElement, "dischargePortName", oMaintain.MainName)

        'placeOfDelivery
        oElement = SysAddItem(oXML, oElmtPosi, "placeOfDelivery", "")
        SysAddItem(oXML, oElement, "placeOfDeliveryCode", oMaintain.StandarCode)
        SysAddItem(oXML, oElement, "placeOfDeliveryName", oMaintain.MainName)

        'finalDestination
        oMaintain.LoadFromDB(oOBL.Obj_Port.DeliveryPortNo)

        ' finalDestination is the only section filled from DeliveryPortNo.
        oElement = SysAddItem(oXML, oElmtPosi, "finalDestination", "")
        SysAddItem(oXML, oElement, "finalDestinationCode", oMaintain.StandarCode)
        SysAddItem(oXML, oElement, "finalDestinationName", oMaintain.MainName)

    End Sub

    Private Sub SvcMiscellaneousDescription(ByRef oXML As XmlDocument, _
                                            ByRef oRoot As XmlElement, _
                                            ByRef oHBL As SvcCBPartBill)
        'miscellaneousDescription
        Dim oElemMisc As XmlElement, oElement As XmlElement
        Dim strTermsCode As String

        oElemMisc = SysAddItem(oXML, oRoot, "miscellaneousDescription", "")

        'serviceType
        Select Case oHBL.Obj_HBill.HTransModeType
            Case 0 ' "CY-CY"
                strTermsCode = "C1"
            Case 1 ' "CY-CFS"
                strTermsCode = "C2"
            Case 2 ' "CFS-CFS"
                strTermsCode = "C3"
            Case 3 ' "CFS-CY"
                strTermsCode = "C4"
            Case 4 ' "CY-DOOR"
                strTermsCode = "C5"
            Case 5 ' "CFS-DOOR"
                strTermsCode = "C6"
            Case 6 ' "Door-CY"
                strTermsCode = "D1"
            Case 7 ' "Door-CFS"
                strTermsCode = "D2"
            Case 8 ' "Door-Door"
                strTermsCode = "D3"
            Case 9 ' "Other"
                strTermsCode = ""
        End Select

        oElement = SysAddItem(oXML, oElemMisc, "serviceType", "")
        SysAddAttri(oXML, oElement, "serviceTypeCode", strTermsCode)
        SysAddAttri(oXML, oElement, "serviceTypeName", G_objService.CO_ConvertToString(AllConstants.HTransMode, oHBL.Obj_HBill.HTransModeType))

        'tradeTerm
        oElement = SysAddItem(oXML, oElemMisc, "tradeTerm", "")
        ' The trade term is always FOB and originalBLQuantity is always "3", whatever the bill
        ' contains.
        SysAddAttri(oXML, oElement, "tradeTermCode", "FOB")
        SysAddAttri(oXML, oElement, "tradeTermName", "FOB")

        'originalBLQuantity
        SysAddItem(oXML, oElemMisc, "originalBLQuantity", "3")

    End Sub

    Private Sub SvcReferenceNo(ByRef oXML As XmlDocument, _
                               ByRef oRoot As XmlElement, _
                               ByRef oHBL As SvcCBPartBill, _
                               ByVal strMstBLCode As String, _
                               ByVal lType As Integer, _
                               ByVal lMstType As Integer)
        Dim oRefNo As XmlElement
        Dim oRst As New ADODB.Recordset

        oRefNo = SysAddItem(oXML, oRoot, "referenceNo", "")

        'BookingConfirmationNO
        If lType = 400 Then
            SysAddItem(oXML, oRefNo, "BookingConfirmationNO", "")
        End If

        SysAddItem(oXML, oRefNo, "BLNO", oHBL.Obj_HBill.BLCode)
        ' lMstType 0 corresponds to instruction type "L" in GetXMLCLBooking. Only then does the
        ' master bill code appear as BLNO-A.
        If lMstType = 0 Then
            SysAddItem(oXML, oRefNo, "BLNO-A", strMstBLCode)
        End If
    End Sub

    Private Sub SvcItemSet(ByRef oXML As XmlDocument, _
                           ByRef oRoot As XmlElement, _
                           ByRef oHBL As SvcCBPartBill)
        Dim oItSet As XmlElement, oItem As XmlElement, oElement As XmlElement

        ' Each house bill yields exactly one item, with index 0, and its totals are taken from
        ' Obj_Quantity. The numeric values are converted to strings when they are passed to
        ' SysAddAttri.
        oItSet = SysAddItem(oXML, oRoot, "itemSet", "")
        oItem = SysAddItem(oXML, oItSet, "item", "")
        SysAddAttri(oXML, oItem, "itemIndex", "0")
        'itemNetWeight
        oElement = SysAddItem(oXML, oItem, "itemNetWeight", "")
        SysAddAttri(oXML, oElement, "itemWeightNum", oHBL.Obj_Quantity.WeightCount)
        SysAddAttri(oXML, oElement, "itemWeightUnit", "KGS")
        'itemGrossWeight
        oElement = SysAddItem(oXML, oItem, "itemGrossWeight", "")
        SysAddAttri(oXML, oElement, "itemWeightNum", oHBL.Obj_Quantity.WeightCount)
        SysAddAttri(oXML, oElement, "itemWeightUnit", "KGS")
        'itemMeasurement
        oElement = SysAddItem(oXML, oItem, "itemMeasurement", "")
        SysAddAttri(oXML, oElement, "measurementNum", oHBL.Obj_Quantity.VolumnCount)
        SysAddAttri(oXML, oElement, "measurementUnitCode", "M3")
        SysAddAttri(oXML, oElement, "measurementUnitName", "M3")
        'itemPackage
        oElement = SysAddItem(oXML, oItem, "itemPackage", "")
        SysAddAttri(oXML, oElement, "packageNum", oHBL.Obj_Quantity.QuantityCount)
        SysAddAttri(oXML, oElement, "packageUnitCode", oHBL.Obj_Quantity.PackageNo)
        SysAddAttri(oXML, oElement, "packageUnitName", oHBL.Obj_Quantity.Package)

        SysAddItem(oXML, oItem, "itemShortDescription", oHBL.Obj_Quantity.CargoNameC)
        SysAddItem(oXML, oItem, "itemDetailDescription", oHBL.Obj_CargoName.CargoName)
        SysAddItem(oXML, oItem, "itemMarkDescription", oHBL.Obj_CargoName.Mark)

    End Sub

    Private Sub SvcEquipmentBookingSet(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As SvcCBWholeBill)

        Dim oElement As XmlElement, oEqBkSet As XmlElement
        Dim oMaintain As New AWSvcMain.MTMaintain
        Dim oRst As ADODB.Recordset

        ' One equipmentBooking is written per SvcOrderContainer row of this order bill. No rows
        ' leaves an empty set.
        oEqBkSet = SysAddItem(oXML, oRoot, "equipmentBookingSet", "")

        With oMaintain
            .MaintainType = MaintainTypeConstants.MdCntrType
            .SetService(G_objService)
        End With

        oRst = G_objService.DB_ExecSelectSQL("Select * from SvcOrderContainer Where OrderBillID=" & oOBL.Obj_OrderBill.OrderBillID, False)

        Do While Not oRst.EOF
            oElement = SysAddItem(oXML, oEqBkSet, "equipmentBooking", "")
            oMaintain.LoadFromDB(G_objService.SB_MyTrim(oRst.Fields("ContainerTypeNo").Value))
            ' StandarCode is split by position: the last two characters become the type and the
            ' first two the size. For example, "ABCD" gives type "CD" and size "AB".
            SysAddAttri(oXML, oElement, "equipmentType", Right(oMaintain.StandarCode, 2))
            SysAddAttri(oXML, oElement, "equipmentSize", Left(oMaintain.StandarCode, 2))
            SysAddAttri(oXML, oElement, "equipmentQuty", G_objService.SB_MyTrim(oRst.Fields("ContainerCount").Value))
            oRst.MoveNext()
        Loop
        ' The recordset is closed only after the loop has consumed every row.
        oRst.Close()

    End Sub

    Private Sub SvcEquipmentDetailSet(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oOBL As SvcCBWholeBill, ByVal lType As Integer)
        Dim oConSet As XmlElement, oElement As XmlElement
        Dim oRst As New ADODB.Recordset, oMaintain As New AWSvcMain.MTContainerType

        oMaintain.SetService(G_objService)

        ' For 300 the set is written empty. For 400 it gets one equipmentDetail per SvcConBill
        ' row, and any other lType adds no set at all.
        If lType = 300 Then
            SysAddItem(oXML, oRoot, "equipmentDetailSet", "")
        ElseIf lType = 400 Then
            oConSet = SysAddItem(oXML, oRoot, "equipmentDetailSet", "")
            oRst = G_objService.DB_ExecSelectSQL("Select * from SvcConBill Where OrderBillID=" & oOBL.Obj_OrderBill.OrderBillID, False)
            Do While Not oRst.EOF
                oElement = SysAddItem(oXML, oConSet, "equipmentDetail", "")
                ' MTContainerType is loaded per row, so the size, type and tare weight (ConWeight)
                ' follow each row's ContainerTypeNo.
                oMaintain.LoadFromDB(G_objService.SB_MyTrim(oRst.Fields("ContainerTypeNo").Value))
                SysAddAttri(oXML, oElement, "equipmentNO", G_objService.SB_MyTrim(oRst.Fields("ContainerCode").Value))
                SysAddAttri(oXML, oElement, "equipmentSealNO", G_objService.SB_MyTrim(oRst.Fields("SealCode").Value))
                SysAddAttri(oXML, oElement, "equipmentSize", Left(oMaintain.StandarCode, 2))
                SysAddAttri(oXML, oElement, "equipmentType", Right(oMaintain.StandarCode, 2))
                SysAddAttri(oXML, oElement, "packageNum", G_objService.SB_MyVal(oRst.Fields("TotalQty").Value))
                SysAddAttri(oXML, oElement, "measurementNum", G_objService.SB_MyVal(oRst.Fields("TotalVol").Value))
                ' The gross and net weights both come from TotalWt. The EFL status is fixed to "F"
                ' on every row.
                SysAddAttri(oXML, oElement, "equipmentGrossWeight", G_objService.SB_MyVal(oRst.Fields("TotalWt").Value))
                SysAddAttri(oXML, oElement, "equipmentNetWeight", G_objService.SB_MyVal(oRst.Fields("TotalWt").Value))
                SysAddAttri(oXML, oElement, "equipmentTareWeight", G_objService.SB_MyVal(oMaintain.ConWeight))
                SysAddAttri(oXML, oElement, "equipmentEFLStatus", "F")
                oRst.MoveNext()
            Loop
            oRst.Close()
        End If
    End Sub

    Private Sub SvcPartySet(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByRef oHBL As SvcCBPartBill)

        Dim oPaSet As XmlElement, oElement As XmlElement
        Dim oMaintain As New AWSvcMain.MTMaintain

        ' The MdLine lookup is keyed by the house bill's FixConsigneeNo. Its MainName fills
        ' partyShipperChineseName, while the shipper code and English name come from the bill
        ' itself.
        With oMaintain
            .MaintainType = MaintainTypeConstants.MdLine
            .SetService(G_objService)
            .LoadFromDB(oHBL.Obj_Customer.FixConsigneeNo)
        End With

        oPaSet = SysAddItem(oXML, oRoot, "partySet", "")
        oElement = SysAddItem(oXML, oPaSet, "partyShipper", "")
        SysAddItem(oXML, oElement, "partyShipperCode", oHBL.Obj_Customer.CustomerCode)
        SysAddItem(oXML, oElement, "partyShipperChineseName", oMaintain.MainName)
        SysAddItem(oXML, oElement, "partyShipperEnglishName", oHBL.Obj_Shipper.Shipper)
        ' The consignee and notify party are single text elements rather than containers, so they
        ' hold the bill's text as it is.
        SysAddItem(oXML, oPaSet, "partyConsignee", oHBL.Obj_Shipper.Consignee)
        SysAddItem(oXML, oPaSet, "partyNotify1", oHBL.Obj_Shipper.Notifier)

    End Sub

    Private Sub SvcRemark(ByRef oXML As XmlDocument, _
                          ByRef oRoot As XmlElement, _
                            ByRef oOBL As SvcCBWholeBill)

        ' The master bill note is copied into remark unchanged, and an empty note gives an empty
        ' element.
        SysAddItem(oXML, oRoot, "remark", oOBL.Obj_OrderBill.MBLNote)

    End Sub

End Module
