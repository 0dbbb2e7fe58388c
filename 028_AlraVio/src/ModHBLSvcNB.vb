Option Explicit On

''' <summary>
''' Builds the booking message for one house bill, one segment per line. Every segment starts with
''' its two-digit tag, separates fields with ":" and ends with "'" plus CR-LF, so the builders can
''' be concatenated directly. Segment 40 alone may return several lines. Party names and marks go
''' through SanitizeText because ":" and "'" inside them would break this layout.
''' </summary>
Module ModHBLSvcNB
    '***************************************************************************
    '   Description:    Get House Bill Of Lading
    '   Parameters:     lID:        House bill ID
    '                   bShow10:    Show HBL number or not
    '   Returns:
    '   Throws:
    '   Date:           Oct 28, 2005
    '   Reversion:      1.0.7
    '***************************************************************************
    Public Function GetHBillNB(ByVal lID As Long, ByVal bShow10 As Boolean) As String

        ' Returns the segments in ascending tag order. When no row matches lID nothing is
        ' appended, so the result is Nothing rather than an empty string.
        Dim strSQL As String

        'Select statement for mail and package number
        Dim objRs As ADODB.Recordset
        objRs = New ADODB.Recordset

        Dim strHBL As String
        ' EDIDRCode is the alias segment 14 reads for the house bill's MBLCode. HBillID, package,
        ' TransModeType and WholePartType are named explicitly because later builders look them up
        ' by these names.
        strSQL = "Select *,SvcOrderVslvoyage.*,SvcHBill.MBLCode As EDIDRCode,SvcHBill.HBillID,SvcOrderQuantity.package,SvcOrderBill.TransModeType,SvcOrderBill.WholePartType"
        strSQL = strSQL & " from SvcHBill,SvcOrderCargoName,SvcOrderShipper,SvcOrderQuantity,SvcOrderDisVslvoyage,SvcOrderCustomer,SvcOrderPort,SvcOrderDanger,SvcOrderVslvoyage,SvcOrderBill"
        strSQL = strSQL & " Where SvcHBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
        strSQL = strSQL & " And SvcHBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
        strSQL = strSQL & " And SvcHBill.OrderDangerID=SvcOrderDanger.OrderDangerID"
        strSQL = strSQL & " And SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
        strSQL = strSQL & " And SvcHBill.OrderVslvoyageID=SvcOrderVslvoyage.OrderVslvoyageID"
        strSQL = strSQL & " And SvcHBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID"
        strSQL = strSQL & " And SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
        strSQL = strSQL & " And SvcHBill.OrderPortID=SvcOrderPort.OrderPortID"
        strSQL = strSQL & " And SvcHBill.OrderBillID=SvcOrderBill.OrderBillID"
        strSQL = strSQL & " And (SvcHBill.HBillID=" & lID & ")"

        ' Only the first row is read. All joins here are inner, so a house bill with any linked
        ' order row missing returns no row and produces no segments.
        objRs = G_objService.DBConnection.Execute(strSQL)

        Try
        If Not objRs.EOF Then
            '10 N/M Bill of lading number                   HBL# ( 14 )
            If bShow10 Then
                '00 Transaction                                  BBDBKA( 14 )
                strHBL = strHBL + (Get00NB(0, "IFTMBF", "BOOKING", objRs))

                ' The 00 header and segment 10 are written only together. With bShow10 False the
                ' text starts directly at segment 12 and has no header.
                strHBL = strHBL & Get10(objRs)
            End If

            ' Only WholePartType 1001 or 1 produces the body segments; any other value leaves the
            ' header and segment 10, or nothing. Inside the body, 1001 marks containers L in
            ' segment 40 and 1 marks them F.
            If objRs.Fields("WholePartType").Value = 1001 Or objRs.Fields("WholePartType").Value = 1 Then
                'F/CY
                '12 N/M Port of loading and destination         PORTLOADING-PORTDISCHARGE ( 12 )
                strHBL = strHBL & Get12(objRs)
                '14 N/M Number identifying customers        For K: BOOKING NO ( 14 )
                strHBL = strHBL + Get14(objRs)

                '20 N/M Shipper     Shipper ( 20 )
                strHBL = strHBL & Get20(objRs)

                '21 N/M Consignee
                strHBL = strHBL & Get21(objRs)

                '22 N/M Notify party
                strHBL = strHBL & Get22(objRs)

                ' Segment 40 finds containers through the HBillID of this row, not through the
                ' order bill.
                strHBL = strHBL & Get40(objRs)

                '41 N/M Gross weight and measurement      Gross Weight, Gross Measurement ( 14 )
                strHBL = strHBL + Get41(objRs)

                '44 Y Cargo shipping marks                Detailed Marks (20)
                strHBL = strHBL + Get44(objRs)

                '47 Y Cargo freight description   Commodities?(EDIINVOICESERVICEORDER.Cargo Name )Service Order Cargo Name ( 200 ) H
                strHBL = strHBL + Get47(objRs)

                '60 N/M Freight charges   Payment Method ( 26 )
                strHBL = strHBL & Get60(objRs)

                strHBL = strHBL & Get71(objRs)
            End If
        End If
        Finally
            objRs.Close()
        End Try

        GetHBillNB = strHBL
    End Function

    '***************************************************************************
    '   Description:    Message Header                              ( 35 )
    '   Parameters:     lType:      type - 00 Transaction
    '                               type - 935 File
    '                   strTypeDes: Type description
    '                   rs:         Recordset
    '   Returns:
    '   Throws:
    '   Date:           Oct 28, 2005
    '   Reversion:      1.0.1
    '***************************************************************************
    Public Function Get00NB(ByVal lType As Integer, ByVal strType As String, _
                            ByVal strTypeDes As String, _
                            ByVal rs As ADODB.Recordset) As String

        ' Header segment; rs must carry OrderBillID, which is used to find the agent's org code.
        Dim l00Rcd As String

        ' With strType "IFTMBF", strTypeDes "BOOKING" and an agent code, the result is
        ' 00:IFTMBF:BOOKING:9:SHTDNB:<code>:' . The "9" and "SHTDNB" fields are fixed text.
        l00Rcd = "00:" & strType & ":" & strTypeDes

        l00Rcd = l00Rcd & ":9:"
        l00Rcd = l00Rcd & "SHTDNB"
        l00Rcd = l00Rcd & ":"

        Dim rsPre As ADODB.Recordset
        ' The *= outer join keeps the order bill row even when the agent has no MTObject entry;
        ' orgcode is then Null.
        rsPre = G_objService.DBConnection.Execute("Select MTObject.orgcode From MTObject,SvcOrderBill Where SvcOrderBill.OrderAgentNo*=MTObject.ObjectNo " & _
                    " And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        ' If the order bill itself is missing, the org code field and its ":" are both left out
        ' and the segment ends right after "SHTDNB:".
        Try
        If Not rsPre.EOF Then
            If G_objService.SB_MyTrim(rsPre.Fields("orgcode").Value) <> "" Then
                l00Rcd = l00Rcd & FormatField(G_objService.SB_MyTrim(rsPre.Fields("orgcode").Value), 35) & ":"
            Else
                ' A blank agent code is replaced by the fixed code PENNBO, so the field is filled
                ' whenever a row exists.
                l00Rcd = l00Rcd & "PENNBO" & ":"
            End If
        End If
        Finally
            rsPre.Close()
        End Try

        l00Rcd = l00Rcd & "'"

        Get00NB = l00Rcd & vbCrLf
    End Function

    '***************************************************************************
    '   Description:    Place of receipt, Port of Origin, Port of  12 CY 12?SVCORDERDISVSLVOYAGE(DispathPortNO)
    '                   Discharge, and Place of Delivery            NNCCU45:35+CNNGB - CHINA NINGBO
    '                   NNCSU45:35+EGPSD - EL SUEZ, EGYPT
    '                   The information included in this segment
    '                   identifies the following components of the
    '                   port rotation:
    '                   a. NNCCU45:35+XXXXX:35+XXXXXX  1 CY 11?SVCORDERPORT(FinalDestinationID)
    '                   b. NNCCU45:35+XXXXXX:35+XXXXX  3 CY 14?MTCompany(Company)Code
    '                   c. NNCSU45:35+XXXXX:35+XXXXXX  2 Ctnr 11?SVCORDERDISVSLVOYAGE.DischargePort Name(Port of discharge and Place of Delivery)
    '   Parameters:     rs:         Recordset
    '   Returns:
    '   Throws:
    '   Date:           Oct 28, 2005
    '   Reversion:      1.0.7
    '   Format
    '       Place of receipt:           1/NNCCU45:35+CNNGB
    '       Port of origin              2/NNCSU45:35+      CNNGB - CHINA NINGBO
    '                                   3/NNCCU45:35+XXXXX:35+XXXXXX
    '       Place of Departure:         4/NNCSU45:35+XXXXX:35+XXXXXX
    '       Port of destination:        5/NNCSU45:35+XXXXX:35+XXXXXX
    '       Place of delivery:          6/NNCSU45:35+EGPSD - EL SUEZ, EGYPT
    '   Format
    '                                   12::NNCSU45:35+XXXXX:35+XXXXXX                port of destination
    '                                        :::::35  XXXXXX                   name in English
    '                                        :::::35  XXXXXX                   name in Chinese
    '
    '***************************************************************************
    Private Function Get12(ByVal rs As ADODB.Recordset) As String

        ' Layout: tag, fixed loading code and name, discharge code and name (width 35 each), then
        ' two delivery name fields (width 70 each), with "::" leaving empty fields between the
        ' groups.
        Dim s12Rcd As String
        ' The loading port is fixed text and is not read from the order.
        s12Rcd = "12:CNNGB:NINGBO:"

        'port of discharge code is MTPort.PortNo, name is PortNameC
        Dim rsPre As ADODB.Recordset
        ' The code is taken from MTPort, not from the discharge row, so a discharge port with no
        ' MTPort entry still returns a row, with Null code and name.
        rsPre = G_objService.DBConnection.Execute("Select MTPort.PortNo,MTPort.PortNameC From MTPort,SvcOrderDisVslvoyage,SvcOrderBill Where SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID and SvcOrderDisVslvoyage.DischargePortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")

        ' Field positions after this point depend on this row. Without it the code, the name and
        ' the "::" after them are all left out.
        Try
        If Not rsPre.EOF Then
            s12Rcd = s12Rcd & FormatField(G_objService.SB_MyTrim(rsPre.Fields("PortNo").Value), 35) & ":"
            s12Rcd = s12Rcd & FormatField(G_objService.SB_MyTrim(rsPre.Fields("PortNameC").Value), 35) & "::"
        End If
        Finally
            rsPre.Close()
        End Try

        'destination
        rsPre = G_objService.DBConnection.Execute("Select MTPort.PortNameC From MTPort,SvcOrderPort,SvcOrderBill Where  SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID and SvcOrderPort.DeliveryPortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        Try
        If Not rsPre.EOF Then
            s12Rcd = s12Rcd & FormatField(G_objService.SB_MyTrim(rsPre.Fields("PortNameC").Value), 70) & "::"

            s12Rcd = s12Rcd & FormatField(G_objService.SB_MyTrim(rsPre.Fields("PortNameC").Value), 70)
        End If
        Finally
            rsPre.Close()
        End Try

        s12Rcd = s12Rcd & "'"

        Get12 = s12Rcd + vbCrLf
    End Function


    '***************************************************************************
    '   Description:    Number identifying customer's reference     C 14?MSTHBL (EDIDRCode)
    '                   The information included in this segment
    '                   identifies the number used by the customer
    '                   to identify a given transaction. This
    '                   information must be identical to the
    '                   corresponding information supplied in
    '                   element 1004.
    '   For DM : DOCUMENT NO   ( 14 )
    '   For K  : BOOKING NO    ( 14 )
    '   For EG : COMMODITY CODE or text ( 14 )
    '   For FF : TRANSACTION REFERENCE NO. ( 14 )
    '   For IF : EXP REF NO / IMP REF NO ( 14 )
    '   For SI/SH/CH : BOOKING NO ( 14 )
    '   13 REPLACE DM,K,EG,FF,IF,SI,SH,PF  DM:DOCUMENTNO
    '   Parameters:     rs:         Recordset
    '   Returns:
    '   Throws:
    '   Date:           Oct 28, 2005
    '   Reversion:      1.0.7
    '**************************************************************************
    Private Function Get14(ByVal rs As ADODB.Recordset) As String

        Dim s14Rdc As String

        ' Counting from the tag, the house bill's MBLCode (aliased EDIDRCode) is the fourth field
        ' and the transport mode the eighth; the fields between them stay empty.
        s14Rdc = "14::::"
        s14Rdc = s14Rdc & FormatField(G_objService.SB_MyTrim(rs.Fields("EDIDRCode").Value), 20) & ":"
        s14Rdc = s14Rdc & ":::"
        ' TransModeType is sent as the text CO_ConvertToString gives for it in the BC_TRANSMODE
        ' set, not as the stored number.
        s14Rdc = s14Rdc & FormatField(G_objService.CO_ConvertToString(CalvoBex.SysConst.AllConstants.BC_TRANSMODE, rs.Fields("TransModeType").Value), 9) & "'"

        Get14 = s14Rdc & vbCrLf
    End Function

    '   13 REPLACE DM,K,EG,FF,IF,SI,SH,PF  DM:DOCUMENTNO
    '   Description:    Number identifying customer's reference     C 14?MSTHBL (EDIDRCode)
    Private Function Get14NBOL(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String

        Dim objRS As ADODB.Recordset
        Dim strHBL As String

        objRS = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not objRS.EOF Then
            strHBL = "14::::"
            strHBL = strHBL & FormatField(G_objService.SB_MyTrim(rs.Fields("MBLCode").Value), 20) & ":"
            strHBL = strHBL & ":::"
            strHBL = strHBL & FormatField(G_objService.CO_ConvertToString(CalvoBex.SysConst.AllConstants.BC_TRANSMODE, rs.Fields("TransModeType").Value), 9) & "'"
            Get14NBOL = strHBL & vbCrLf
        End If
    End Function


    '***************************************************************************
    '   Description:    Shipper                                     C 200?SVCHBILL (SHIPPER)
    '                   Shipper ( 20 )
    '                    Shipper Description ( 20 )
    '   Parameters:     rs:         Recordset
    '   Returns:
    '   Throws:
    '   Date:           Oct 28, 2005
    '   Reversion:      1.0.21
    '   Format
    '       20::SHTDNB  or  20:YYYYYY':1:SHTDNB'
    '***************************************************************************
    Private Function Get20(ByVal rs As ADODB.Recordset) As String

        Dim s20Rcd As String, sShipper As String

        'get service order shipper

        sShipper = G_objService.SB_MyTrim( _
                                rs.Fields("SHIPPER").Value)
        'delete ","
        sShipper = Replace(sShipper, ",", " ")
        'delete "."
        sShipper = Replace(sShipper, ".", " ")

        ' Truncation to 60 runs after SanitizeText, so the limit counts characters left after
        ' punctuation removal and space collapsing. An empty name skips both steps and reaches
        ' FormatShipper1 as "".
        If sShipper <> "" Then
            'delete special chars
            sShipper = SanitizeText(sShipper)
            'Max length of shipper is 60
            sShipper = Left(sShipper, 60)
        Else

        End If

        s20Rcd = s20Rcd + G_objService.SB_MyTrim( _
                            FormatShipper1("20::", sShipper, 200))

        s20Rcd = s20Rcd & "'"

        Get20 = s20Rcd + vbCrLf
    End Function

    '   REPLACE ALL SHIPPER:PARTYNAME TO SHIPPER(MULTIPLEY ROW)
    '   Description:    Shipper                                     C 200?SVCHBILL (SHIPPER)
    Private Function Get20NBOL(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String

        Dim sShipper As String, s20Rcd As String
        Dim objRS As ADODB.Recordset

        objRS = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not objRS.EOF Then
            sShipper = G_objService.SB_MyTrim(objRS.Fields("SHIPPER").Value)
            sShipper = Replace(sShipper, ",", " ")
            sShipper = Replace(sShipper, ".", " ")

            If sShipper <> "" Then
                sShipper = SanitizeText(sShipper)
                sShipper = Left(sShipper, 60)
            Else

            End If

            s20Rcd = s20Rcd + G_objService.SB_MyTrim( _
                                     FormatShipper1("20::", sShipper, 200))
            s20Rcd = s20Rcd & "'"
            Get20NBOL = s20Rcd + vbCrLf
        End If
    End Function

    '***************************************************************************
    '   Description:    Consignee                                     C 70?SVCHBILL (CONSIGNEE)
    '   Parameters:     rs:         Recordset
    '   Returns:
    '   Throws:
    '   Date:           Oct 28, 2005
    '   Reversion:      1.0.7
    '   Format
    '       21:XXXXXX:1:SHTDNB'
    '***************************************************************************
    Private Function Get21(ByVal rs As ADODB.Recordset) As String

        Dim s21Rcd As String, sConsignee As String

        'get service order consignee.
        sConsignee = G_objService.SB_MyTrim( _
                                    rs.Fields("Consignee").Value)


        sConsignee = Replace(sConsignee, ",", " ")
        sConsignee = Replace(sConsignee, ".", " ")

        ' Same cleaning order and 60-character limit as the shipper.
        If sConsignee <> "" Then
            'remove special chars
            sConsignee = SanitizeText(sConsignee)
            'Max length of Consignee is 60
            sConsignee = Left(sConsignee, 60)
        Else

        End If

        s21Rcd = s21Rcd + FormatShipper1("21::", sConsignee, 200)

        s21Rcd = s21Rcd & "'"

        Get21 = s21Rcd + vbCrLf
    End Function

    '   REPLACE 21:PARTYNAME+IDENTIFICATION CODE OF REPRESENTIVE:PARTYNAME BY FROM SVCHBILL COSIGNEE
    '   Description:    Cargo Consignee
    Private Function Get21NBOL(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String

        Dim sConsignee As String, s21Rcd As String
        Dim objRS As ADODB.Recordset

        objRS = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not objRS.EOF Then
            sConsignee = G_objService.SB_MyTrim(objRS.Fields("Consignee").Value)
            sConsignee = Replace(sConsignee, ",", " ")
            sConsignee = Replace(sConsignee, ".", " ")

            If sConsignee <> "" Then
                sConsignee = SanitizeText(sConsignee)
                sConsignee = Left(sConsignee, 60)
            Else

            End If

            s21Rcd = s21Rcd + G_objService.SB_MyTrim( _
                                        FormatShipper1("21::", sConsignee, 200))
            s21Rcd = s21Rcd & "'"
            Get21NBOL = s21Rcd + vbCrLf
        End If
    End Function


    '***************************************************************************
    '   Description:    Party to be notified                        C 70?SVCHBILL (NOTIFIER)
    '                   Notified Party ( 20 )
    '   Parameters:     rs:         Recordset
    '   Returns:
    '   Throws:
    '   Date:           Oct 28, 2005
    '   Reversion:      1.0.7
    '   Format
    '       22::YYYYYY':1:SHTDNB'
    '***************************************************************************
    Private Function Get22(ByVal rs As ADODB.Recordset) As String

        Dim s22Rcd As String, sNotifier As String

        'get service order notify party.
        sNotifier = G_objService.SB_MyTrim( _
                                    rs.Fields("Notifier").Value)
        sNotifier = Replace(sNotifier, ",", " ")
        sNotifier = Replace(sNotifier, ".", " ")

        If sNotifier <> "" Then
            'remove special chars
            sNotifier = SanitizeText(sNotifier)

            'Max length of Notifier is 60
            sNotifier = Left(sNotifier, 60)
        Else

        End If

        s22Rcd = s22Rcd + FormatShipper1("22::", sNotifier, 200)

        s22Rcd = s22Rcd & "'"

        Get22 = s22Rcd + vbCrLf
    End Function

    Private Function Get22NBOL(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String

        Dim sNotifier As String, s22Rcd As String
        Dim objRS As ADODB.Recordset

        objRS = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not objRS.EOF Then
            sNotifier = G_objService.SB_MyTrim(objRS.Fields("Notifier").Value)
            sNotifier = Replace(sNotifier, ",", " ")
            sNotifier = Replace(sNotifier, ".", " ")

            If sNotifier <> "" Then
                sNotifier = SanitizeText(sNotifier)
                sNotifier = Left(sNotifier, 60)
            Else

            End If

            s22Rcd = s22Rcd + G_objService.SB_MyTrim( _
                                        FormatShipper1("22::", sNotifier, 200))
            s22Rcd = s22Rcd & "'"
            Get22NBOL = s22Rcd + vbCrLf
        End If
    End Function

    '***************************************************************************
    '   Description:    Type of container and equipment used    C 22?MTCONTAINTERTYPE (StandarCode)
    '                   The information included in this segment
    '                   identifies the predominant type of
    '                   container and equipment in use. This
    '                   information must be identical to the
    '                   corresponding information supplied in
    '                   element 1136.
    '                   Container and Equipment Type ( 6 )
    '   Parameters:     rs:         Recordset
    '   Returns:
    '   Throws:
    '   Date:           Oct 28, 2005
    '   Reversion:      1.0.4
    '   Format
    '       40:XXXXXXXXXXXXXXXXXXX:
    '                              XXXXXX(Mi)
    '                                    :WW(Number of container and equipment)
    '                                       :X(Status of container and equipment)
    '           a. Type: XXXXXXXXXXXXXXXXXXX
    '
    '           b. Size: 4?RCMTCONTAINERTYPE.StandardCode
    '***************************************************************************
    Private Function Get40(ByVal rs As ADODB.Recordset) As String
        ' Writes one 40 segment per distinct container type on this house bill, with the number of
        ' containers of that type.
        Dim rs7405 As ADODB.Recordset

        Dim s40Rcd As String = ""
        ' Sentinel for "no container read yet"; the first row replaces it with its own code.
        Dim lastCode As String = "google"
        Dim j As Integer = 0

        ' The grouping below counts runs of equal codes, so it depends on this ORDER BY. Without
        ' it, one type spread over the result would produce several 40 segments.
        rs7405 = G_objService.DBConnection.Execute(
            "Select StandarCode From SvcConBill,SvcConDetail,MTContainerType Where  SvcConBill.ConBillID=SvcConDetail.ConBillID and SvcConBill.ContainerTypeNo *= MTContainerType.ContainerTypeNo And (SvcConDetail.HBillID=" & G_objService.SB_MyVal(rs.Fields("HBillID").Value) & ") order by StandarCode")
        Try
        Do While Not rs7405.EOF
            If lastCode = "google" Then lastCode = G_objService.SB_MyTrim(rs7405.Fields("StandarCode").Value)
            ' A change of code closes the previous run: its code and count j are written, and the
            ' current row starts a new run with j = 1. For example, codes 20GP, 20GP, 40HC give a
            ' "20GP…:2" segment here and a "40HC…:1" segment from the final write after the loop.
            If lastCode <> G_objService.SB_MyTrim(rs7405.Fields("StandarCode").Value) Then
                s40Rcd = s40Rcd & "40:"
                s40Rcd = s40Rcd & FormatField(lastCode, 35) & ":"
                s40Rcd = s40Rcd & FormatField(j, 6) & ":"
                ' Status is L for WholePartType 1001 and F for any other value, 1 included.
                If rs.Fields("WholePartType").Value = 1001 Then
                    s40Rcd = s40Rcd & "L'"
                Else
                    s40Rcd = s40Rcd & "F'"
                End If
                s40Rcd = s40Rcd & vbCrLf

                lastCode = G_objService.SB_MyTrim(rs7405.Fields("StandarCode").Value)
                j = 1
            Else
                lastCode = G_objService.SB_MyTrim(rs7405.Fields("StandarCode").Value)
                ' The first row also lands here, because the sentinel was just replaced with its
                ' code, so the count starts at 1.
                j += 1
            End If
            rs7405.MoveNext()
        Loop
        Finally
            rs7405.Close()
        End Try

        ' The last run is never closed inside the loop, so it is written here.
        If j > 0 Then
        s40Rcd = s40Rcd & "40:"
        s40Rcd = s40Rcd & FormatField(lastCode, 35) & ":"
        s40Rcd = s40Rcd & FormatField(j, 6) & ":"
        If rs.Fields("WholePartType").Value = 1001 Then
            s40Rcd = s40Rcd & "L'"
        Else
            s40Rcd = s40Rcd & "F'"
        End If
        s40Rcd = s40Rcd & vbCrLf
        End If
        Get40 = s40Rcd
    End Function


    '***************************************************************************
    '   Description:    Total gross weight, and total measurement   C 14?SVCHBILL (WeightCount;VolumnCount)
    '                   The information included in this segment
    '                   identifies the total cargo gross weight and
    '                   cargo gross volume set forth in the
    '                   customer's instructions.
    '                   Gross weight in decimal ( 13 / 2 ), total gross volumn decimal (14 / 3)
    '   Parameters:     rs:         Recordset
    '   Returns:
    '   Throws:
    '   Date:           Oct 28, 2005
    '   Reversion:      1.0.7
    '   Format
    '       41::::160.34
    '           The above segment identifies gross
    '           weight, 160.34 kgs.
    '***************************************************************************
    Private Function Get41(ByVal rs As ADODB.Recordset) As String

        ' Fields follow in this order: quantity with 0 decimals, an empty field, package text,
        ' weight with 1 decimal, then volume with 3 decimals.
        Dim s41Rcd As String

        s41Rcd = "41::::"

        s41Rcd = s41Rcd + FormatNum(G_objService.SB_MyTrim( _
                    rs.Fields("QuantityCount").Value), 0) & ":"     '41-3

        s41Rcd = s41Rcd + ":"                                       '41-4

        s41Rcd = s41Rcd + FormatField(G_objService.SB_MyTrim( _
                    rs.Fields("Package").Value), 35) & ":"          '41-5
        s41Rcd = s41Rcd + FormatNum(G_objService.SB_MyTrim( _
                    rs.Fields("WeightCount").Value), 1) & ":"       '41-6
        '41-7
        If FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) < 10 Then
            ' The four volume ranges compare the 2-decimal form and do not overlap, so for any
            ' numeric volume exactly one branch runs. Every branch writes the same 3-decimal value
            ' and the closing "'", so the segment is terminated exactly once.
            s41Rcd = s41Rcd + FormatNum(G_objService.SB_MyTrim( _
                rs.Fields("VolumnCount").Value), 3) & "'"
        End If
        If FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) < 100 And _
                FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) >= 10 Then
            s41Rcd = s41Rcd + FormatNum(G_objService.SB_MyTrim( _
                rs.Fields("VolumnCount").Value), 3) & "'"
        End If
        If FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) < 1000 And _
                FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) >= 100 Then
            s41Rcd = s41Rcd + FormatNum(G_objService.SB_MyTrim( _
                rs.Fields("VolumnCount").Value), 3) & "'"
        End If
        If FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) >= 1000 Then
            s41Rcd = s41Rcd + FormatNum(G_objService.SB_MyTrim( _
                            rs.Fields("VolumnCount").Value), 3) & "'"
        End If

        Get41 = s41Rcd + vbCrLf
    End Function

    Private Function Get41NBOL(ByVal rs As ADODB.Recordset, ByVal lHBillid As Integer) As String

        Dim objRS As ADODB.Recordset
        Dim strHBL As String

        objRS = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderQuantity.* From SvcHBill,SvcOrderQuantity Where  SvcHBill.OrderQuantityID= SvcOrderQuantity.OrderQuantityID And SvcHBill.HBillID=" & lHBillid)

        If Not objRS.EOF Then
            strHBL = "41::::"

            strHBL = strHBL & FormatNum(G_objService.SB_MyTrim(objRS.Fields("QuantityCount").Value), 0) & ":"   '41-3
            strHBL = strHBL & ":"                                   '41-4
            strHBL = strHBL & FormatField(G_objService.SB_MyTrim(rs.Fields("Package").Value), 35) & ":"     '41-5
            strHBL = strHBL & FormatNum(G_objService.SB_MyTrim(objRS.Fields("WeightCount").Value), 1) & ":" '41-6
            '41-7
            If FormatNum(G_objService.SB_MyTrim(objRS.Fields("VolumnCount").Value), 2) < 10 Then
                strHBL = strHBL & FormatNum(G_objService.SB_MyTrim(objRS.Fields("VolumnCount").Value), 3) & "'"
            End If
            If FormatNum(G_objService.SB_MyTrim(objRS.Fields("VolumnCount").Value), 2) < 100 And _
                         FormatNum(G_objService.SB_MyTrim(objRS.Fields("VolumnCount").Value), 2) >= 10 Then
                strHBL = strHBL & FormatNum(G_objService.SB_MyTrim(objRS.Fields("VolumnCount").Value), 3) & "'"
            End If
            If FormatNum(G_objService.SB_MyTrim(objRS.Fields("VolumnCount").Value), 2) < 1000 And _
                    FormatNum(G_objService.SB_MyTrim(objRS.Fields("VolumnCount").Value), 2) >= 100 Then
                strHBL = strHBL & FormatNum(G_objService.SB_MyTrim(objRS.Fields("VolumnCount").Value), 3) & "'"
            End If
            If FormatNum(G_objService.SB_MyTrim(objRS.Fields("VolumnCount").Value), 2) >= 1000 Then
                strHBL = strHBL & FormatNum(G_objService.SB_MyTrim(objRS.Fields("VolumnCount").Value), 3) & "'"
            End If
            Get41NBOL = strHBL + vbCrLf

        End If

    End Function

    '***************************************************************************
    '   Description:    Marks number of packages                    C 15?SVCHBILL (Mark)
    '                   Detailed Marks. (15)
    '                   Identification Number of Mail. (Optional)
    '   Parameters:     rs:         Recordset
    '   Returns:
    '   Throws:
    '   Date:           Oct 28, 2005
    '   Reversion:      1.0.7
    '   Format
    '       44:From HBL:1:SHTDNB'
    '***************************************************************************
    Private Function Get44(ByVal rs As ADODB.Recordset) As String

        Dim s44Rcd As String, sMark As String

        sMark = G_objService.SB_MyTrim( _
                                rs.Fields("Mark").Value)
        sMark = Replace(sMark, ",", " ")
        sMark = Replace(sMark, ".", " ")

        ' Marks are cut to 15 characters after cleaning. The tag takes a single colon ("44:")
        ' where the party segments use "20::".
        If sMark <> "" Then
            sMark = SanitizeText(sMark)
            sMark = Left(sMark, 15)
        Else

        End If

        s44Rcd = s44Rcd + G_objService.SB_MyTrim( _
                            FormatShipper1("44:", sMark, 200))

        s44Rcd = s44Rcd & "'"

        Get44 = s44Rcd + vbCrLf
    End Function

    Private Function Get44NBOL(ByVal rs As ADODB.Recordset, ByVal lHBillid As Integer) As String

        Dim sMark As String, s44Rcd As String
        Dim objRS As ADODB.Recordset

        objRS = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillid)
        If Not objRS.EOF Then
            sMark = G_objService.SB_MyTrim(objRS.Fields("Mark").Value)
            sMark = Replace(sMark, ",", " ")
            sMark = Replace(sMark, ".", " ")

            If sMark <> "" Then
                sMark = SanitizeText(sMark)
                sMark = Left(sMark, 15)
            Else

            End If

            s44Rcd = s44Rcd + G_objService.SB_MyTrim( _
                                        FormatShipper1("44:", sMark, 200))
            s44Rcd = s44Rcd & "'"
            Get44NBOL = s44Rcd + vbCrLf
        End If
    End Function

    '***************************************************************************
    '   Description:    Description                                 C 200?SVCHBILL (CargoName)
    '                   Cargo Name ( 200 )
    '   Parameters:     rs:         Recordset
    '   Returns:
    '   Throws:
    '   Date:           Oct 28, 2005
    '   Reversion:      1.0.7
    '   Format
    '       47:XXXXXXXXXXXX'
    '***************************************************************************
    Private Function Get47(ByVal rs As ADODB.Recordset) As String

        Dim s47Rcd As String

        ' Unlike the party and mark fields, the cargo name is not passed through Replace or
        ' SanitizeText; it reaches FormatShipper3 only trimmed.
        s47Rcd = s47Rcd + FormatShipper3("47:", G_objService.SB_MyTrim( _
                        rs.Fields("CargoName").Value), 200)

        s47Rcd = s47Rcd & "'"

        Get47 = s47Rcd + vbCrLf
    End Function

    '   Replace 45 by 47 OR 43 and replace CargoNameCode by CargoNameInvoice and replace  XXXXXX:1:SHTDNB' to XXXXXX'
    '   Parameters:     rs:         Recordset
    '                   lHBillID:   HBL ID which required
    '   Returns:
    Private Function Get47NBOL(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String

        Dim objRS As ADODB.Recordset
        Dim strHBL As String

        objRS = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not objRS.EOF Then
            strHBL = strHBL + FormatShipper3("47:", G_objService.SB_MyTrim( _
                                            objRS.Fields("CargoName").Value), 200)
            strHBL = strHBL & "'"
            Get47NBOL = strHBL + vbCrLf
        End If
    End Function

    '***************************************************************************
    '   Description:    Detailed Container information              MTCONTAINER (ContainerCode,SealCode) STANDARDCODE
    '                   Number of container and equipment           C 8?
    '                   Detailed container information. This information
    '                   must be identical to the corresponding information
    '                   supplied in element 1140.
    '   Parameters:     rs:         Recordset
    '   Returns:
    '   Throws:
    '   Date:           Oct 28, 2005
    '   Reversion:      1.0.1
    '   Format
    '       48:<containerno>:<sealno>:<cntrsize>:<fcl or lcl>:<qty>:<pkgscount>:<weight><tareweight>'
    '***************************************************************************
    Private Function Get48(ByRef rs As ADODB.Recordset) As String

        'get the containers of the order
        Dim rs7301 As ADODB.Recordset
        rs7301 = G_objService.DBConnection.Execute("Select MTContainerType.StandarCode,SvcConBill.ConWt,SvcConBill.TotalQty,SvcConBill.TotalWt,SvcConBill.TotalVol,SvcConBill.ContainerTypeNo,SvcConBill.ContainerCode,SvcConBill.SealCode From SvcConBill,MTContainerType Where SvcConBill.ContainerTypeNo *= MTContainerType.ContainerTypeNo and (SvcConBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")

        Do While Not rs7301.EOF
            'Container No.
            Get48 = Get48 & "48" & ":"
            'ContainerNo
            Get48 = Get48 & G_objService.SB_MyTrim(rs7301.Fields("ContainerCode").Value) & ":"
            'sealno
            Get48 = Get48 & G_objService.SB_MyTrim(rs7301.Fields("SealCode").Value) & ":"
            'cntrsize
            Get48 = Get48 & G_objService.SB_MyTrim(rs7301.Fields("StandarCode").Value) & ":"

            If rs.Fields("WholePartType").Value = 1001 Then
                'fcl or lcl
                Get48 = Get48 & "L" & ":"
            Else
                'fcl or lcl
                Get48 = Get48 & "F" & ":"
            End If

            Get48 = Get48 & G_objService.SB_MyVal(rs7301.Fields("TotalQty").Value) & ":"

            'orderpackage number
            Get48 = Get48 & G_objService.SB_MyTrim(rs.Fields("PackageNo").Value) & ":"

            'weight and package tool tare weight
            Get48 = Get48 & G_objService.SB_MyTrim(rs7301.Fields("TotalWt").Value) & ":"
            Get48 = Get48 & G_objService.SB_MyTrim(rs7301.Fields("ConWt").Value) & "'"
            Get48 = Get48 & vbCrLf
            rs7301.MoveNext()
        Loop

    End Function

    '***************************************************************************
    '   Description:    Payment method modulus 10                   CT
    '                   The information included in this segment is
    '                   the payment method for all the people's
    '                   republic of china cargoes. Code:
    '   Parameters:     rs:         Recordset
    '   Returns:
    '   Throws:
    '   Date:           Oct 28, 2005
    '   Reversion:      1.0.1
    '   Format
    '       60:P:FREIGHT PREPAID'
    '***************************************************************************
    Private Function Get60(ByVal rs As ADODB.Recordset) As String

        Dim s60Rcd As String

        s60Rcd = s60Rcd & "60"

        ' Only a MstPayModeType of 1 is sent as collect. Every other value SB_MyVal returns, 0
        ' included, is sent as prepaid.
        If G_objService.SB_MyVal(rs.Fields("MstPayModeType").Value) = 1 Then
            s60Rcd = s60Rcd & ":C:FREIGHT COLLECT'"
        Else
            s60Rcd = s60Rcd & ":P:FREIGHT PREPAID'"
        End If

        Get60 = s60Rcd + vbCrLf
    End Function

    '***************************************************************************
    '   Description:    Number of original bills of lading          C 3?
    '                   (signed and stamped)
    '   Parameters:     rs:         Recordset
    '   Returns:
    '   Throws:
    '   Date:           Oct 28, 2005
    '   Reversion:      1.0.1
    '   Format
    '       71::::  THREE'
    '***************************************************************************
    Private Function Get71(ByVal rs As ADODB.Recordset) As String

        Dim s71Rcd As String

        ' The number of originals is fixed at three; rs is not read.
        s71Rcd = "71::::  THREE'"
        Get71 = s71Rcd + vbCrLf
    End Function

    '***************************************************************************
    'SanitizeText - replace special characters with spaces and collapse
    '               repeated white space.
    '***************************************************************************
    Public Function SanitizeText(ByVal input As String) As String

        ' Used on party names and marks before they are placed in a segment.
        Dim chars() As Char
        Dim i As Integer

        chars = input.ToCharArray

        ' Letters, digits and spaces pass unchanged, and ASCII and full-width punctuation become
        ' spaces. Control characters and every other character, CJK text included, are kept as
        ' they are.
        For i = 0 To chars.Length - 1

            ' The ASCII ranges are 0x21–0x2F, 0x3A–0x40, 0x5B–0x60 and 0x7B–0x7E. They include ":"
            ' and "'", the field separator and segment terminator, so cleaned text cannot split or
            ' end a segment. The full-width ranges are U+FF01–FF0F, FF1A–FF20, FF3B–FF40 and
            ' FF5B–FF5E. All bounds are exclusive, so the space, digits and letters at the edges
            ' are kept.
            If chars(i) = " "c Then
                'space stays
            ElseIf (chars(i) > " "c And chars(i) < "0"c) Or _
                    (chars(i) > "9"c And chars(i) < "A"c) Or _
                    (chars(i) > "Z"c And chars(i) < "a"c) Or _
                    (chars(i) > "z"c And chars(i) < ChrW(127)) Then
                'ASCII punctuation
                chars(i) = " "c
            ElseIf (chars(i) > ChrW(&HFF00) And chars(i) < ChrW(&HFF10)) Or _
                    (chars(i) > ChrW(&HFF19) And chars(i) < ChrW(&HFF21)) Or _
                    (chars(i) > ChrW(&HFF3A) And chars(i) < ChrW(&HFF41)) Or _
                    (chars(i) > ChrW(&HFF5A) And chars(i) < ChrW(&HFF5F)) Then
                'full-width punctuation
                chars(i) = " "c
            End If
        Next i

        SanitizeText = G_objService.SB_MyTrim(chars)

        ' Tab and CR-LF lie below the space and are left alone by the loop. Turning them into
        ' spaces here, before collapsing, lets them merge with neighbouring spaces.
        SanitizeText = Replace(SanitizeText, vbCrLf, " ")
        SanitizeText = Replace(SanitizeText, Chr(9), " ")
        ' The ideographic space U+3000 lies outside the full-width ranges above, so it is mapped
        ' to an ordinary space here.
        SanitizeText = Replace(SanitizeText, "　", " ")
        ' Each pass turns a run of n spaces into ceil(n/2), so 13 passes reduce any run of up to
        ' 8192 spaces to one. For example, a run of 5 becomes 3, then 2, then 1.
        SanitizeText = Replace(SanitizeText, "  ", " ")
        SanitizeText = Replace(SanitizeText, "  ", " ")
        SanitizeText = Replace(SanitizeText, "  ", " ")
        SanitizeText = Replace(SanitizeText, "  ", " ")
        SanitizeText = Replace(SanitizeText, "  ", " ")
        SanitizeText = Replace(SanitizeText, "  ", " ")
        SanitizeText = Replace(SanitizeText, "  ", " ")
        SanitizeText = Replace(SanitizeText, "  ", " ")
        SanitizeText = Replace(SanitizeText, "  ", " ")
        SanitizeText = Replace(SanitizeText, "  ", " ")
        SanitizeText = Replace(SanitizeText, "  ", " ")
        SanitizeText = Replace(SanitizeText, "  ", " ")
        SanitizeText = Replace(SanitizeText, "  ", " ")

    End Function

End Module
