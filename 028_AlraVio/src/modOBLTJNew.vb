' Builds a fixed-width text message for one order bill, one record per line, each line starting
' with a two-digit record number and ending in CRLF. GetOrderBillTJNew reads the bill with one
' joined query and hands that recordset to the GetNN helpers, which run their own lookups on
' G_objService.DBConnection and return finished lines. A bill whose WholePartType is 1 or 1001 is
' written once per SvcHBill row, using house-level quantity, cargo and container data; any other
' bill is written once from the master data. Get00TJNew and Get99TJNew build a header and a
' trailer line, which GetOrderBillTJNew does not add itself.
Imports ADODB

Module modOBLTJNew

    ''' <summary>
    ''' Returns the 00 header line: fixed text, then the current time as yyMMddHHmm (ten digits: two
    ''' each for year, month, day, hour and minute), then fixed trailing text. The timestamp is the
    ''' only varying part, so two calls within the same minute return identical lines.
    ''' </summary>
    Public Function Get00TJNew(ByVal lType As Integer, ByVal strType As String, ByVal strTypeDes As String) As String
        Dim strTemp As String

        strTemp = "00D/RSHIPPING DOCUMENT   YAKE    PENTJG                          " & Format(Now, "yyMMddHHmm") & "        3.0"

        Get00TJNew = strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' Builds the 11 line: vessel name in 30, voyage in 12, then ShippingDate and ArriveDate as
    ''' yyyyMMdd; GetOrderBillTJNew calls it only when bShow10 is True.
    ''' </summary>
    Function Get11TJNew(ByRef rs As ADODB.Recordset) As String
        Dim tmprs As ADODB.Recordset
        Dim strTemp As String

        strTemp = "11           "

        ' The *= operator is SQL Server's old left-outer-join syntax, so a bill whose VessleNo has
        ' no MTVessle row still returns a row, with a null VessleNameC, rather than no row.
        tmprs = G_objService.DBConnection.Execute("Select MTVessle.VessleNameC From MTVessle,SvcOrderBill Where  SvcOrderBill.VessleNo *= MTVessle.VessleNo And (OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        strTemp = strTemp & modOBLSvc.FormatField2(G_objService.SB_MyTrim(tmprs.Fields("VessleNameC").Value), 30)
        strTemp = strTemp & modOBLSvc.FormatField2(G_objService.SB_MyTrim(rs.Fields("VOYAGE").Value), 12)
        strTemp = strTemp & Format(G_objService.DB_MyDate(rs.Fields("ShippingDate").Value), "yyyyMMdd") 'ÆðÔËÈÕ
        strTemp = strTemp & Format(G_objService.DB_MyDate(rs.Fields("ArriveDate").Value), "yyyyMMdd") 'ÈÎÎñÈÕÆÚ

        Get11TJNew = strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' Entry point for one bill: lID selects the SvcOrderBill row, and each record group comes out
    ''' in the order 12, 13, 16, 21, 26, 41, 43, 44, 47, 51, optionally preceded by one 11 line.
    ''' </summary>
    Public Function GetOrderBillTJNew(ByVal lID As Integer, ByVal bShow10 As Boolean, ByVal lType As Integer) As String
        Dim strTemp, strSQL, strMBLCode As String
        Dim rs, rs1 As ADODB.Recordset
        Dim lHBillID As Integer

        ' These are inner joins across eight tables, so if any linked row (cargo name, danger,
        ' shipper, quantity, discharge voyage, customer or port) is missing, no row comes back and
        ' no bill lines are appended.
        strSQL = "Select *,SvcOrderQuantity.CargoNameC As EDIDRCode,SvcOrderBill.OrderBillID from SvcOrderBill,SvcOrderCargoName,SvcOrderShipper,SvcOrderQuantity,SvcOrderDisVslvoyage,SvcOrderCustomer,SvcOrderPort,SvcOrderDanger"
        strSQL = strSQL & " Where SvcOrderBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
        strSQL = strSQL & " And SvcOrderBill.OrderDangerID=SvcOrderDanger.OrderDangerID"
        strSQL = strSQL & " And SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
        strSQL = strSQL & " And SvcOrderBill.OrderSubQtyID=SvcOrderQuantity.OrderQuantityID"
        strSQL = strSQL & " And SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID"
        strSQL = strSQL & " And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
        strSQL = strSQL & " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
        strSQL = strSQL & " And (SvcOrderBill.OrderBillID=" & lID & ")"
        rs = G_objService.DBConnection.Execute(strSQL)

        If Not rs.EOF Then
            If bShow10 = True Then
                strTemp = strTemp & Get11TJNew(rs)
            End If

            ' Split case: one full record group per SvcHBill row of this bill. The 12 line carries
            ' that house row's MBLCode and the 41, 47 and 51 lines come from the house bill, while
            ' 13, 16, 21, 26, 43 and 44 repeat the master bill's data in every group. With zero
            ' house rows no 12 to 51 lines are written, only the optional 11 line.
            If (rs.Fields("WholePartType").Value = 1001) Or (rs.Fields("WholePartType").Value = 1) Then
                rs1 = New ADODB.Recordset
                rs1 = G_objService.DBConnection.Execute("Select SvcHBill.* From SvcHBill Where  SvcHBill.OrderBillID = " & rs.Fields("OrderBillID").Value)
                Do While Not rs1.EOF
                    lHBillID = G_objService.SB_MyVal(rs1.Fields("HBillID").Value)
                    strMBLCode = G_objService.SB_MyTrim(rs1.Fields("MBLCode").Value)
                    strTemp = strTemp & Get12TJNew1(rs, strMBLCode)
                    strTemp = strTemp & Get13TJNew(rs)
                    strTemp = strTemp & Get16TJNew(rs)
                    strTemp = strTemp & Get21TJNew(rs)
                    strTemp = strTemp & Get26TJNew(rs)
                    strTemp = strTemp & Get41TJNew1(rs, lHBillID)
                    strTemp = strTemp & Get43TJNew(rs)
                    strTemp = strTemp & Get44TJNew(rs)
                    strTemp = strTemp & Get47TJNew1(rs, lHBillID)
                    strTemp = strTemp & Get51TJNew1(rs, lHBillID)
                    rs1.MoveNext()
                Loop
            Else
                ' Whole-bill case: a single group built entirely from the joined master recordset.
                strTemp = strTemp & Get12TJNew(rs)
                strTemp = strTemp & Get13TJNew(rs)
                strTemp = strTemp & Get16TJNew(rs)
                strTemp = strTemp & Get21TJNew(rs)
                strTemp = strTemp & Get26TJNew(rs)
                strTemp = strTemp & Get41TJNew(rs)
                strTemp = strTemp & Get43TJNew(rs)
                strTemp = strTemp & Get44TJNew(rs)
                strTemp = strTemp & Get47TJNew(rs)
                strTemp = strTemp & Get51TJNew(rs)
            End If
        End If

        ' VbStrConv.Narrow turns full-width characters into their half-width forms, so full-width
        ' letters, digits and spaces in the source fields come out single-width in the fixed-width
        ' layout.
        GetOrderBillTJNew = StrConv(strTemp, VbStrConv.Narrow)
    End Function

    ''' <summary>
    ''' Builds the 12 line: prefix, DRCode in 20, 37 blank, one pay-mode letter, then a
    ''' nine-character transport mode. MstPayModeType 0 gives P and any other value gives C.
    ''' </summary>
    Function Get12TJNew(ByRef rs As ADODB.Recordset) As String
        Dim tmprs As ADODB.Recordset
        Dim strTemp As String

        strTemp = "12   "
        strTemp = strTemp & modOBLSvc.FormatField2(G_objService.SB_MyTrim(rs.Fields("DRCode").Value), 20)
        strTemp = strTemp & modOBLSvc.FormatField2("", 37)
        If G_objService.SB_MyVal(rs.Fields("MstPayModeType").Value) = 0 Then
            strTemp = strTemp & "P"
        Else
            strTemp = strTemp & "C"
        End If

        ' Only TransModeType 4, 3, 1 and 0 are mapped; any other value, such as 2, appends
        ' nothing, so the line ends right after the pay-mode letter. Each mapped string is
        ' space-padded to nine characters so the field keeps the same width.
        If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 4 Then
            strTemp = strTemp & "CY/CY    "
        End If

        If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 3 Then
            strTemp = strTemp & "CFS/CY   "
        End If

        If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 1 Then
            strTemp = strTemp & "CY/CFS   "
        End If

        If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 0 Then
            strTemp = strTemp & "CFS/CFS  "
        End If

        Get12TJNew = strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' Same layout as Get12TJNew, but the 20-character bill number is the house row's MBLCode
    ''' supplied by the loop in GetOrderBillTJNew instead of the master DRCode.
    ''' </summary>
    Function Get12TJNew1(ByRef rs As ADODB.Recordset, ByVal strMBLCode As String) As String
        Dim tmprs As ADODB.Recordset
        Dim strTemp As String

        strTemp = "12   "
        strTemp = strTemp & modOBLSvc.FormatField2(strMBLCode, 20)
        strTemp = strTemp & modOBLSvc.FormatField2("", 37)
        If G_objService.SB_MyVal(rs.Fields("MstPayModeType").Value) = 0 Then
            strTemp = strTemp & "P"
        Else
            strTemp = strTemp & "C"
        End If

        If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 4 Then
            strTemp = strTemp & "CY/CY    "
        End If

        If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 3 Then
            strTemp = strTemp & "CFS/CY   "
        End If

        If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 1 Then
            strTemp = strTemp & "CY/CFS   "
        End If

        If G_objService.SB_MyVal(rs.Fields("TransModeType").Value) = 0 Then
            strTemp = strTemp & "CFS/CFS  "
        End If

        Get12TJNew1 = strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' Builds the 13 line: fixed origin text, then the discharge port and the delivery port, each
    ''' as the first five characters of TJEDICode followed by TJPortNameC in 20.
    ''' </summary>
    Private Function Get13TJNew(ByRef rs As ADODB.Recordset) As String
        Dim tmprs, tmprs2 As ADODB.Recordset
        Dim strTemp, strTemp2 As String

        strTemp = "13"
        strTemp = strTemp & "                         CNTXGXINGANG             "
        ' The discharge port is reached through SvcOrderDisVslvoyage.DischargePortNo; the outer
        ' join keeps the row when that port number has no MTPort entry, giving a null code and
        ' name. If the lookup returns no row at all, both fields are skipped and the delivery port
        ' fields shift left into their place.
        tmprs = G_objService.DBConnection.Execute("Select MTPort.TJEDICode,MTPort.PortNo,MTPort.PortNameC,MTPort.TJPortNameC From MTPort,SvcOrderDisVslvoyage,SvcOrderBill Where SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID and SvcOrderDisVslvoyage.DischargePortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        If Not tmprs.EOF Then
            strTemp = strTemp & modOBLSvc.FormatField2(Left(G_objService.SB_MyTrim(tmprs.Fields("TJEDICode").Value), 5), 5)
            strTemp = strTemp & modOBLSvc.FormatField2(G_objService.SB_MyTrim(tmprs.Fields("TJPortNameC").Value), 20)
        End If

        strTemp = strTemp & ""

        ' The delivery port is looked up the same way through SvcOrderPort.DeliveryPortNo.
        tmprs = G_objService.DBConnection.Execute("Select MTPort.TJEDICode,MTPort.PortNo,MTPort.PortNameC,MTPort.TJPortNameC From MTPort,SvcOrderPort,SvcOrderBill Where  SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID and SvcOrderPort.DeliveryPortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        If Not tmprs.EOF Then
            strTemp = strTemp & modOBLSvc.FormatField2(Left(G_objService.SB_MyTrim(tmprs.Fields("TJEDICode").Value), 5), 5)
            strTemp = strTemp & modOBLSvc.FormatField2(G_objService.SB_MyTrim(tmprs.Fields("TJPortNameC").Value), 20)
        End If

        Get13TJNew = strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' 16 line from the SHIPPER text; how that text is laid out after the prefix, with 200 passed
    ''' as the limit, is decided by FormatShipper4, and only one CRLF is added at the end.
    ''' </summary>
    Private Function Get16TJNew(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = strTemp & modOBLSvc.FormatShipper4("16                    ", G_objService.SB_MyTrim(rs.Fields("SHIPPER").Value), 200)

        Get16TJNew = strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' 17 line built from Consignee with the same FormatShipper4 layout as the 16 line.
    ''' </summary>
    Private Function Get17TJNew(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = strTemp & modOBLSvc.FormatShipper4("17                    ", G_objService.SB_MyTrim(rs.Fields("Consignee").Value), 200)

        Get17TJNew = strTemp & vbCrLf
    End Function
    ''' <summary>
    ''' 26 line from the Notifier text; its prefix carries a 1 after the record number, unlike the
    ''' 16 and 21 prefixes.
    ''' </summary>
    Private Function Get26TJNew(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = strTemp & modOBLSvc.FormatShipper4("26   1                 ", G_objService.SB_MyTrim(rs.Fields("Notifier").Value), 200)

        Get26TJNew = strTemp & vbCrLf
    End Function
    ''' <summary>
    ''' 21 line, also from Consignee, so its text is the same as what Get17TJNew would produce under
    ''' a different record number.
    ''' </summary>
    Private Function Get21TJNew(ByVal rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = strTemp & modOBLSvc.FormatShipper4("21                    ", G_objService.SB_MyTrim(rs.Fields("Consignee").Value), 200)

        Get21TJNew = strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' 41 line for a whole bill: flag Y when UNCode is not blank, else N, then package count (6, 0
    ''' decimals), package type text (8), weight (12, 2 decimals) and volume (9, 3 decimals), all
    ''' from the master recordset.
    ''' </summary>
    Private Function Get41TJNew(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = "41   1                 "
        If Not G_objService.SB_MyTrim(rs.Fields("UNCode").Value) = "" Then
            strTemp = strTemp & "Y"
        Else
            strTemp = strTemp & "N"
        End If
        strTemp = strTemp & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyTrim(rs.Fields("QuantityCount").Value), 0), 6)
        strTemp = strTemp & modOBLSvc.FormatField2(G_objService.SB_MyTrim(rs.Fields("PackageNo").Value), 8)
        strTemp = strTemp & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyTrim(rs.Fields("WeightCount").Value), 2), 12)
        strTemp = strTemp & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 3), 9)

        ' Removing every dot turns the decimal values into implied-decimal digits, so a weight
        ' rendered as 12.50 is written as 1250; it also strips any dot that appears in the
        ' PackageNo text.
        strTemp = Replace(strTemp, ".", "")

        Get41TJNew = strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' House version: the amounts come from the SvcOrderQuantity row linked through
    ''' SvcHBill.OrderQuantityID, while the Y/N flag still uses the master UNCode. When the house
    ''' bill has no linked quantity row it returns no text and no CRLF, so that group simply has no
    ''' 41 line.
    ''' </summary>
    Private Function Get41TJNew1(ByRef rs As ADODB.Recordset, ByVal lHBillID As Integer) As String
        Dim strTemp As String
        Dim tmprs As New ADODB.Recordset

        tmprs = G_objService.DBConnection.Execute("Select SvcOrderQuantity.* From SvcHBill,SvcOrderQuantity Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID and SvcHBill.HBillID = " & lHBillID)
        If Not tmprs.EOF Then
            strTemp = "41   1                 "
            If Not G_objService.SB_MyTrim(rs.Fields("UNCode").Value) = "" Then
                strTemp = strTemp & "Y"
            Else
                strTemp = strTemp & "N"
            End If
            strTemp = strTemp & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyTrim(tmprs.Fields("QuantityCount").Value), 0), 6)
            strTemp = strTemp & modOBLSvc.FormatField2(G_objService.SB_MyTrim(tmprs.Fields("PackageNo").Value), 8)
            strTemp = strTemp & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyTrim(tmprs.Fields("WeightCount").Value), 2), 12)
            strTemp = strTemp & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyTrim(tmprs.Fields("VolumnCount").Value), 3), 9)
            strTemp = Replace(strTemp, ".", "") & vbCrLf
        End If
        tmprs.Close()
        Get41TJNew1 = strTemp
    End Function

    ''' <summary>
    ''' 43 line, written only when UNCode is not blank: class (5), IMDG code (7), UN number (4).
    ''' With a blank UNCode the result is never assigned; VB treats it as Nothing, which
    ''' concatenates as an empty string, so the caller gets no line.
    ''' </summary>
    Private Function Get43TJNew(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String
        Dim tmprs As ADODB.Recordset

        If G_objService.SB_MyTrim(rs.Fields("UNCode").Value) <> "" Then
            strTemp = "43   1"
            strTemp = strTemp & modOBLSvc.FormatField2(G_objService.SB_MyTrim(rs.Fields("ClassCode").Value), 5)
            strTemp = strTemp & modOBLSvc.FormatField2(G_objService.SB_MyTrim(rs.Fields("IMDGCode").Value), 7)
            strTemp = strTemp & modOBLSvc.FormatField2(G_objService.SB_MyTrim(rs.Fields("UNCode").Value), 4)
            Get43TJNew = strTemp & vbCrLf
        End If

    End Function

    ''' <summary>
    ''' 44 line from the Mark text, using FormatShipper4 with a shorter prefix than the party
    ''' records.
    ''' </summary>
    Private Function Get44TJNew(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = strTemp & modOBLSvc.FormatShipper4("44   1  ", G_objService.SB_MyTrim(rs.Fields("Mark").Value), 200)

        Get44TJNew = strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' 47 line from CargoName, laid out by FormatShipper6 instead of FormatShipper4.
    ''' </summary>
    Private Function Get47TJNew(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = strTemp & modOBLSvc.FormatShipper6("47   1", G_objService.SB_MyTrim(rs.Fields("CargoName").Value), 200)

        Get47TJNew = strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' House version: CargoName comes from the SvcOrderCargoName row linked through
    ''' SvcHBill.OrderCargoNameID; with no linked row it returns no text and no CRLF.
    ''' </summary>
    Private Function Get47TJNew1(ByRef rs As ADODB.Recordset, ByVal lHBillID As Integer) As String
        Dim strTemp As String
        Dim tmprs As New ADODB.Recordset

        tmprs = G_objService.DBConnection.Execute("Select SvcOrderCargoName.* From SvcHBill,SvcOrderCargoName Where SvcHBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID and SvcHBill.HBillID = " & lHBillID)
        If Not tmprs.EOF Then
            strTemp = strTemp & modOBLSvc.FormatShipper6("47   1", G_objService.SB_MyTrim(tmprs.Fields("CargoName").Value), 200) & vbCrLf
        End If
        tmprs.Close()

        Get47TJNew1 = strTemp
    End Function

    ''' <summary>
    ''' 51 lines for a whole bill: one line per SvcConBill row of the bill, in the order the
    ''' database returns them; a bill with no containers gives no text.
    ''' </summary>
    Private Function Get51TJNew(ByRef rs As ADODB.Recordset) As String
        Dim tmprs As ADODB.Recordset
        Dim strTemp, strTemp1 As String

        tmprs = G_objService.DBConnection.Execute("Select SvcConBill.ConWt,SvcConBill.TotalQty,SvcConBill.TotalWt,SvcConBill.TotalVol,SvcConBill.ContainerTypeNo,SvcConBill.ContainerCode,SvcConBill.SealCode From SvcConBill Where (SvcConBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        Do While Not tmprs.EOF
            strTemp = strTemp & "51   "
            strTemp = strTemp & modOBLSvc.FormatField2(G_objService.SB_MyTrim(tmprs.Fields("ContainerCode").Value), 11)
            strTemp1 = G_objService.SB_MyTrim(tmprs.Fields("SealCode").Value)
            ' A seal starting with the five-character prefix tested here is rewritten as the
            ' four-character prefix plus the seal's last six characters, so anything between them
            ' is dropped; all other seals pass through unchanged.
            If Left(strTemp1, 5) = "IRISL" Then
                strTemp1 = "IRSL" & Right(G_objService.SB_MyTrim(tmprs.Fields("SealCode").Value), 6)
            End If

            strTemp = strTemp & modOBLSvc.FormatField2(strTemp1, 20)
            strTemp1 = G_objService.SB_MyTrim(tmprs.Fields("ContainerTypeNo").Value)
            ' Only these three type codes are remapped to their GP forms; every other type is
            ' written as stored, passed to FormatField2 with width 4.
            If strTemp1 = "20HD" Then
                strTemp1 = "20GP"
            End If
            If strTemp1 = "20DG" Then
                strTemp1 = "20GP"
            End If
            If strTemp1 = "40DG" Then
                strTemp1 = "40GP"
            End If
            strTemp = strTemp & modOBLSvc.FormatField2(strTemp1, 4)
            ' F and N are fixed flags around the amounts. The package type comes from the master
            ' bill, the 30 spaces are a blank block, and then come TotalWt (9, 2 decimals), ConWt
            ' (6, whole) and TotalVol (6, 3 decimals).
            strTemp = strTemp & "F"
            strTemp = strTemp & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyTrim(tmprs.Fields("TotalQty").Value), 0), 6)
            strTemp = strTemp & modOBLSvc.FormatField2(G_objService.SB_MyTrim(rs.Fields("PackageNo").Value), 8)
            strTemp = strTemp & "                              "
            strTemp = strTemp & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyTrim(tmprs.Fields("TotalWt").Value), 2), 9)
            strTemp = strTemp & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyVal(tmprs.Fields("ConWt").Value), 0), 6)
            strTemp = strTemp & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyTrim(tmprs.Fields("TotalVol").Value), 3), 6)
            strTemp = strTemp & "N"
            ' Replace scans every line built so far, but earlier lines have already lost their
            ' dots, so only the newest line changes.
            strTemp = Replace(strTemp, ".", "")
            strTemp = strTemp & vbCrLf
            tmprs.MoveNext()
        Loop

        Get51TJNew = strTemp
    End Function

    ''' <summary>
    ''' House version: sums this house bill's SvcConDetail quantity, weight and volume per container
    ''' and seal, so a container with several detail rows gives one 51 line, in the same layout as
    ''' Get51TJNew.
    ''' </summary>
    Private Function Get51TJNew1(ByRef rs As ADODB.Recordset, ByVal lHBillID As Integer) As String
        Dim tmprs As ADODB.Recordset
        Dim strTemp, strTemp1, strTemp2, strSealCode, strContainerCode, strSave As String
        Dim decTotalQty, decTotalWt, decTotalVol, decConWt As Decimal
        Dim lCount As Integer

        ' Both group keys start at a marker value that the first row overwrites, so the first row
        ' always falls into the current group.
        strContainerCode = "google"
        strSealCode = "google"
        decTotalQty = 0
        decTotalWt = 0
        decTotalVol = 0
        decConWt = 0
        lCount = 0
        ' Rows are sorted by ContainerCode only, and grouping merges only consecutive rows with
        ' the same container and seal; rows for one container that differ in seal therefore give
        ' separate lines, one per run of equal seals.
        tmprs = G_objService.DBConnection.Execute("Select SvcConBill.ConWt,SvcConDetail.ConQty as TotalQty,SvcConDetail.ConWt as TotalWt,SvcConDetail.ConVol as TotalVol,SvcConBill.ContainerTypeNo,SvcConBill.ContainerCode,SvcConBill.SealCode From SvcConBill,SvcConDetail Where SvcConDetail.ConBillID=SvcConBill.ConBillID and SvcConDetail.HBillID=" & lHBillID & " Order By SvcConBill.ContainerCode")
        Do While Not tmprs.EOF
            If strContainerCode = "google" Then
                strContainerCode = G_objService.SB_MyTrim(tmprs.Fields("ContainerCode").Value)
            End If
            If strSealCode = "google" Then
                strSealCode = G_objService.SB_MyTrim(tmprs.Fields("SealCode").Value)
            End If
            ' For the same container and seal, the row's amounts are added to the running totals.
            ' Type and ConWt are overwritten on each row, so the group's last row decides them.
            ' Example: rows A/s1 qty 10, A/s1 qty 5, B/s2 qty 3 give a line for A with 15, and
            ' after the loop a line for B with 3.
            If strContainerCode = G_objService.SB_MyTrim(tmprs.Fields("ContainerCode").Value) And strSealCode = G_objService.SB_MyTrim(tmprs.Fields("SealCode").Value) Then
                decTotalQty = decTotalQty + modOBLSvc.FormatNum(G_objService.SB_MyTrim(tmprs.Fields("TotalQty").Value), 0)
                decTotalWt = decTotalWt + modOBLSvc.FormatNum(G_objService.SB_MyTrim(tmprs.Fields("TotalWt").Value), 2)
                decTotalVol = decTotalVol + modOBLSvc.FormatNum(G_objService.SB_MyTrim(tmprs.Fields("TotalVol").Value), 3)
                strTemp = G_objService.SB_MyTrim(tmprs.Fields("ContainerTypeNo").Value)
                decConWt = G_objService.SB_MyVal(tmprs.Fields("ConWt").Value)
            Else
                ' When the key changes, the finished group is written first; here strTemp holds
                ' the container type, not line text. The new group then starts from the current
                ' row's values rather than from zero.
                strTemp1 = strTemp1 & "51   "
                strTemp1 = strTemp1 & modOBLSvc.FormatField2(G_objService.SB_MyTrim(strContainerCode), 11)
                strTemp2 = G_objService.SB_MyTrim(strSealCode)
                If Left(strTemp2, 5) = "IRISL" Then
                    strTemp2 = "IRSL" & Right(G_objService.SB_MyTrim(strSealCode), 6)
                End If
                strTemp1 = strTemp1 & modOBLSvc.FormatField2(strTemp2, 20)
                If strTemp = "20HD" Then
                    strTemp = "20GP"
                End If
                If strTemp = "20DG" Then
                    strTemp = "20GP"
                End If
                If strTemp = "40DG" Then
                    strTemp = "40GP"
                End If
                strTemp1 = strTemp1 & modOBLSvc.FormatField2(strTemp, 4)
                strTemp1 = strTemp1 & "F"
                strTemp1 = strTemp1 & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyTrim(decTotalQty), 0), 6)
                strTemp1 = strTemp1 & modOBLSvc.FormatField2(G_objService.SB_MyTrim(rs.Fields("PackageNo").Value), 8)
                strTemp1 = strTemp1 & "                              "
                strTemp1 = strTemp1 & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyTrim(decTotalWt), 2), 9)
                strTemp1 = strTemp1 & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyVal(decConWt), 0), 6)
                strTemp1 = strTemp1 & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyTrim(decTotalVol), 3), 6)
                strTemp1 = strTemp1 & "N"
                strTemp1 = Replace(strTemp1, ".", "")
                strTemp1 = strTemp1 & vbCrLf
                strContainerCode = G_objService.SB_MyTrim(tmprs.Fields("ContainerCode").Value)
                strSealCode = G_objService.SB_MyTrim(tmprs.Fields("SealCode").Value)
                strTemp = G_objService.SB_MyTrim(tmprs.Fields("ContainerTypeNo").Value)
                decConWt = G_objService.SB_MyVal(tmprs.Fields("ConWt").Value)


                decTotalQty = modOBLSvc.FormatNum(G_objService.SB_MyTrim(tmprs.Fields("TotalQty").Value), 0)
                decTotalWt = modOBLSvc.FormatNum(G_objService.SB_MyTrim(tmprs.Fields("TotalWt").Value), 2)
                decTotalVol = modOBLSvc.FormatNum(G_objService.SB_MyTrim(tmprs.Fields("TotalVol").Value), 3)
            End If
            ' lCount records that at least one row was read. The loop never writes the last group,
            ' so it is written after the loop; with no rows the function returns no text.
            lCount = 1
            tmprs.MoveNext()
        Loop

        If lCount = 1 Then
            strTemp1 = strTemp1 & "51   "
            strTemp1 = strTemp1 & modOBLSvc.FormatField2(G_objService.SB_MyTrim(strContainerCode), 11)
            strTemp2 = G_objService.SB_MyTrim(strSealCode)
            If Left(strTemp2, 5) = "IRISL" Then
                strTemp2 = "IRSL" & Right(G_objService.SB_MyTrim(strSealCode), 6)
            End If
            strTemp1 = strTemp1 & modOBLSvc.FormatField2(strTemp2, 20)
            strTemp = G_objService.SB_MyTrim(strTemp)
            If strTemp = "20HD" Then
                strTemp = "20GP"
            End If
            If strTemp = "20DG" Then
                strTemp = "20GP"
            End If
            If strTemp = "40DG" Then
                strTemp = "40GP"
            End If
            strTemp1 = strTemp1 & modOBLSvc.FormatField2(strTemp, 4)
            strTemp1 = strTemp1 & "F"
            strTemp1 = strTemp1 & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyTrim(decTotalQty), 0), 6)
            strTemp1 = strTemp1 & modOBLSvc.FormatField2(G_objService.SB_MyTrim(rs.Fields("PackageNo").Value), 8)
            strTemp1 = strTemp1 & "                              "
            strTemp1 = strTemp1 & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyTrim(decTotalWt), 2), 9)
            strTemp1 = strTemp1 & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyVal(decConWt), 0), 6)
            strTemp1 = strTemp1 & modOBLSvc.FormatField1(modOBLSvc.FormatNum(G_objService.SB_MyTrim(decTotalVol), 3), 6)
            strTemp1 = strTemp1 & "N"
            strTemp1 = Replace(strTemp1, ".", "")
            strTemp1 = strTemp1 & vbCrLf

        End If

        Get51TJNew1 = strTemp1
    End Function

    ''' <summary>
    ''' 99 trailer line: lCount1 formatted to width 3 and lCount to width 6 as whole numbers,
    ''' followed by an extra empty line. Both counts come from the caller.
    ''' </summary>
    Public Function Get99TJNew(ByVal lCount As Integer, ByVal lCount1 As Integer) As String
        Dim strTemp As String

        strTemp = "99" & modOBLSvc.FormatField1(modOBLSvc.FormatNum(lCount1, 0), 3) & modOBLSvc.FormatField1(modOBLSvc.FormatNum(lCount, 0), 6)

        Get99TJNew = strTemp & vbCrLf & vbCrLf

    End Function
    ''' <summary>
    ''' Maps a container type name to a four-character code by its prefix: names starting 40HQ give
    ''' 45G0, other 40 names give 42G0, 45 names give 45G0, and anything else, including an empty
    ''' name, gives 22G1 (so 20GP becomes 22G1).
    ''' </summary>
    Private Function SvtContainerType(ByVal strName As String) As String
        Dim strTemp, strTmp As String
        strTemp = ""

        If Left(strName, 4) = "40HQ" Then
            strTemp = "45G0"
        Else
            strTmp = Left(strName, 2)
            If strTmp = "40" Then
                strTemp = "42G0"
            ElseIf strTmp = "45" Then
                strTemp = "45G0"
            Else
                strTemp = "22G1"
            End If
        End If


        SvtContainerType = strTemp
    End Function

End Module
