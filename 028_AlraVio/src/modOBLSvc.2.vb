' Builds flat, colon-separated booking and container-request messages for one order bill, one
' segment per line, each ending in an apostrophe. GetOrderBill and GetOrderBillCON load a single
' joined order record into an ADODB recordset. They then pass that same recordset to a fixed
' sequence of segment builders, Get00 or GetSHTDNB, then GetOrgCode and Get10 through Get71, and
' concatenate the results. Every builder reads the recordset's current row, and most also run
' their own lookup through G_objService.DBConnection, keyed by the row's OrderBillID. The NBOL
' variants take a house-bill ID as well and read per-house-bill data, but no method here calls
' them.
Imports System.Globalization.DateTimeFormatInfo
Imports System.Reflection
Imports System.Xml.XPath
Imports System.Xml.Xsl

Imports CalvoBex.FuncCommon
Imports CalvoBex.SysConst
Imports CalvoBex.CatchErr
Imports AWSvcMain.G_objService
Imports AWSvcMain.SysArgs

Partial Module modOBLSvc

''' <summary>
''' Returns the booking message for the order bill whose OrderBillID is lID. The header comes from
''' GetSHTDNB, followed by segments 9, 10, 12, 14, 20, 21, 22, 40, 41, 44, 47, 48, 60 and 71 in that
''' order.
''' </summary>
Function GetOrderBill(ByVal lID As Long, Optional ByVal strCode As String = "") As String
    Dim objOrderBill As New ADODB.Recordset
    Dim strSQL As String
 
    ' All joins here are inner joins, so the bill and each of its seven linked rows must exist. If
    ' one is missing, the recordset is empty, and every builder that reads rs fields has no
    ' current row to read.
    strSQL = "Select * From SvcOrderBill,SvcOrderCargoName,SvcOrderShipper,SvcOrderDanger,SvcOrderQuantity,SvcOrderDisVslvoyage,SvcOrderCustomer,SvcOrderPort"
    strSQL += " Where SvcOrderBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
    strSQL += " And SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
    strSQL += " And SvcOrderBill.OrderDangerID=SvcOrderDanger.OrderDangerID"
    strSQL += " And SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
    strSQL += " And SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID"
    strSQL += " And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
    strSQL += " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
    ' lID is concatenated into the SQL text as a number.
    strSQL += " And (SvcOrderBill.OrderBillID=" & lID & ")"

     objOrderBill = G_objService.DBConnection.Execute(strSQL)

    ' Segment order in the output is fixed by this expression. Most builders already end with
    ' vbCrLf, and vbNewLine is added between them, so the text contains an empty line after each
    ' of those segments.
    GetOrderBill = GetSHTDNB(0, "IFTMBF", "BOOKING", objOrderBill) & vbNewLine _
                   & GetOrgCode(objOrderBill) & vbNewLine _
                   & Get10(objOrderBill) & vbNewLine _
                   & Get12(objOrderBill) & vbNewLine _
                   & Get14(objOrderBill) & vbNewLine _
                   & Get20(objOrderBill) & vbNewLine _
                   & Get21(objOrderBill) & vbNewLine _
                   & Get22(objOrderBill) & vbNewLine _
                   & Get40(objOrderBill) & vbNewLine _
                   & Get41(objOrderBill) & vbNewLine _
                   & Get44(objOrderBill) & vbNewLine _
                   & Get47(objOrderBill) & vbNewLine _
                   & Get48(objOrderBill) & vbNewLine _
                   & Get60(objOrderBill) & vbNewLine _
                   & Get71(objOrderBill)
    ' The recordset is closed only after the whole expression is evaluated, because every builder
    ' in it still reads from objOrderBill.
    objOrderBill.Close()
                   
End Function

''' <summary>
''' Builds a container-request message for the order bill that owns house bill lHBillID. It emits
''' the same segments as GetOrderBill, except that the header comes from Get00 with "CONREQ", and
''' the message stops after segment 48, leaving a trailing line break.
''' </summary>
Function GetOrderBillCON(ByVal lHBillID As Long, ByVal bNotify As Boolean, Optional ByVal strCode As String = "") As String
Dim objOrderBill As New ADODB.Recordset
Dim strSQL As String
 
    strSQL = "Select * From SvcOrderBill,SvcOrderCargoName,SvcOrderShipper,SvcOrderDanger,SvcOrderQuantity,SvcOrderDisVslvoyage,SvcOrderCustomer,SvcOrderPort,SvcHBill"
    strSQL += " Where SvcOrderBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
    strSQL += " And SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
    strSQL += " And SvcOrderBill.OrderDangerID=SvcOrderDanger.OrderDangerID"
    strSQL += " And SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
    strSQL += " And SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID"
    strSQL += " And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
    strSQL += " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
    ' The extra SvcHBill join is what lets a house-bill ID select the parent order bill. The other
    ' inner joins carry the same precondition as in GetOrderBill.
    strSQL += " And SvcOrderBill.OrderBillID=SvcHBill.OrderBillID"
    strSQL += " And (SvcHBill.HBillID=" & lHBillID & ")"
 
     objOrderBill = G_objService.DBConnection.Execute(strSQL)
    GetOrderBillCON = Get00(0, "CONREQ", "CONREQ", objOrderBill, bNotify) & vbNewLine _
                   & GetOrgCode(objOrderBill) & vbNewLine _
                   & Get10(objOrderBill) & vbNewLine _
                   & Get12(objOrderBill) & vbNewLine _
                   & Get14(objOrderBill) & vbNewLine _
                   & Get20(objOrderBill) & vbNewLine _
                   & Get21(objOrderBill) & vbNewLine _
                   & Get22(objOrderBill) & vbNewLine _
                   & Get40(objOrderBill) & vbNewLine _
                   & Get41(objOrderBill) & vbNewLine _
                   & Get44(objOrderBill) & vbNewLine _
                   & Get47(objOrderBill) & vbNewLine _
                   & Get48(objOrderBill) & vbNewLine
    objOrderBill.Close()

