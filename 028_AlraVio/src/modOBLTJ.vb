''' <summary>
''' Builds a fixed-column text message for a shipping order, one numbered record per line, each
''' ended by CRLF. GetOrderBillTJ reads the order's joined row once and hands that recordset to the
''' record builders, which run their own queries through G_objService.DBConnection for ports, house
''' bills, quantities, cargo names and containers. For a consolidated order (WholePartType 1 or
''' 1001) the records 12 to 51 repeat once per house bill, and the house builders take a house bill
''' ID. Get00TJ and Get99TJ build the header and trailer lines. They are public beside
''' GetOrderBillTJ, so placing them around the bill records is left to the caller.
''' </summary>
Module modOBLTJ
    Public Function Get00TJ(ByVal lType As Integer, ByVal strType As String, _
        ByVal strTypeDes As String) As String
        Dim str As String
        ' The header differs only in its trailing version text: lType 100 gives "2.0", and any
        ' other value gives "3.0". The timestamp is ten digits: year, month, day, hour and minute,
        ' two digits each.
        If lType = 100 Then
            Get00TJ = "00D/RSHIPPING DOCUMENT   YAKE    PENTJG                          " & Format(Now, "yyMMddHHmm") & "        2.0" & vbCrLf
        Else
            Get00TJ = "00D/RSHIPPING DOCUMENT   YAKE    PENTJG                          " & Format(Now, "yyMMddHHmm") & "        3.0" & vbCrLf
        End If
    End Function

    Public Function Get11TJ(ByRef rs As ADODB.Recordset) As String
        Dim str As String
        Dim rs1 As ADODB.Recordset

        str = "11         "

        ' The *= operator is the old Transact-SQL left outer join. The bill row comes back even
        ' when no vessel matches its VessleNo, and the vessel name is then null rather than the
        ' recordset being empty.
        rs1 = G_objService.DBConnection.Execute("Select MTVessle.VessleNameC From MTVessle,SvcOrderBill Where  SvcOrderBill.VessleNo *= MTVessle.VessleNo And (OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        str = str & FormatField2(G_objService.SB_MyTrim(rs1.Fields("VessleNameC").Value), 20)
        rs1.Close()

        str = str & "V." & FormatField2(G_objService.SB_MyTrim(rs.Fields("VOYAGE").Value), 5)
        ' Cleans up voyages already stored with a V. prefix. A voyage "V.123" would give
        ' "V.V.123", which becomes "V.123". The Replace runs over the whole line, vessel name
        ' included.
        str = Replace(str, "V.V.", "V.")
        Get11TJ = str & vbCrLf
    End Function

    ''' <summary>
    ''' Returns every record from 11 through 51 for one order bill and converts full-width
    ''' characters to half-width with StrConv. Record 11 is included only when bShow10 is True. If
    ''' the join finds no row, no records are produced.
    ''' </summary>
    Public Function GetOrderBillTJ(ByVal lID As Integer, ByVal bShow10 As Boolean, ByVal lType As Integer) As String
        Dim str As String
        Dim str1 As String
        Dim rs As ADODB.Recordset
        Dim rs1 As ADODB.Recordset
        Dim lHBillID As Integer
        Dim strMBLCode As String

        str1 = "Select *," _
               & "SvcOrderQuantity.CargoNameC As EDIDRCode," _
               & "SvcOrderBill.OrderBillID " _
               & "from " _
               & "SvcOrderBill," _
               & "SvcOrderCargoName," _
               & "SvcOrderShipper," _
               & "SvcOrderQuantity," _
               & "SvcOrderDisVslvoyage," _
               & "SvcOrderCustomer," _
               & "SvcOrderPort," _
               & "SvcOrderDanger"
        ' These are inner joins through comma syntax. The bill yields a row only when all seven
        ' related rows exist, danger row included.
        str1 = str1 & " Where SvcOrderBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
        str1 = str1 & " And SvcOrderBill.OrderDangerID=SvcOrderDanger.OrderDangerID"
        str1 = str1 & " And SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
        str1 = str1 & " And SvcOrderBill.OrderSubQtyID=SvcOrderQuantity.OrderQuantityID"
        str1 = str1 & " And SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID"
        str1 = str1 & " And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
        str1 = str1 & " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"

        str1 = str1 & " And (SvcOrderBill.OrderBillID=" & lID & ")"

        rs = G_objService.DBConnection.Execute(str1)

        If Not rs.EOF Then
            If bShow10 Then
                str = str & Get11TJ(rs)
            End If
            ' WholePartType 1 or 1001 selects the per-house-bill path. Every other value emits one
            ' block built from the master order row.
            If rs.Fields("WholePartType").Value = 1001 Or rs.Fields("WholePartType").Value = 1 Then
                rs1 = New ADODB.Recordset
                rs1 = G_objService.DBConnection.Execute("Select SvcHBill.* From SvcHBill Where  SvcHBill.OrderBillID = " & rs.Fields("OrderBillID").Value)


                Do While Not rs1.EOF
                    lHBillID = G_objService.SB_MyVal(rs1.Fields("HBillID").Value)
                    strMBLCode = G_objService.SB_MyTrim(rs1.Fields("MBLCode").Value)


                    ' The record order 12, 13, 16, 21, 26, 41, 43, 44, 47, 51 is the same in both
                    ' branches. Only 12, 41, 47 and 51 take house-bill data: the house MBLCode and
                    ' the quantity, cargo name and container rows linked to lHBillID.
                    str = str & Get12TJ1(rs, strMBLCode)
                    str = str & Get13TJ(rs)
                    str = str & Get16TJ(rs)
                    str = str & Get21TJ(rs)
                    str = str & Get26TJ(rs)

                    '41整合信息从散货表取产生 分单的信息
                    str = str & Get41TJ1(rs, lHBillID)
                    str = str & Get43TJ(rs)
                    str = str & Get44TJ(rs)
                    '42整合信息从散货表取产生 分单的信息
                    str = str & Get47TJ1(rs, lHBillID)
                    str = str & Get51TJ1(rs, lHBillID)
                    rs1.MoveNext()
                Loop
                rs1.Close()
            Else
                str = str & Get12TJ(rs)
                str = str & Get13TJ(rs)
                str = str & Get16TJ(rs)
                str = str & Get21TJ(rs)
                str = str & Get26TJ(rs)
                str = str & Get41TJ(rs)
                str = str & Get43TJ(rs)
                str = str & Get44TJ(rs)
                str = str & Get47TJ(rs)
                str = str & Get51TJ(rs)
            End If
        End If
        rs.Close()
        ' StrConv with vbNarrow turns full-width characters in names and addresses into their
        ' half-width forms before the text is returned.
        GetOrderBillTJ = StrConv(str, vbNarrow)

    End Function

    ''' <summary>
    ''' Record 12 is laid out as "12", three spaces, DRCode padded to 20, 37 blanks, a payment flag,
    ''' then a nine-character transport mode. MstPayModeType 0 gives "P", and every other value
    ''' gives "C".
    ''' </summary>
    Public Function Get12TJ(ByRef rs As ADODB.Recordset) As String
        Dim str As String
        Dim rs1 As ADODB.Recordset
        If True Then
            str = "12" & "   "
            str = str & FormatField2(G_objService.SB_MyTrim(rs.Fields("DRCode").Value), 20)
            str = str & FormatField2("", 37)
            If G_objService.SB_MyVal(rs.Fields("MstPayModeType").Value) = 0 Then
                str = str & "P"
            Else
                str = str & "C"
            End If
            ' TransModeType 4, 3, 1 and 0 map to CY/CY, CFS/CY, CY/CFS and CFS/CFS. Any other
            ' value, such as 2, appends nothing, so the line ends after the payment flag.
            If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 4 Then
                str = str & "CY/CY    "
            End If
            If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 3 Then
                str = str & "CFS/CY   "
            End If
            If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 1 Then
                str = str & "CY/CFS   "
            End If
            If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 0 Then
                str = str & "CFS/CFS  "
            End If

        End If
        Get12TJ = str & vbCrLf
    End Function
    ''' <summary>
    ''' Builds the same layout as Get12TJ, but the bill number comes from the house bill's MBLCode
    ''' instead of the order's DRCode. Payment and transport mode are still read from the order row.
    ''' </summary>
    Public Function Get12TJ1(ByRef rs As ADODB.Recordset, ByVal strMBLCode As String) As String
        Dim str As String
        Dim rs1 As ADODB.Recordset
        If True Then
            str = "12" & "   "
            str = str & FormatField2(strMBLCode, 20)
            str = str & FormatField2("", 37)
            If G_objService.SB_MyVal(rs.Fields("MstPayModeType").Value) = 0 Then
                str = str & "P"
            Else
                str = str & "C"
            End If
            If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 4 Then
                str = str & "CY/CY    "
            End If
            If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 3 Then
                str = str & "CFS/CY   "
            End If
            If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 1 Then
                str = str & "CY/CFS   "
            End If
            If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 0 Then
                str = str & "CFS/CFS  "
            End If

        End If
        Get12TJ1 = str & vbCrLf
    End Function


    ''' <summary>
    ''' Record 13 holds two port pairs, discharge port then delivery port, each as a code cut to
    ''' five characters plus a name padded to 20. The discharge port is looked up through
    ''' SvcOrderDisVslvoyage and the delivery port through SvcOrderPort.
    ''' </summary>
    Private Function Get13TJ(ByRef rs As ADODB.Recordset) As String
        Dim str As String
        Dim rs1 As ADODB.Recordset
        Dim strLoadPortEDICode As String
        Dim strDeliveryPortEDICode As String

        str = "13" & "   "

        rs1 = G_objService.DBConnection.Execute("Select MTPort.TJEDICode,MTPort.PortNo,MTPort.PortNameC,MTPort.TJPortNameC From MTPort,SvcOrderDisVslvoyage,SvcOrderBill Where SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID and SvcOrderDisVslvoyage.DischargePortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        ' When a query returns no row, that pair is left out entirely, so the delivery port would
        ' start where the discharge port should have been.
        If Not rs1.EOF Then
            str = str & FormatField2(Left(G_objService.SB_MyTrim(rs1.Fields("TJEDICode").Value), 5), 5)
            str = str & FormatField2(G_objService.SB_MyTrim(rs1.Fields("TJPortNameC").Value), 20)

        End If

        rs1.Close()
        str = str & ""

        rs1 = G_objService.DBConnection.Execute("Select MTPort.TJEDICode,MTPort.PortNo,MTPort.PortNameC,MTPort.TJPortNameC From MTPort,SvcOrderPort,SvcOrderBill Where  SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID and SvcOrderPort.DeliveryPortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        If Not rs1.EOF Then
            str = str & FormatField2(Left(G_objService.SB_MyTrim(rs1.Fields("TJEDICode").Value), 5), 5)
            str = str & FormatField2(G_objService.SB_MyTrim(rs1.Fields("TJPortNameC").Value), 20)

        End If
        rs1.Close()
        Get13TJ = str & vbCrLf
    End Function

    Private Function Get16TJ(ByRef rs As ADODB.Recordset) As String
        Dim str As String

        ' The record tag, with its padding spaces, is passed into FormatShipper4 along with the
        ' trimmed shipper text and the limit 200. The returned text gets one CRLF appended.
        str = FormatShipper4("16                    ", G_objService.SB_MyTrim(rs.Fields("SHIPPER").Value), 200)

        Get16TJ = str & vbCrLf
    End Function
    Private Function Get17TJ(ByRef rs As ADODB.Recordset) As String
        Dim str As String
        str = FormatShipper4("17                    ", G_objService.SB_MyTrim(rs.Fields("Consignee").Value), 200)

        Get17TJ = str & vbCrLf

    End Function

    Private Function Get26TJ(ByRef rs As ADODB.Recordset) As String
        Dim str As String
        ' The prefix for record 26 carries one more space than the prefixes for records 16 and 21.
        str = FormatShipper4("26                     ", G_objService.SB_MyTrim(rs.Fields("Notifier").Value), 200)
        Get26TJ = str & vbCrLf

    End Function

    Private Function Get21TJ(ByVal rs As ADODB.Recordset) As String
        Dim str As String

        ' Record 21 is filled from the Consignee field.
        str = FormatShipper4("21                    ", G_objService.SB_MyTrim(rs.Fields("Consignee").Value), 200)
        Get21TJ = str & vbCrLf

    End Function

    Private Function Get41TJ(ByRef rs As ADODB.Recordset) As String
        Dim str As String

        ' The fixed prefix is followed by the quantity with no decimals in 6, eight spaces, the
        ' weight with two decimals in 12 and the volume with three decimals in 9.
        str = "41   1                 N"
        str = str & FormatField1(FormatNum(G_objService.SB_MyTrim(rs.Fields("QuantityCount").Value), 0), 6)
        str = str & "        "
        str = str & FormatField1(FormatNum(G_objService.SB_MyTrim(rs.Fields("WeightCount").Value), 2), 12)
        str = str & FormatField1(FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 3), 9)  '立方
        ' Removing the points makes the decimals implied: a weight formatted as 1234.50 is written
        ' as 123450. Padding is applied before the removal, so each field that held a point ends
        ' one character shorter. PackageNo is appended afterwards and keeps any points.
        str = Replace(str, ".", "")
        str = str & FormatField2(G_objService.SB_MyTrim(rs.Fields("PackageNo").Value), 8)
        Get41TJ = str & vbCrLf

    End Function
    ''' <summary>
    ''' Builds the same record 41 layout as Get41TJ, but takes the figures from the SvcOrderQuantity
    ''' row that the house bill points to through OrderQuantityID.
    ''' </summary>
    Private Function Get41TJ1(ByRef rs As ADODB.Recordset, ByVal lHBillID As Integer) As String
        Dim str As String
        Dim rs1 As New ADODB.Recordset
        rs1 = G_objService.DBConnection.Execute("Select SvcOrderQuantity.* From SvcHBill,SvcOrderQuantity Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID and SvcHBill.HBillID = " & lHBillID)
        ' With no quantity row for the house bill, nothing is returned, so no line is written.
        If Not rs1.EOF Then
            str = "41   1                 N"
            str = str & FormatField1(FormatNum(G_objService.SB_MyTrim(rs1.Fields("QuantityCount").Value), 0), 6)
            str = str & "        "
            str = str & FormatField1(FormatNum(G_objService.SB_MyTrim(rs1.Fields("WeightCount").Value), 2), 12)
            str = str & FormatField1(FormatNum(G_objService.SB_MyTrim(rs1.Fields("VolumnCount").Value), 3), 9)  '立方
            str = Replace(str, ".", "")
            str = str & FormatField2(G_objService.SB_MyTrim(rs1.Fields("PackageNo").Value), 8) & vbCrLf
        End If
        rs1.Close()
        Get41TJ1 = str
    End Function
    Private Function Get43TJ(ByRef rs As ADODB.Recordset) As String
        Dim str As String
        Dim rs1 As ADODB.Recordset
        ' The record is "43   1" and is written only when IMDGCode is non-empty after trimming.
        ' Otherwise the function returns nothing, and the caller's concatenation adds no line.
        If G_objService.SB_MyTrim(rs.Fields("IMDGCode").Value) <> "" Then
            str = "43" & "   " & "1"
            Get43TJ = str & vbCrLf
        End If
    End Function
    Private Function Get44TJ(ByRef rs As ADODB.Recordset) As String
        Dim str As String

        ' The Mark text goes into FormatShipper4 behind the prefix "44   1  ", with the limit 200.
        str = FormatShipper4("44   1  ", G_objService.SB_MyTrim(rs.Fields("Mark").Value), 200)

        Get44TJ = str & vbCrLf
    End Function

    Private Function Get47TJ(ByRef rs As ADODB.Recordset) As String
        Dim str As String

        ' Unlike the party records, cargo names go through FormatShipper6, with the prefix "47
        ' 1" and the limit 200.
        str = FormatShipper6("47   1", G_objService.SB_MyTrim(rs.Fields("CargoName").Value), 200)

        Get47TJ = str & vbCrLf
    End Function

    Private Function Get47TJ1(ByRef rs As ADODB.Recordset, ByVal lHBillID As Integer) As String
        Dim str As String
        Dim rs1 As New ADODB.Recordset

        ' Reads the cargo name row that the house bill points to through OrderCargoNameID.
        rs1 = G_objService.DBConnection.Execute("Select SvcOrderCargoName.* From SvcHBill,SvcOrderCargoName Where SvcHBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID and SvcHBill.HBillID = " & lHBillID)

        ' With no cargo name row for the house bill, nothing is returned, so no line is written.
        If Not rs1.EOF Then
            str = FormatShipper6("47   1", G_objService.SB_MyTrim(rs1.Fields("CargoName").Value), 200) & vbCrLf
        End If
        rs1.Close()
        Get47TJ1 = str
    End Function

    ''' <summary>
    ''' Writes one record 51 for every SvcConBill row of the order bill. With no container rows the
    ''' result is empty.
    ''' </summary>
    Private Function Get51TJ(ByRef rs As ADODB.Recordset) As String
        Dim str As String
        Dim rs1 As ADODB.Recordset
        Dim strContainerTypeNo As String
        Dim strSealCode As String

        rs1 = G_objService.DBConnection.Execute("Select SvcConBill.ConWt,SvcConBill.TotalQty,SvcConBill.TotalWt,SvcConBill.TotalVol,SvcConBill.ContainerTypeNo,SvcConBill.ContainerCode,SvcConBill.SealCode From SvcConBill Where (SvcConBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        Do While Not rs1.EOF
            str = str & "51" & "   "
            str = str & FormatField2(G_objService.SB_MyTrim(rs1.Fields("ContainerCode").Value), 11)
            strSealCode = G_objService.SB_MyTrim(rs1.Fields("SealCode").Value)
            ' Seal codes starting with "IRISL" are shortened to "IRSL" plus their last six
            ' characters, so "IRISL1234567" becomes "IRSL234567".
            If Left(strSealCode, 5) = "IRISL" Then
                strSealCode = "IRSL" & Right(G_objService.SB_MyTrim(rs1.Fields("SealCode").Value), 6)
            End If
            str = str & FormatField2(strSealCode, 10)
            strContainerTypeNo = G_objService.SB_MyTrim(rs1.Fields("ContainerTypeNo").Value)
            ' The types 20HD and 20DG are written as 20GP, and 40DG as 40GP. Every other type code
            ' passes through unchanged, padded to 4.
            If strContainerTypeNo = "20HD" Then strContainerTypeNo = "20GP"
            If strContainerTypeNo = "20DG" Then strContainerTypeNo = "20GP"
            If strContainerTypeNo = "40DG" Then strContainerTypeNo = "40GP"
            str = str & FormatField2(strContainerTypeNo, 4)
            str = str & "F"
            str = str & FormatField1(FormatNum(G_objService.SB_MyTrim(rs1.Fields("TotalQty").Value), 0), 6)
            ' The package code comes from the order row (rs), not the container row, so every
            ' container line of a bill repeats it.
            str = str & FormatField2(G_objService.SB_MyTrim(rs.Fields("PackageNo").Value), 8)
            str = str & "                                         "
            str = str & FormatField1(FormatNum(G_objService.SB_MyTrim(rs1.Fields("TotalWt").Value), 2), 9)
            str = str & FormatField1(FormatNum(G_objService.SB_MyVal(rs1.Fields("ConWt").Value), 0), 6)
            str = str & FormatField1(FormatNum(G_objService.SB_MyTrim(rs1.Fields("TotalVol").Value), 3), 6)
            str = str & "N"
            ' This Replace runs on everything built so far, not just the current line. Points in
            ' container codes, seals and package codes of earlier lines are removed as well as
            ' decimal points.
            str = Replace(str, ".", "")
            str = str & vbCrLf
            rs1.MoveNext()
        Loop
        rs1.Close()
        Get51TJ = str
    End Function

    ''' <summary>
    ''' Writes record 51 lines for one house bill, merging its SvcConDetail rows by container code
    ''' and seal. The detail quantity, weight and volume are summed per group, while ConWt and the
    ''' type come from SvcConBill.
    ''' </summary>
    Private Function Get51TJ1(ByRef rs As ADODB.Recordset, ByVal lHBillID As Integer) As String
        Dim str As String
        Dim rs1 As ADODB.Recordset
        Dim strContainerTypeNo As String
        Dim strSealCode As String
        ' The sentinel text in ContainerCode and SealCode means no row has been read yet. The
        ' first row overwrites both values, so it always falls into the matching branch.
        Dim ContainerCode As String = "google"
        Dim SealCode As String = "google"
        Dim TotalQty As Decimal = 0
        Dim TotalWt As Decimal = 0
        Dim TotalVol As Decimal = 0
        Dim ConWt As Decimal = 0
        Dim n As Integer = 0
        ' The rows are sorted by ContainerCode so that the rows of one container arrive together.
        ' Rows merge only when they are consecutive, so seals interleaved under one code produce
        ' separate lines.
        rs1 = G_objService.DBConnection.Execute("Select SvcConBill.ConWt,SvcConDetail.ConQty as TotalQty,SvcConDetail.ConWt as TotalWt,SvcConDetail.ConVol as TotalVol,SvcConBill.ContainerTypeNo,SvcConBill.ContainerCode,SvcConBill.SealCode From SvcConBill,SvcConDetail Where SvcConDetail.ConBillID=SvcConBill.ConBillID and SvcConDetail.HBillID=" & lHBillID & " Order By SvcConBill.ContainerCode")
        Do While Not rs1.EOF


            If ContainerCode = "google" Then ContainerCode = G_objService.SB_MyTrim(rs1.Fields("ContainerCode").Value)
            If SealCode = "google" Then SealCode = G_objService.SB_MyTrim(rs1.Fields("SealCode").Value)

            If ContainerCode = G_objService.SB_MyTrim(rs1.Fields("ContainerCode").Value) And SealCode = G_objService.SB_MyTrim(rs1.Fields("SealCode").Value) Then

                ' Matching rows add to the running totals, while the type and ConWt simply take
                ' the latest row's value. For example, rows A/S1 qty 10, A/S1 qty 5, B/S2 qty 3
                ' yield A with 15, then B with 3.
                TotalQty = TotalQty + FormatNum(G_objService.SB_MyTrim(rs1.Fields("TotalQty").Value), 0)
                TotalWt = TotalWt + FormatNum(G_objService.SB_MyTrim(rs1.Fields("TotalWt").Value), 2)
                TotalVol = TotalVol + FormatNum(G_objService.SB_MyTrim(rs1.Fields("TotalVol").Value), 3)
                strContainerTypeNo = G_objService.SB_MyTrim(rs1.Fields("ContainerTypeNo").Value)
                ConWt = G_objService.SB_MyVal(rs1.Fields("ConWt").Value)

            Else
                ' A change of container or seal writes out the finished group, then starts the
                ' next group from the current row's values instead of zero.
                str = str & "51" & "   "
                str = str & FormatField2(G_objService.SB_MyTrim(ContainerCode), 11)
                strSealCode = G_objService.SB_MyTrim(SealCode)
                If Left(strSealCode, 5) = "IRISL" Then
                    strSealCode = "IRSL" & Right(G_objService.SB_MyTrim(SealCode), 6)
                End If
                str = str & FormatField2(strSealCode, 10)
                If strContainerTypeNo = "20HD" Then strContainerTypeNo = "20GP"
                If strContainerTypeNo = "20DG" Then strContainerTypeNo = "20GP"
                If strContainerTypeNo = "40DG" Then strContainerTypeNo = "40GP"
                str = str & FormatField2(strContainerTypeNo, 4)
                str = str & "F"
                str = str & FormatField1(FormatNum(G_objService.SB_MyTrim(TotalQty), 0), 6)
                str = str & FormatField2(G_objService.SB_MyTrim(rs.Fields("PackageNo").Value), 8)
                str = str & "                                         "
                str = str & FormatField1(FormatNum(G_objService.SB_MyTrim(TotalWt), 2), 9)
                str = str & FormatField1(FormatNum(G_objService.SB_MyVal(ConWt), 0), 6)
                str = str & FormatField1(FormatNum(G_objService.SB_MyTrim(TotalVol), 3), 6)
                str = str & "N"
                str = Replace(str, ".", "")
                str = str & vbCrLf
                ContainerCode = G_objService.SB_MyTrim(rs1.Fields("ContainerCode").Value)
                SealCode = G_objService.SB_MyTrim(rs1.Fields("SealCode").Value)
                strContainerTypeNo = G_objService.SB_MyTrim(rs1.Fields("ContainerTypeNo").Value)
                ConWt = G_objService.SB_MyVal(rs1.Fields("ConWt").Value)
                TotalQty = FormatNum(G_objService.SB_MyTrim(rs1.Fields("TotalQty").Value), 0)
                TotalWt = FormatNum(G_objService.SB_MyTrim(rs1.Fields("TotalWt").Value), 2)
                TotalVol = FormatNum(G_objService.SB_MyTrim(rs1.Fields("TotalVol").Value), 3)
            End If
            ' n becomes 1 once any row has been read. It tells the code after the loop that one
            ' last group is still held in the variables and has not been written.
            n = 1
            rs1.MoveNext()
        Loop
        rs1.Close()

        ' Writes out the final group. When the house bill has no container rows, n stays 0 and the
        ' result is empty.
        If n = 1 Then
            str = str & "51" & "   "
            str = str & FormatField2(G_objService.SB_MyTrim(ContainerCode), 11)
            strSealCode = G_objService.SB_MyTrim(SealCode)
            If Left(strSealCode, 5) = "IRISL" Then
                strSealCode = "IRSL" & Right(G_objService.SB_MyTrim(SealCode), 6)
            End If
            str = str & FormatField2(strSealCode, 10)
            strContainerTypeNo = G_objService.SB_MyTrim(strContainerTypeNo)
            If strContainerTypeNo = "20HD" Then strContainerTypeNo = "20GP"
            If strContainerTypeNo = "20DG" Then strContainerTypeNo = "20GP"
            If strContainerTypeNo = "40DG" Then strContainerTypeNo = "40GP"
            str = str & FormatField2(strContainerTypeNo, 4)
            str = str & "F"
            str = str & FormatField1(FormatNum(G_objService.SB_MyTrim(TotalQty), 0), 6)
            str = str & FormatField2(G_objService.SB_MyTrim(rs.Fields("PackageNo").Value), 8)
            str = str & "                                         "
            str = str & FormatField1(FormatNum(G_objService.SB_MyTrim(TotalWt), 2), 9)
            str = str & FormatField1(FormatNum(G_objService.SB_MyVal(ConWt), 0), 6)
            str = str & FormatField1(FormatNum(G_objService.SB_MyTrim(TotalVol), 3), 6)
            str = str & "N"
            str = Replace(str, ".", "")
            str = str & vbCrLf
        End If
        Get51TJ1 = str
    End Function
    Public Function Get99TJ(ByVal lCount As Integer) As String
        Dim str As String
        ' The trailer is "99DOC" followed by the count with no padding, for example "99DOC5". It
        ' ends with two CRLFs, which leaves a blank line after it.
        str = "99" & "DOC" & lCount.ToString
        Get99TJ = str & vbCrLf & vbCrLf
    End Function
    ''' <summary>
    ''' Maps a container name to a four-character type code by its leading characters. "40HQ" gives
    ''' 45G0, any other name starting with "40" gives 42G0 and "45" gives 45G0. Everything else,
    ''' including "20GP" and an empty name, gives 22G1.
    ''' </summary>
    Private Function SvtContainerType(ByVal strName As String) As String
        Dim str As String
        str = ""
        If Left(strName, 4) = "40HQ" Then
            str = "45G0"
        Else
            Select Case Left(strName, 2)
                Case "40"
                    str = "42G0"
                Case "45"
                    str = "45G0"
                Case Else
                    str = "22G1"
            End Select
        End If
        SvtContainerType = str
    End Function
End Module
