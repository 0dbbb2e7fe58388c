' Builds the same colon-separated booking message as modOBLSvc, but from a single entry point that
' chooses the layout from the order record. GetOrderBillNEW loads one joined order row and
' optionally writes the 00 header and segment 10. Depending on WholePartType, it then either
' repeats the segment group 12 through 71 for each house bill under the order, or writes that
' group once from the order itself. Each builder here ends its own line with vbCrLf, and the
' results are concatenated directly. Several builders return nothing when their lookup finds no
' row, so missing data drops a segment instead of producing a partial line.
Imports System.Globalization.DateTimeFormatInfo
Imports System.Reflection
Imports System.Xml.XPath
Imports System.Xml.Xsl

Imports CalvoBex.FuncCommon
Imports CalvoBex.SysConst
Imports CalvoBex.CatchErr
Imports AWSvcMain.G_objService
Imports AWSvcMain.SysArgs

Module modOBLSvcNEW
    ''' <summary>
    ''' Returns the booking text for order bill lID. bShow10 controls whether the header and vessel
    ''' segments are included, and nothing at all is returned when the order query finds no row.
    ''' </summary>
    Function GetOrderBillNEW(ByVal lID As Long, ByVal bShow10 As Boolean) As String

        Dim objOrderBill As New ADODB.Recordset
        Dim strSQL As String

        ' Beyond the * columns, the quantity's CargoNameC is exposed as EDIDRCode. The inner joins
        ' require every linked row to exist, otherwise the EOF check below skips everything.
        strSQL = "Select *,SvcOrderQuantity.CargoNameC As EDIDRCode,SvcOrderBill.OrderBillID,SvcOrderQuantity.package from SvcOrderBill,SvcOrderCargoName,SvcOrderShipper,SvcOrderQuantity,SvcOrderDisVslvoyage,SvcOrderCustomer,SvcOrderPort,SvcOrderDanger"
        strSQL += " Where SvcOrderBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
        strSQL += " And SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
        strSQL += " And SvcOrderBill.OrderDangerID=SvcOrderDanger.OrderDangerID"
        strSQL += " And SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
        strSQL += " And SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID"
        strSQL += " And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
        strSQL += " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
        strSQL += " And (SvcOrderBill.OrderBillID=" & lID & ")"


        objOrderBill = G_objService.DBConnection.Execute(strSQL)
        ' The EOF guard keeps builders from reading fields of an empty recordset. With no row, the
        ' function returns its unassigned, empty value.
        If Not objOrderBill.EOF Then
            ' With bShow10 False, the text starts directly at segment 12, so a caller can append
            ' per-bill groups after a header written elsewhere.
            If bShow10 Then
                GetOrderBillNEW = GetOrderBillNEW & Get00NBNEW(0, "IFTMBF", "BOOKING", objOrderBill)
                GetOrderBillNEW = GetOrderBillNEW & Get10NEW(objOrderBill)
            End If

            ' WholePartType values 1001 and 1 switch to one segment group per house bill. Any
            ' other value uses a single group for the whole order.
            If objOrderBill("WholePartType").Value = 1001 Or objOrderBill("WholePartType").Value = 1 Then
                Dim objBill As ADODB.Recordset
                ' Sorting by MBLCode fixes the order of the house-bill groups in the output.
                objBill = G_objService.DBConnection.Execute("Select SvcHBill.* From SvcHBill where " _
                       & " SvcHBill.OrderBillID=" & lID & " Order By SvcHBill.MBLCode")
                Dim lHBillID As Integer
                Do While Not objBill.EOF
                    ' HBillID is converted by SB_MyVal and stored in an Integer, which is the
                    ' parameter type of every NBOL builder below.
                    lHBillID = G_objService.SB_MyVal(objBill("HBillID").Value)
                    ' Segment 12 and the closing segments 60 and 71 depend only on the order, yet
                    ' they are repeated so that each house-bill group runs from 12 to 71.
                    GetOrderBillNEW = GetOrderBillNEW & Get12NEW(objOrderBill)
                    GetOrderBillNEW = GetOrderBillNEW & Get14NBOLNEW(objOrderBill, lHBillID)
                    GetOrderBillNEW = GetOrderBillNEW & Get20NBOLNEW(objOrderBill, lHBillID)
                    GetOrderBillNEW = GetOrderBillNEW & Get21NBOLNEW(objOrderBill, lHBillID)
                    GetOrderBillNEW = GetOrderBillNEW & Get22NBOLNEW(objOrderBill, lHBillID)

                    GetOrderBillNEW = GetOrderBillNEW & Get40NBOLNEW(objOrderBill, lHBillID)

                    GetOrderBillNEW = GetOrderBillNEW & Get41NBOLNEW(objOrderBill, lHBillID)

                    GetOrderBillNEW = GetOrderBillNEW & Get44NBOLNEW(objOrderBill, lHBillID)

                    GetOrderBillNEW = GetOrderBillNEW & Get47NBOLNEW(objOrderBill, lHBillID)

                    GetOrderBillNEW = GetOrderBillNEW & Get48NBOLNEW(objOrderBill, lHBillID)

                    GetOrderBillNEW = GetOrderBillNEW & Get60NEW(objOrderBill)

                    GetOrderBillNEW = GetOrderBillNEW & Get71NEW(objOrderBill)
                    objBill.MoveNext()
                Loop
            Else
                ' Single-group layout, where every segment is built from the order record and
                ' order-level lookups.
                GetOrderBillNEW = GetOrderBillNEW & Get12NEW(objOrderBill)
                GetOrderBillNEW = GetOrderBillNEW & Get14NEW(objOrderBill)

                GetOrderBillNEW = GetOrderBillNEW & Get20NEW(objOrderBill)

                GetOrderBillNEW = GetOrderBillNEW & Get21NEW(objOrderBill)
                GetOrderBillNEW = GetOrderBillNEW & Get22NEW(objOrderBill)
                GetOrderBillNEW = GetOrderBillNEW & Get40NEW(objOrderBill)

                GetOrderBillNEW = GetOrderBillNEW & Get41NEW(objOrderBill)

                GetOrderBillNEW = GetOrderBillNEW & Get44NEW(objOrderBill)

                GetOrderBillNEW = GetOrderBillNEW & Get47NEW(objOrderBill)

                GetOrderBillNEW = GetOrderBillNEW & Get48NEW(objOrderBill)

                GetOrderBillNEW = GetOrderBillNEW & Get60NEW(objOrderBill)

                GetOrderBillNEW = GetOrderBillNEW & Get71NEW(objOrderBill)
            End If
        End If


    End Function

    ''' <summary>
    ''' Writes the 00 header line with the agent's organisation code, falling back to "PENNBO" when
    ''' the code is blank.
    ''' </summary>
    Function Get00NBNEW(ByVal lType As Integer, ByVal strType As String, ByVal strTypeDes As String, ByVal rs As ADODB.Recordset) As String

        Dim strOBL As String

        strOBL = "00:" & strType & ":" & strTypeDes

        strOBL = strOBL & ":9:"
        strOBL = strOBL & "SHTDNB"
        strOBL = strOBL & ":"
        Dim objTmp As ADODB.Recordset

        objTmp = G_objService.DBConnection.Execute("Select MTObject.orgcode From MTObject,SvcOrderBill Where SvcOrderBill.OrderAgentNo*=MTObject.ObjectNo  And (SvcOrderBill.OrderBillID=" & rs("OrderBillID").Value & ")")
        If Not objTmp.EOF Then
            If G_objService.SB_MyTrim(objTmp("orgcode").Value) <> "" Then
                strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("orgcode").Value), 35) & ":"
                ' The colon after the timestamp makes the tail ":::2.0'" when a code or the
                ' fallback is written. When the bill lookup finds nothing, the line ends
                ' "SHTDNB:::2.0'".
                strOBL = strOBL & Format(Now(), "yyyyMMddHHmm") & ":"
            Else
                strOBL = strOBL & "PENNBO:"
                strOBL = strOBL & Format(Now(), "yyyyMMddHHmm") & ":"
            End If

        End If

        strOBL = strOBL & "::2.0'"
        Get00NBNEW = strOBL & vbCrLf

    End Function

    ''' <summary>
    ''' Writes segment 10 using the same vessel, voyage and carrier rules as Get10.
    ''' </summary>
    Function Get10NEW(ByVal rs As ADODB.Recordset) As String

        Dim objTmp As ADODB.Recordset

        Dim strOBL As String

        strOBL = "10:"

        objTmp = G_objService.DBConnection.Execute("Select MTVessle.FatherNo,MTVessle.VessleNameC From MTVessle,SvcOrderBill Where  SvcOrderBill.VessleNo *= MTVessle.VessleNo And (OrderBillID=" & rs("OrderBillID").Value & ")")

        If Not objTmp.EOF Then
            strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("FatherNo").Value), 35) & ":"
            strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("VessleNameC").Value), 35) & ":"
        End If

        ' Removes spaces from the vessel fields only, before the voyage is appended. Then it
        ' removes a doubled "V." prefix, so "V.123" stays "V.123", and collapses every "WW" in the
        ' segment to "W".
        strOBL = Replace(strOBL, " ", "")
        strOBL = strOBL & "V." & FormatField(G_objService.SB_MyTrim(rs("VOYAGE").Value), 10)
        strOBL = Replace(strOBL, "V.V.", "V.")
        strOBL = Replace(strOBL, "WW", "W")

        ' Carrier organisation code, or "STD" when it is blank. With no matching bill row, nothing
        ' follows the voyage.
        objTmp = G_objService.DBConnection.Execute("Select MTObject.orgcode From MTObject,SvcOrderBill Where SvcOrderBill.CarrierNo*=MTObject.ObjectNo  And (SvcOrderBill.OrderBillID=" & rs("OrderBillID").Value & ")")
        If Not objTmp.EOF Then
            If G_objService.SB_MyTrim(objTmp("orgcode").Value) <> "" Then
                strOBL = strOBL & ":" & FormatField(G_objService.SB_MyTrim(objTmp("orgcode").Value), 35) & "'"
            Else
                strOBL = strOBL & ":STD'"
            End If
        End If
        Get10NEW = strOBL & vbCrLf

    End Function

    ''' <summary>
    ''' Writes segment 12 with the fixed origin, the discharge port number and name, and the
    ''' delivery port name twice at width 70.
    ''' </summary>
    Private Function Get12NEW(ByVal rs As ADODB.Recordset) As String

        Dim strOBL As String

        strOBL = "12" & ":" & "CNNGB" & ":" & "NINGBO" & ":"
        Dim objTmp As ADODB.Recordset
        objTmp = G_objService.DBConnection.Execute("Select MTPort.PortNo,MTPort.PortNameC From MTPort,SvcOrderDisVslvoyage,SvcOrderBill Where SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID and SvcOrderDisVslvoyage.DischargePortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs("OrderBillID").Value & ")")
        If Not objTmp.EOF Then
            strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("PortNo").Value), 35) & ":"
            strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("PortNameC").Value), 35) & "::"
        End If

        objTmp = G_objService.DBConnection.Execute("Select MTPort.PortNameC From MTPort,SvcOrderPort,SvcOrderBill Where  SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID and SvcOrderPort.DeliveryPortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs("OrderBillID").Value & ")")
        If Not objTmp.EOF Then
            strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("PortNameC").Value), 70) & "::"
            strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("PortNameC").Value), 70)

        End If

        ' The closing apostrophe is added even when both port lookups return no row.
        strOBL = strOBL & "'"
        Get12NEW = strOBL & vbCrLf

    End Function

    ''' <summary>
    ''' Writes segment 14 from the quantity row found through OrderSubQtyID. Since the payment
    ''' suffix is inside the EOF check, a missing row drops the whole segment.
    ''' </summary>
    Private Function Get14NEW(ByVal rs As ADODB.Recordset) As String

        Dim objTmp As ADODB.Recordset
        Dim strOBL As String
        objTmp = G_objService.DBConnection.Execute("Select SvcOrderQuantity.CargoNameC As EDIDRCode From SvcOrderQuantity,SvcOrderBill Where SvcOrderBill.OrderSubQtyID=SvcOrderQuantity.OrderQuantityID And SvcOrderBill.OrderBillID=" & rs("OrderBillID").Value)
        If Not objTmp.EOF Then
            strOBL = "14:::B:"
            strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("EDIDRCode").Value), 20) & ":"
            strOBL = strOBL & ":::"
            strOBL = strOBL & FormatField(G_objService.CO_ConvertToString(AllConstants.TransModeType, rs("TransModeType").Value), 9) & ""

            If G_objService.SB_MyVal(rs("MstPayModeType").Value) = 1 Then
                strOBL = strOBL & ":C:::::::::'"
            Else
                strOBL = strOBL & ":P:::::::::'"
            End If
            Get14NEW = strOBL & vbCrLf
        End If

    End Function

    ''' <summary>
    ''' House-bill segment 14, with the house bill's MBLCode as field B. Transport mode and payment
    ''' come from the order record rs. A missing house-bill, cargo-name or shipper row gives no
    ''' text.
    ''' </summary>
    Private Function Get14NBOLNEW(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String

        Dim objTmp As ADODB.Recordset
        Dim strOBL As String
        objTmp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not objTmp.EOF Then
            strOBL = "14:::B:"
            strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("MBLCode").Value), 20) & ":"
            strOBL = strOBL & ":::"
            strOBL = strOBL & FormatField(G_objService.CO_ConvertToString(AllConstants.TransModeType, rs("TransModeType").Value), 9) & ""

            If G_objService.SB_MyVal(rs("MstPayModeType").Value) = 1 Then
                strOBL = strOBL & ":C:::::::::'"
            Else
                strOBL = strOBL & ":P:::::::::'"
            End If

            Get14NBOLNEW = strOBL & vbCrLf
        End If

    End Function

    ''' <summary>
    ''' Writes segment 20 from the order's SHIPPER text through FormatShipper1, width 200.
    ''' </summary>
    Private Function Get20NEW(ByVal rs As ADODB.Recordset) As String
        Dim strOBL As String

        strOBL = strOBL & FormatShipper1("20::", G_objService.SB_MyTrim(rs("SHIPPER").Value), 200) & "'"

        Get20NEW = strOBL & vbCrLf

    End Function

    ''' <summary>
    ''' House-bill segment 20, reading SHIPPER from the joined house-bill row.
    ''' </summary>
    Private Function Get20NBOLNEW(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String
        Dim objTmp As ADODB.Recordset
        Dim strNBOL As String

        objTmp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not objTmp.EOF Then
            strNBOL = strNBOL & FormatShipper1("20::", G_objService.SB_MyTrim(objTmp("SHIPPER").Value), 200) & "'"
            Get20NBOLNEW = strNBOL & vbCrLf
        End If
    End Function

    ''' <summary>
    ''' Writes segment 21 from the order's Consignee text.
    ''' </summary>
    Private Function Get21NEW(ByVal rs As ADODB.Recordset) As String

        Dim strOBL As String

        strOBL = strOBL & FormatShipper1("21::", G_objService.SB_MyTrim(rs("Consignee").Value), 200) & "'"

        Get21NEW = strOBL & vbCrLf

    End Function
    ''' <summary>
    ''' House-bill segment 21, reading Consignee from the house-bill row. It is empty when the row
    ''' is missing.
    ''' </summary>
    Private Function Get21NBOLNEW(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String

        Dim objTmp As ADODB.Recordset
        Dim strNBOL As String

        objTmp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not objTmp.EOF Then
            strNBOL = strNBOL & FormatShipper1("21::", G_objService.SB_MyTrim(objTmp("Consignee").Value), 200) & "'"
            Get21NBOLNEW = strNBOL & vbCrLf
        End If

    End Function

    ''' <summary>
    ''' Writes segment 22 from the order's Notifier text with the "22:0::" prefix.
    ''' </summary>
    Private Function Get22NEW(ByVal rs As ADODB.Recordset) As String
        Dim strOBL As String

        strOBL = strOBL & FormatShipper1("22:0::", G_objService.SB_MyTrim(rs("Notifier").Value), 200) & "'"

        Get22NEW = strOBL & vbCrLf

    End Function

    ''' <summary>
    ''' House-bill segment 22, reading Notifier from the house-bill row.
    ''' </summary>
    Private Function Get22NBOLNEW(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String

        Dim objTmp As ADODB.Recordset
        Dim strNBOL As String

        objTmp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not objTmp.EOF Then
            strNBOL = strNBOL & FormatShipper1("22:0::", G_objService.SB_MyTrim(objTmp("Notifier").Value), 200) & "'"
            Get22NBOLNEW = strNBOL & vbCrLf
        End If


    End Function

    ''' <summary>
    ''' Groups adjacent container rows by ContainerTypeNo and sums ContainerCount into one 40 line
    ''' per group. For example, rows A/2, A/1, B/3 give A with 3, then B with 3. Grouping follows
    ''' the StandarCode sort order.
    ''' </summary>
    Private Function Get40NEW(ByVal rs As ADODB.Recordset) As String
        Dim objTmp As ADODB.Recordset
        Dim strOBL As String

        Dim lNum As Integer
        lNum = 1
        Dim strStandarCode As String
        Dim lQty As Integer
        strOBL = ""
        ' The initial string acts as a sentinel for "no group yet". Unlike an empty string, it
        ' lets a real empty type number still form a group.
        strStandarCode = "google"
        lQty = 0
        objTmp = G_objService.DBConnection.Execute("Select StandarCode,ContainerCount,MTContainerType.ContainerTypeNo From SvcOrderContainer,MTContainerType Where  SvcOrderContainer.ContainerTypeNo *= MTContainerType.ContainerTypeNo And (OrderBillID=" & rs("OrderBillID").Value & ") order by StandarCode")
        Do While Not objTmp.EOF
            If strStandarCode = "google" Then strStandarCode = G_objService.SB_MyTrim(objTmp("ContainerTypeNo").Value)
            If strStandarCode <> G_objService.SB_MyTrim(objTmp("ContainerTypeNo").Value) Then
                strOBL = strOBL & "40:a:"
                strOBL = strOBL & FormatField(strStandarCode, 35) & ":"
                strOBL = strOBL & FormatField(lQty, 6) & ":"
                If rs("WholePartType").Value = 1001 Then
                    strOBL = strOBL & "L'"
                Else
                    strOBL = strOBL & "F'"
                End If
                strOBL = strOBL & vbCrLf
                lNum = lNum + 1
                strStandarCode = G_objService.SB_MyTrim(objTmp("ContainerTypeNo").Value)
                lQty = G_objService.SB_MyVal(objTmp("ContainerCount").Value)
            Else
                strStandarCode = G_objService.SB_MyTrim(objTmp("ContainerTypeNo").Value)
                lQty = lQty + G_objService.SB_MyVal(objTmp("ContainerCount").Value)
            End If
            objTmp.MoveNext()
        Loop

        ' The final group is flushed only if a row was seen, so an order without container rows
        ' produces no 40 line.
        If strStandarCode <> "google" Then
            strOBL = strOBL & "40:a:"
            strOBL = strOBL & FormatField(strStandarCode, 35) & ":"
            strOBL = strOBL & FormatField(lQty, 6) & ":"
            If rs("WholePartType").Value = 1001 Then
                strOBL = strOBL & "L'"
            Else
                strOBL = strOBL & "F'"
            End If

            strOBL = strOBL & vbCrLf
        End If
        Get40NEW = strOBL

    End Function

    ''' <summary>
    ''' House-bill segment 40, reached through SvcConDetail. Each detail row counts as one
    ''' container, and the same sentinel keeps an empty result free of 40 lines.
    ''' </summary>
    Private Function Get40NBOLNEW(ByVal rs As ADODB.Recordset, ByVal lhbillid As Integer) As String

        Dim objTmp As ADODB.Recordset
        Dim strOBL As String

        Dim lNum As Integer
        Dim strStandarCode As String
        Dim lQty As Integer
        strOBL = ""
        strStandarCode = "google"
        lQty = 0
        lNum = 1

        objTmp = G_objService.DBConnection.Execute("Select StandarCode,MTContainerType.ContainerTypeNo From SvcConBill,SvcConDetail,MTContainerType Where  SvcConBill.ConBillID=SvcConDetail.ConBillID and SvcConBill.ContainerTypeNo *= MTContainerType.ContainerTypeNo And (SvcConDetail.HBillID=" & lhbillid & ") order by StandarCode")
        Do While Not objTmp.EOF
            If strStandarCode = "google" Then strStandarCode = G_objService.SB_MyTrim(objTmp("ContainerTypeNo").Value)
            If strStandarCode <> G_objService.SB_MyTrim(objTmp("ContainerTypeNo").Value) Then
                strOBL = strOBL & "40:a:"
                strOBL = strOBL & FormatField(strStandarCode, 35) & ":"
                strOBL = strOBL & FormatField(lQty, 6) & ":"
                If rs("WholePartType").Value = 1001 Then
                    strOBL = strOBL & "L'"
                Else
                    strOBL = strOBL & "F'"
                End If
                strOBL = strOBL & vbCrLf
                lNum = lNum + 1
                strStandarCode = G_objService.SB_MyTrim(objTmp("ContainerTypeNo").Value)
                ' A new group starts at 1 for the current row, and equal types each add 1 in the
                ' other branch.
                lQty = 1
            Else
                strStandarCode = G_objService.SB_MyTrim(objTmp("ContainerTypeNo").Value)
                lQty = lQty + 1
            End If
            objTmp.MoveNext()
        Loop

        If strStandarCode <> "google" Then
            strOBL = strOBL & "40:a:"
            strOBL = strOBL & FormatField(strStandarCode, 35) & ":"
            strOBL = strOBL & FormatField(lQty, 6) & ":"
            If rs("WholePartType").Value = 1001 Then
                strOBL = strOBL & "L'"
            Else
                strOBL = strOBL & "F'"
            End If

            strOBL = strOBL & vbCrLf
        End If

        Get40NBOLNEW = strOBL

    End Function

    ''' <summary>
    ''' Writes segment 41 from the order's count (0 decimals), package kind, weight (1 decimal) and
    ''' volume (3 decimals).
    ''' </summary>
    Private Function Get41NEW(ByVal rs As ADODB.Recordset) As String

        Dim strOBL As String

        strOBL = "41:1:::"
        strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(rs("QuantityCount").Value), 0) & ":"
        strOBL = strOBL & ":"
        strOBL = strOBL & FormatField(G_objService.SB_MyTrim(rs("Package").Value), 35) & ":"
        strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(rs("WeightCount").Value), 1) & ":"
        ' The four range tests on the volume, rounded to 2 decimals with bounds at 10, 100 and
        ' 1000, each append the same 3-decimal volume and apostrophe.
        If FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 2) < 10 Then strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 3) & "'"
        If FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 2) < 100 And FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 2) >= 10 Then strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 3) & "'"
        If FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 2) < 1000 And FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 2) >= 100 Then strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 3) & "'"
        If FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 2) >= 1000 Then strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 3) & "'"

        Get41NEW = strOBL & vbCrLf

    End Function

    ''' <summary>
    ''' House-bill segment 41. Count, weight and volume come from the house bill's SvcOrderQuantity
    ''' row, while Package is read from the order record rs.
    ''' </summary>
    Private Function Get41NBOLNEW(ByVal rs As ADODB.Recordset, ByVal lHBillid As Integer) As String

        Dim objTmp As ADODB.Recordset
        Dim strOBL As String

        objTmp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderQuantity.* From SvcHBill,SvcOrderQuantity Where  SvcHBill.OrderQuantityID= SvcOrderQuantity.OrderQuantityID And SvcHBill.HBillID=" & lHBillid)
        If Not objTmp.EOF Then
            strOBL = "41:1:::"
            strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(objTmp("QuantityCount").Value), 0) & ":"
            strOBL = strOBL & ":"
            strOBL = strOBL & FormatField(G_objService.SB_MyTrim(rs("Package").Value), 35) & ":"
            strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(objTmp("WeightCount").Value), 1) & ":"
            If FormatNum(G_objService.SB_MyTrim(objTmp("VolumnCount").Value), 2) < 10 Then strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(objTmp("VolumnCount").Value), 3) & "'"
            If FormatNum(G_objService.SB_MyTrim(objTmp("VolumnCount").Value), 2) < 100 And FormatNum(G_objService.SB_MyTrim(objTmp("VolumnCount").Value), 2) >= 10 Then strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(objTmp("VolumnCount").Value), 3) & "'"
            If FormatNum(G_objService.SB_MyTrim(objTmp("VolumnCount").Value), 2) < 1000 And FormatNum(G_objService.SB_MyTrim(objTmp("VolumnCount").Value), 2) >= 100 Then strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(objTmp("VolumnCount").Value), 3) & "'"
            If FormatNum(G_objService.SB_MyTrim(objTmp("VolumnCount").Value), 2) >= 1000 Then strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(objTmp("VolumnCount").Value), 3) & "'"

            Get41NBOLNEW = strOBL & vbCrLf
        End If

    End Function

    ''' <summary>
    ''' Writes segment 44 from the order's Mark text through FormatShipper1.
    ''' </summary>
    Private Function Get44NEW(ByVal rs As ADODB.Recordset) As String
        Dim strOBL As String

        strOBL = strOBL & FormatShipper1("44:", G_objService.SB_MyTrim(rs("Mark").Value), 200) & "'"

        Get44NEW = strOBL & vbCrLf
    End Function

    ''' <summary>
    ''' House-bill segment 44, reading Mark from the joined house-bill row. It returns no text when
    ''' that row is missing.
    ''' </summary>
    Private Function Get44NBOLNEW(ByVal rs As ADODB.Recordset, ByVal lHBillid As Integer) As String
        Dim objTmp As ADODB.Recordset
        Dim strNBOL As String

        objTmp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillid)
        If Not objTmp.EOF Then
            strNBOL = strNBOL & FormatShipper1("44:", G_objService.SB_MyTrim(objTmp("Mark").Value), 200) & "'"
            Get44NBOLNEW = strNBOL & vbCrLf
        End If

    End Function

    ''' <summary>
    ''' Writes segment 47 from the order's CargoName through FormatShipper3, width 200.
    ''' </summary>
    Private Function Get47NEW(ByVal rs As ADODB.Recordset) As String

        Dim strOBL As String

        strOBL = strOBL & FormatShipper3("47:", G_objService.SB_MyTrim(rs("CargoName").Value), 200) & "'"

        Get47NEW = strOBL & vbCrLf

    End Function

    ''' <summary>
    ''' House-bill segment 47, reading CargoName from the house-bill row.
    ''' </summary>
    Private Function Get47NBOLNEW(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String
        Dim objTmp As ADODB.Recordset
        Dim strNBOL As String

        objTmp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not objTmp.EOF Then
            strNBOL = strNBOL & FormatShipper3("47:", G_objService.SB_MyTrim(objTmp("CargoName").Value), 200) & "'"
            Get47NBOLNEW = strNBOL & vbCrLf
        End If
    End Function


    ''' <summary>
    ''' One 48 line per SvcConBill row of the order bill, with container code, seal, type, an L or F
    ''' flag (L when WholePartType is 1001), quantity, the order's PackageNo, and two weights. The
    ''' line ends with two empty fields, then 2.
    ''' </summary>
    Private Function Get48NEW(ByRef rs As ADODB.Recordset) As String

        Dim objTmp As ADODB.Recordset
        Dim strOBL As String

        objTmp = G_objService.DBConnection.Execute("Select MTContainerType.ContainerTypeNo,SvcConBill.ConWt,SvcConBill" _
            & ".TotalQty,SvcConBill.TotalWt,SvcConBill.TotalVol" _
            & ",SvcConBill.ContainerTypeNo,SvcConBill.ContainerCode,SvcConBill.SealCode From SvcConBill,MTContainerType" _
            & " Where SvcConBill.ContainerTypeNo *= MTContainerType.ContainerTypeNo and (SvcConBill.OrderBillID" _
            & "=" _
            & rs("OrderBillID").Value & ")")

        ' No container rows means an empty string. The loop never writes a partial line.
        Do While Not objTmp.EOF
            strOBL = strOBL & "48:"
            strOBL = strOBL & G_objService.SB_MyTrim((objTmp("ContainerCode").Value)) & ":"
            strOBL = strOBL & G_objService.SB_MyTrim((objTmp("SealCode").Value)) & ":"
            strOBL = strOBL & G_objService.SB_MyTrim((objTmp("ContainerTypeNo").Value)) & ":"
            If rs("WholePartType").Value = 1001 Then
                strOBL = strOBL & "L:"
            Else
                strOBL = strOBL & "F:"
            End If
            strOBL = strOBL & G_objService.SB_MyVal(objTmp("TotalQty").Value) & ":"
            strOBL = strOBL & G_objService.SB_MyTrim(rs("PackageNo").Value) & ":"
            strOBL = strOBL & G_objService.SB_MyTrim(objTmp("TotalWt").Value) & ":"
            strOBL = strOBL & G_objService.SB_MyTrim(objTmp("ConWt").Value) & ":::2'"
            strOBL = strOBL & vbCrLf
            objTmp.MoveNext()
        Loop

        Get48NEW = strOBL

    End Function

    ''' <summary>
    ''' Same line layout as Get48NEW, but with containers selected by SvcConBill.HBillID. The L or F
    ''' flag and PackageNo still come from the order record.
    ''' </summary>
    Private Function Get48NBOLNEW(ByRef rs As ADODB.Recordset, ByVal lHBillID As Integer) As String

        Dim objTmp As ADODB.Recordset
        Dim strOBL As String

        objTmp = G_objService.DBConnection.Execute("Select MTContainerType.ContainerTypeNo,SvcConBill.ConWt,SvcConBill" _
            & ".TotalQty,SvcConBill.TotalWt,SvcConBill.TotalVol" _
            & ",SvcConBill.ContainerTypeNo,SvcConBill.ContainerCode,SvcConBill.SealCode From SvcConBill,MTContainerType" _
            & " Where SvcConBill.ContainerTypeNo *= MTContainerType.ContainerTypeNo and (SvcConBill.HBillID" _
            & "=" _
            & lHBillID & ")")


        Do While Not objTmp.EOF
            strOBL = strOBL & "48:"
            strOBL = strOBL & G_objService.SB_MyTrim((objTmp("ContainerCode").Value)) & ":"
            strOBL = strOBL & G_objService.SB_MyTrim((objTmp("SealCode").Value)) & ":"
            strOBL = strOBL & G_objService.SB_MyTrim((objTmp("ContainerTypeNo").Value)) & ":"
            If rs("WholePartType").Value = 1001 Then
                strOBL = strOBL & "L:"
            Else
                strOBL = strOBL & "F:"
            End If
            strOBL = strOBL & G_objService.SB_MyVal(objTmp("TotalQty").Value) & ":"
            strOBL = strOBL & G_objService.SB_MyTrim(rs("PackageNo").Value) & ":"
            strOBL = strOBL & G_objService.SB_MyTrim(objTmp("TotalWt").Value) & ":"
            strOBL = strOBL & G_objService.SB_MyTrim(objTmp("ConWt").Value) & ":::2'"
            strOBL = strOBL & vbCrLf
            objTmp.MoveNext()
        Loop

        Get48NBOLNEW = strOBL

    End Function

    ''' <summary>
    ''' Writes segment 60: C with FREIGHT COLLECT when MstPayModeType is 1, otherwise P with FREIGHT
    ''' PREPAID.
    ''' </summary>
    Private Function Get60NEW(ByVal rs As ADODB.Recordset) As String

        Dim strOBL As String

        strOBL = strOBL & "60"
        If G_objService.SB_MyVal(rs("MstPayModeType").Value) = 1 Then
            strOBL = strOBL & ":C:FREIGHT COLLECT'"
        Else
            strOBL = strOBL & ":P:FREIGHT PREPAID'"
        End If
        Get60NEW = strOBL & vbCrLf

    End Function

    ''' <summary>
    ''' Writes segment 71 with fixed location codes and today's date as yyyyMMdd. rs is not read.
    ''' </summary>
    Private Function Get71NEW(ByVal rs As ADODB.Recordset) As String
        Dim strOBL As String

        strOBL = "71:2:CNNGB:"
        strOBL = strOBL & Format(Now(), "yyyyMMdd") & ":"
        strOBL = strOBL & "3:NINGBO:'"
        Get71NEW = strOBL & vbCrLf
    End Function

End Module