End Function

''' <summary>
''' Writes the 00 header line. The sender field is the shipper's name, looked up again from
''' OrderBillID, instead of an organisation code.
''' </summary>
Function Get00(ByVal lType As Integer, strType As String, strTypeDes As String, ByVal rs As ADODB.Recordset, Optional ByVal bNotify As Boolean = False) As String

Dim strOBL As String

    ' The nested Execute is indexed directly for ShipperNameC, so a bill with no joined shipper
    ' row leaves no current row to read. The name is cut or padded by FormatField to 35, and the
    ' timestamp is 12 digits in 24-hour form.
    strOBL = "00:" & strType & ":" & strTypeDes & ":9:" & "SHTDNB" & ":" & FormatField(G_objService.SB_MyTrim(G_objService.DBConnection.Execute("Select ShipperNameC From SvcOrderShipper,SvcOrderBill Where SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID And SvcOrderBill.OrderBillID=" & rs("OrderBillID").Value)("ShipperNameC").Value), 35) & ":" & Format(Now(), "yyyyMMddHHmm") & "::2.0'"
    Get00 = strOBL

End Function

''' <summary>
''' Writes the 00 header line for GetOrderBill. The sender field is the organisation code of the
''' bill's agent, with the current time appended.
''' </summary>
Function GetSHTDNB(ByVal lType As Integer, strType As String, strTypeDes As String, ByVal rs As ADODB.Recordset) As String

Dim strOBL As String

    strOBL = "00:" & strType & ":" & strTypeDes & ":9:" & "SHTDNB" & ":"
    
    Dim objTmp As ADODB.Recordset

    ' The *= outer join keeps the bill row even when OrderAgentNo matches no MTObject, so a known
    ' bill gives one row whose orgcode may be empty.
    objTmp = G_objService.DBConnection.Execute("Select MTObject.orgcode From MTObject,SvcOrderBill Where SvcOrderBill.OrderAgentNo*=MTObject.ObjectNo  And (SvcOrderBill.OrderBillID=" & rs("OrderBillID").Value & ")")
    ' When the bill ID matches nothing, neither the code nor the timestamp is added, and the line
    ' ends as "...SHTDNB:::2.0'".
    If Not objTmp.EOF Then
        If G_objService.SB_MyTrim(objTmp("orgcode").Value) <> "" Then
            strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("orgcode").Value), 35) & ":"
            strOBL = strOBL & Format(Now(), "yyyyMMddHHmm")
        Else
            ' A blank agent code falls back to the literal "PENNBO" but still gets the timestamp.
            strOBL = strOBL & "PENNBO:"
            strOBL = strOBL & Format(Now(), "yyyyMMddHHmm")
        End If
    End If
    

    objTmp.Close()
    ' The "::2.0'" tail is appended in every case, including the EOF case above.
    GetSHTDNB = strOBL & "::2.0'"

End Function


''' <summary>
''' Writes the line that starts with "9:" and carries the agent's organisation code, using the same
''' outer-join lookup as GetSHTDNB.
''' </summary>
Function GetOrgCode(ByVal rs As ADODB.Recordset) As String

Dim strOBL As String

    strOBL = "9:"
    
    Dim objTmp As ADODB.Recordset

    objTmp = G_objService.DBConnection.Execute("Select MTObject.orgcode From MTObject,SvcOrderBill Where SvcOrderBill.OrderAgentNo*=MTObject.ObjectNo  And (SvcOrderBill.OrderBillID=" & rs("OrderBillID").Value & ")")
    If Not objTmp.EOF Then
        If G_objService.SB_MyTrim(objTmp("orgcode").Value) <> "" Then
            ' A blank or unmatched code appends nothing, giving "9:::2.0'". A code X gives
            ' "9:X:::2.0'".
            strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("orgcode").Value), 35) & ":"
        End If
    End If
    
    objTmp.Close()
    GetOrgCode = strOBL & "::2.0'"

End Function

''' <summary>
''' Writes segment 10: vessel FatherNo and name, the voyage with a "V." prefix, and the carrier's
''' organisation code.
''' </summary>
Function Get10(ByVal rs As ADODB.Recordset) As String

Dim objTmp As ADODB.Recordset

Dim strOBL As String

    strOBL = "10:"
   
    ' The outer join on VessleNo keeps the bill row when the vessel is unknown, so both vessel
    ' fields may come back empty.
    objTmp = G_objService.DBConnection.Execute("Select MTVessle.FatherNo,MTVessle.VessleNameC From MTVessle,SvcOrderBill Where  SvcOrderBill.VessleNo *= MTVessle.VessleNo And (OrderBillID=" & rs("OrderBillID").Value & ")")

    If Not objTmp.EOF Then
        strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("FatherNo").Value), 35) & ":"
        strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("VessleNameC").Value), 35) & ":"
    End If
    
    ' Spaces are removed while the string holds only the vessel fields, so the voyage appended
    ' next keeps its own spaces.
    strOBL = Replace(strOBL, " ", "")
    strOBL = strOBL & "V." & FormatField(G_objService.SB_MyTrim(rs("VOYAGE").Value), 10)
    ' Prevents a doubled prefix when the stored voyage already starts with "V.". For example,
    ' "V.123" first becomes "V.V.123" and then "V.123".
    strOBL = Replace(strOBL, "V.V.", "V.")
    ' This applies to the whole segment, so a double W in the vessel name or voyage is also
    ' collapsed to one.
    strOBL = Replace(strOBL, "WW", "W")
    
    objTmp.Close()
    ' Carrier code lookup, with "STD" used when the code is blank. If the bill row is missing,
    ' nothing is appended, not even the closing apostrophe.
    objTmp = G_objService.DBConnection.Execute("Select MTObject.orgcode From MTObject,SvcOrderBill Where SvcOrderBill.CarrierNo*=MTObject.ObjectNo  And (SvcOrderBill.OrderBillID=" & rs("OrderBillID").Value & ")")
    If Not objTmp.EOF Then
        If G_objService.SB_MyTrim(objTmp("orgcode").Value) <> "" Then
            strOBL = strOBL & ":" & FormatField(G_objService.SB_MyTrim(objTmp("orgcode").Value), 35) & "'"
        Else
            strOBL = strOBL & ":STD'"
        End If
    End If
    objTmp.Close()
    Get10 = strOBL & vbCrLf

End Function

''' <summary>
''' Writes segment 12: the fixed origin code and name, then the discharge port's number and name,
''' then the delivery port name.
''' </summary>
Private Function Get12(ByVal rs As ADODB.Recordset) As String

Dim strOBL As String

    ' The origin fields are constants. Only the discharge and delivery parts depend on the bill.
    strOBL = "12" & ":" & "CNNGB" & ":" & "NINGBO" & ":"
    Dim objTmp As ADODB.Recordset
    ' Discharge port is reached through the bill's SvcOrderDisVslvoyage row. The outer join keeps
    ' a row even when the port number is not found in MTPort.
    objTmp = G_objService.DBConnection.Execute("Select MTPort.PortNo,MTPort.PortNameC From MTPort,SvcOrderDisVslvoyage,SvcOrderBill Where SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID and SvcOrderDisVslvoyage.DischargePortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs("OrderBillID").Value & ")")
    If Not objTmp.EOF Then
        strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("PortNo").Value), 35) & ":"
        strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("PortNameC").Value), 35) & "::"
    End If

    objTmp.Close()
    ' Delivery port comes through SvcOrderPort. Its name is written twice at width 70, separated
    ' by an empty field.
    objTmp = G_objService.DBConnection.Execute("Select MTPort.PortNameC From MTPort,SvcOrderPort,SvcOrderBill Where  SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID and SvcOrderPort.DeliveryPortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs("OrderBillID").Value & ")")
    If Not objTmp.EOF Then
        strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("PortNameC").Value), 70) & "::"
        strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("PortNameC").Value), 70)

    End If

    objTmp.Close()
    Get12 = strOBL & "'" & vbCrLf

End Function

''' <summary>
''' Writes segment 14: the quantity row's CargoNameC as field B, the transport mode, and a C or P
''' payment flag.
''' </summary>
Private Function Get14(ByVal rs As ADODB.Recordset) As String

Dim objTmp As ADODB.Recordset
Dim strOBL As String
    ' Uses OrderSubQtyID, not the OrderQuantityID used in GetOrderBill's join, and aliases
    ' CargoNameC as EDIDRCode.
    objTmp = G_objService.DBConnection.Execute("Select SvcOrderQuantity.CargoNameC As EDIDRCode From SvcOrderQuantity,SvcOrderBill Where SvcOrderBill.OrderSubQtyID=SvcOrderQuantity.OrderQuantityID And SvcOrderBill.OrderBillID=" & rs("OrderBillID").Value)
    If Not objTmp.EOF Then
        strOBL = "14:::B:"
        strOBL = strOBL & FormatField(G_objService.SB_MyTrim(objTmp("EDIDRCode").Value), 20) & ":"
        strOBL = strOBL & ":::"
        ' The numeric TransModeType is converted through the AllConstants.TransModeType table and
        ' fitted to width 9.
        strOBL = strOBL & FormatField(G_objService.CO_ConvertToString(AllConstants.TransModeType, rs("TransModeType").Value), 9) & ""

    End If
    ' The payment suffix sits outside the EOF check, so when no quantity row is found the result
    ' is only ":C:::::::::'" or ":P:::::::::'". Any MstPayModeType other than 1 gives P.
    If G_objService.SB_MyVal(rs("MstPayModeType").Value) = 1 Then
        strOBL = strOBL & ":C:::::::::'"
    Else
        strOBL = strOBL & ":P:::::::::'"
    End If
    objTmp.Close()
    Get14 = strOBL & vbCrLf

End Function

''' <summary>
''' Per-house-bill form of segment 14, with the house bill's MBLCode as field B. Transport mode and
''' payment still come from the order record rs. It returns no text when the house bill, its cargo
''' name or its shipper row is missing.
''' </summary>
Private Function Get14NBOL(ByVal rs As ADODB.Recordset, ByVal lHBillID As Long) As String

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
        
        Get14NBOL = strOBL & vbCrLf
    End If
    objTmp.Close()

End Function

''' <summary>
''' Writes segment 20 from the order's SHIPPER text. Splitting it into fields within the
''' 200-character limit is left to FormatShipper1.
''' </summary>
Private Function Get20(ByVal rs As ADODB.Recordset) As String
Dim strOBL As String

    strOBL = strOBL & FormatShipper1("20::", G_objService.SB_MyTrim(rs("SHIPPER").Value), 200) & "'"

    Get20 = strOBL & vbCrLf

End Function

''' <summary>
''' House-bill version of segment 20. SHIPPER is read from the joined house-bill row, and the method
''' returns no text when that row is missing.
''' </summary>
Private Function Get20NBOL(ByVal rs As ADODB.Recordset, ByVal lHBillID As Long) As String
Dim objTmp As ADODB.Recordset
Dim strNBOL As String

    objTmp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
    If Not objTmp.EOF Then
        strNBOL = strNBOL & FormatShipper1("20::", G_objService.SB_MyTrim(objTmp("SHIPPER").Value), 200) & "'"
        Get20NBOL = strNBOL & vbCrLf
    End If
    objTmp.Close()
End Function

''' <summary>
''' Writes segment 21 from the order's Consignee text, through FormatShipper1 with width 200.
''' </summary>
Private Function Get21(ByVal rs As ADODB.Recordset) As String

    Dim strOBL As String

    strOBL = strOBL & FormatShipper1("21::", G_objService.SB_MyTrim(rs("Consignee").Value), 200) & "'"

    Get21 = strOBL & vbCrLf

End Function
''' <summary>
''' House-bill version of segment 21, reading Consignee from the house-bill query. It is empty when
''' no row matches.
''' </summary>
Private Function Get21NBOL(ByVal rs As ADODB.Recordset, ByVal lHBillID As Long) As String

Dim objTmp As ADODB.Recordset
Dim strNBOL As String

    objTmp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
    If Not objTmp.EOF Then
        strNBOL = strNBOL & FormatShipper1("21::", G_objService.SB_MyTrim(objTmp("Consignee").Value), 200) & "'"
        Get21NBOL = strNBOL & vbCrLf
    End If
    objTmp.Close()

End Function

''' <summary>
''' Writes segment 22 from the order's Notifier text. Its prefix carries an extra "0" field that
''' segments 20 and 21 lack.
''' </summary>
Private Function Get22(ByVal rs As ADODB.Recordset) As String
Dim strOBL As String

    strOBL = strOBL & FormatShipper1("22:0::", G_objService.SB_MyTrim(rs("Notifier").Value), 200) & "'"

    Get22 = strOBL & vbCrLf

End Function

''' <summary>
''' House-bill version of segment 22, reading Notifier from the house-bill query.
''' </summary>
Private Function Get22NBOL(ByVal rs As ADODB.Recordset, ByVal lHBillID As Long) As String

Dim objTmp As ADODB.Recordset
Dim strNBOL As String

    objTmp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
    If Not objTmp.EOF Then
        strNBOL = strNBOL & FormatShipper1("22:0::", G_objService.SB_MyTrim(objTmp("Notifier").Value), 200) & "'"
        Get22NBOL = strNBOL & vbCrLf
    End If
    objTmp.Close()


End Function

''' <summary>
''' Writes one segment-40 line per run of equal container type numbers, summing ContainerCount
''' within each run. For example, rows A/2, A/1, B/3 give "A" with 3, then "B" with 3. The final L
''' or F flag is L only when the order's WholePartType is 1001.
''' </summary>
Private Function Get40(ByVal rs As ADODB.Recordset) As String
Dim objTmp As ADODB.Recordset
Dim strOBL As String

Dim lNum As Integer
lNum = 1
    Dim strStandarCode As String
    Dim lQty As Integer
    strStandarCode = ""
    lQty = 0
        ' Rows are sorted by StandarCode, but grouping compares ContainerTypeNo. A type is
        ' therefore merged only while its rows stay next to each other in that order.
        objTmp = G_objService.DBConnection.Execute("Select StandarCode,ContainerCount,MTContainerType.ContainerTypeNo From SvcOrderContainer,MTContainerType Where  SvcOrderContainer.ContainerTypeNo *= MTContainerType.ContainerTypeNo And (OrderBillID=" & rs("OrderBillID").Value & ") order by StandarCode")
    Do While Not objTmp.EOF
        ' An empty strStandarCode means no group has started. The first row seeds it, so that row
        ' falls into the summing branch below.
        If strStandarCode = "" Then strStandarCode = G_objService.SB_MyTrim(objTmp("ContainerTypeNo").Value)
        ' A new type number closes the current group: its line is written, and the counter
        ' restarts at this row's ContainerCount.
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
        objTmp.MoveNext
    Loop

    ' The last group is flushed after the loop. When the query returns no rows, this still writes
    ' one 40 line built from the empty code and a zero count.
    strOBL = strOBL & "40:a:"
    strOBL = strOBL & FormatField(strStandarCode, 35) & ":"
    strOBL = strOBL & FormatField(lQty, 6) & ":"
    If rs("WholePartType").Value = 1001 Then
        strOBL = strOBL & "L'"
    Else
        strOBL = strOBL & "F'"
    End If

    strOBL = strOBL & vbCrLf
    objTmp.Close()
    Get40 = strOBL

End Function

''' <summary>
''' Segment-40 lines for one house bill. Each SvcConDetail row counts as one container, and
''' ContainerCount is not read. Grouping follows the same adjacency rule as Get40.
''' </summary>
Private Function Get40NBOL(ByVal rs As ADODB.Recordset, ByVal lhbillid As Long) As String

Dim objTmp As ADODB.Recordset
Dim strOBL As String

Dim lNum As Integer = 1
    Dim strStandarCode As String
    Dim lQty As Integer
    strStandarCode = ""
    lQty = 0
    
    ' SvcConDetail links the container records in SvcConBill to the house bill, and the type is
    ' resolved through an outer join on MTContainerType.
    objTmp = G_objService.DBConnection.Execute("Select StandarCode,MTContainerType.ContainerTypeNo From SvcConBill,SvcConDetail,MTContainerType Where  SvcConBill.ConBillID=SvcConDetail.ConBillID and SvcConBill.ContainerTypeNo *= MTContainerType.ContainerTypeNo And (SvcConDetail.HBillID=" & lhbillid & ") order by StandarCode")
    Do While Not objTmp.EOF
        If strStandarCode = "" Then strStandarCode = G_objService.SB_MyTrim(objTmp("ContainerTypeNo").Value)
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
            ' A new group starts at 1 because the current row is itself one container. Rows of the
            ' same type each add 1.
            lQty = 1
        Else
            strStandarCode = G_objService.SB_MyTrim(objTmp("ContainerTypeNo").Value)
            lQty = lQty + 1
        End If
        objTmp.MoveNext
    Loop

    strOBL = strOBL & "40:a:"
    strOBL = strOBL & FormatField(strStandarCode, 35) & ":"
    strOBL = strOBL & FormatField(lQty, 6) & ":"
    If rs("WholePartType").Value = 1001 Then
        strOBL = strOBL & "L'"
    Else
        strOBL = strOBL & "F'"
    End If

    strOBL = strOBL & vbCrLf

    objTmp.Close()
    Get40NBOL = strOBL

End Function

''' <summary>
''' Writes segment 41 from the order record: package count with 0 decimals, package kind, weight
''' with 1 decimal, and volume.
''' </summary>
Private Function Get41(ByVal rs As ADODB.Recordset) As String

    Dim strOBL As String

    strOBL = "41:1:::"
    strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(rs("QuantityCount").Value), 0) & ":"
    strOBL = strOBL & ":"
    strOBL = strOBL & FormatField(G_objService.SB_MyTrim(rs("Package").Value), 35) & ":"
    strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(rs("WeightCount").Value), 1) & ":"
    ' The volume, rounded to 2 decimals by FormatNum, is tested against four ranges split at 10,
    ' 100 and 1000. Each branch appends the volume at 3 decimals followed by the apostrophe.
    If FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 2) < 10 Then strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 3) & "'"
    If FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 2) < 100 And FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 2) >= 10 Then strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 3) & "'"
    If FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 2) < 1000 And FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 2) >= 100 Then strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 3) & "'"
    If FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 2) >= 1000 Then strOBL = strOBL & FormatNum(G_objService.SB_MyTrim(rs("VolumnCount").Value), 3) & "'"

    Get41 = strOBL & vbCrLf

End Function

''' <summary>
''' House-bill version of segment 41. Count, weight and volume come from the house bill's
''' SvcOrderQuantity row, while Package still comes from the order record rs.
''' </summary>
Private Function Get41NBOL(ByVal rs As ADODB.Recordset, ByVal lHBillid As Long) As String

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
        
        Get41NBOL = strOBL & vbCrLf
    End If
    objTmp.Close()

End Function
 
''' <summary>
''' Writes segment 44 from the order's Mark text, through FormatShipper1 with width 200.
''' </summary>
Private Function Get44(ByVal rs As ADODB.Recordset) As String
Dim strOBL As String

    strOBL = strOBL & FormatShipper1("44:", G_objService.SB_MyTrim(rs("Mark").Value), 200) & "'"

    Get44 = strOBL & vbCrLf
End Function

''' <summary>
''' The house-bill query only decides whether a line is written. The marks themselves are read from
''' the order record rs, not from objTmp.
''' </summary>
Private Function Get44NBOL(ByVal rs As ADODB.Recordset, ByVal lHBillid As Long) As String
Dim objTmp As ADODB.Recordset
Dim strNBOL As String

    objTmp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillid)
    If Not objTmp.EOF Then
        strNBOL = strNBOL & FormatShipper1("44:", G_objService.SB_MyTrim(rs("Mark").Value), 200) & "'"
        Get44NBOL = strNBOL & vbCrLf
    End If
    objTmp.Close()

End Function

''' <summary>
''' Writes segment 47 from the order's CargoName. It uses FormatShipper3 instead of FormatShipper1,
''' with width 200.
''' </summary>
Private Function Get47(ByVal rs As ADODB.Recordset) As String

    Dim strOBL As String

    strOBL = strOBL & FormatShipper3("47:", G_objService.SB_MyTrim(rs("CargoName").Value), 200) & "'"

    Get47 = strOBL & vbCrLf

End Function

''' <summary>
''' House-bill version of segment 47, reading CargoName from the house-bill row. It returns no text
''' when that row is missing.
''' </summary>
Private Function Get47NBOL(ByVal rs As ADODB.Recordset, ByVal lHBillID As Long) As String
Dim objTmp As ADODB.Recordset
Dim strNBOL As String

    objTmp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
    If Not objTmp.EOF Then
        strNBOL = strNBOL & FormatShipper3("47:", G_objService.SB_MyTrim(objTmp("CargoName").Value), 200) & "'"
        Get47NBOL = strNBOL & vbCrLf
    End If
    objTmp.Close()
End Function


''' <summary>
''' Writes one segment-48 line for each SvcConBill row linked to the order bill. A bill with no
''' containers gives an empty string.
''' </summary>
Private Function Get48(ByRef rs As ADODB.Recordset) As String

    Dim strOBL As String
    Dim objTmp As ADODB.Recordset
 
    ' The outer join keeps container rows whose ContainerTypeNo has no MTContainerType entry.
    objTmp = G_objService.DBConnection.Execute("Select MTContainerType.ContainerTypeNo,SvcConBill.ConWt,SvcConBill" _
        & ".TotalQty,SvcConBill.TotalWt,SvcConBill.TotalVol" _
        & ",SvcConBill.ContainerTypeNo,SvcConBill.ContainerCode,SvcConBill.SealCode From SvcConBill,MTContainerType" _
        & " Where SvcConBill.ContainerTypeNo *= MTContainerType.ContainerTypeNo and (SvcConBill.OrderBillID" _
        & "=" _
        & rs("OrderBillID").Value & ")")

    Do While Not objTmp.EOF
        strOBL = strOBL & "48:"
        strOBL = strOBL & G_objService.SB_MyTrim((objTmp("ContainerCode").Value)) & ":"
        strOBL = strOBL & G_objService.SB_MyTrim((objTmp("SealCode").Value)) & ":"
        strOBL = strOBL & G_objService.SB_MyTrim((objTmp("ContainerTypeNo").Value)) & ":"
        ' The L or F flag follows the same WholePartType rule as segment 40.
        If rs("WholePartType").Value = 1001 Then
            strOBL = strOBL & "L:"
        Else
            strOBL = strOBL & "F:"
        End If
        ' TotalQty passes through SB_MyVal as a number. PackageNo comes from the order record, so
        ' it is the same on every container line.
        strOBL = strOBL & G_objService.SB_MyVal(objTmp("TotalQty").Value) & ":"
        strOBL = strOBL & G_objService.SB_MyTrim(rs("PackageNo").Value) & ":"
        strOBL = strOBL & G_objService.SB_MyTrim(objTmp("TotalWt").Value) & ":"
        ' Each line ends in an empty field, then 2 and the apostrophe.
        strOBL = strOBL & G_objService.SB_MyTrim(objTmp("ConWt").Value) & "::2'"
        strOBL = strOBL & vbCrLf
        objTmp.MoveNext
    Loop
    
    objTmp.Close()
    Get48 = strOBL

End Function

''' <summary>
''' Per-house-bill segment 48, selecting SvcConBill rows by their own HBillID column. This differs
''' from Get40NBOL, which reaches containers through SvcConDetail.
''' </summary>
Private Function Get48NBOL(ByRef rs As ADODB.Recordset, ByVal lHBillID As Long) As String

    Dim strOBL As String
    Dim objTmp As ADODB.Recordset
    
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
        strOBL = strOBL & G_objService.SB_MyTrim(objTmp("ConWt").Value) & "::2'"
        strOBL = strOBL & vbCrLf
        objTmp.MoveNext
    Loop
    
    objTmp.Close()
    Get48NBOL = strOBL

End Function

''' <summary>
''' Writes segment 60: "C" with FREIGHT COLLECT when MstPayModeType is 1, otherwise "P" with FREIGHT
''' PREPAID.
''' </summary>
Private Function Get60(ByVal rs As ADODB.Recordset) As String

    Dim strOBL As String

    strOBL = strOBL & "60"
    If G_objService.SB_MyVal(rs("MstPayModeType").Value) = 1 Then
        strOBL = strOBL & ":C:FREIGHT COLLECT'"
    Else
        strOBL = strOBL & ":P:FREIGHT PREPAID'"
    End If
    Get60 = strOBL & vbCrLf

End Function

''' <summary>
''' Writes segment 71 with fixed location codes and today's date in 8-digit yyyyMMdd form. The rs
''' parameter is not read.
''' </summary>
Private Function Get71(ByVal rs As ADODB.Recordset) As String
Dim strOBL As String

    strOBL = "71:2:CNNGB:"
    strOBL = strOBL & Format(Now(), "yyyyMMdd") & ":"
    strOBL = strOBL & "3:NINGBO:'"
    Get71 = strOBL & vbCrLf
End Function

End Module
