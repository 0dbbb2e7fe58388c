' Builds a text message for one shipping order bill. Each line is a record that starts with a
' two-digit tag, uses colons between fields and ends with an apostrophe and CRLF. GetOrderBillSH
' loads the joined order row once and passes that recordset to each record builder in a fixed
' order. Several builders run their own lookups by OrderBillID against G_objService.DBConnection.
' For whole bills (WholePartType 1001 or 1) a bill-level record set comes first, then one set per
' house bill using the house-bill variants of records 02, 41 and 48; Get00SH and Get99SH build the
' header and trailer lines, which GetOrderBillSH does not emit.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

Module modOBLSH

	''' <summary>
	''' Builds the header record: tag 00, the type code, its description, a fixed 9, two empty
	''' fields and a 12-digit year-to-minute timestamp from the local clock. Only strType and
	''' strTypeDes reach the output.
	''' </summary>
	Public Function Get00SH(ByVal lType As Integer, ByVal strType As String, ByVal strTypeDes As String) As String
		Dim strTemp As String

        ' The ":9::" plus ":" yields "9:::" before the timestamp, so the fields between the 9 and
        ' the timestamp are left empty.
        strTemp = "00" & ":" & strType & ":" & strTypeDes & ":9::" & ":" & Format(Now, "yyyyMMddHHmm") & "'"

        Return strTemp & vbCrLf
	End Function

	''' <summary>
	''' Builds the bill-level 02 record from the order row, in the same field order that Get02SH1
	''' uses for each house bill. EDIDRCode is the SvcOrderQuantity.CargoNameC alias set up in
	''' GetOrderBillSH, and it fills both the second and the last field.
	''' </summary>
	Public Function Get02SH(ByRef rs As ADODB.Recordset) As String
		Dim strTemp As String

        strTemp = "02" & ":"
		strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("OrderBillCode").Value), 20) & ":"
        strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("EDIDRCode").Value), 20) & ":"
        ' The numeric transport mode is turned into its display text through the SVCTransportMode
        ' constant table, then passed with width 9.
        strTemp = strTemp & modOBLSvc.FormatField(G_objService.CO_ConvertToString(SysConst.AllConstants.SVCTransportMode, CInt(rs.Fields("TransModeType").Value)), 9) & ":"
        ' Twelve empty fields plus the next line's separators keep the port and "TD" fields in
        ' their fixed positions; adding or removing a colon shifts every later field.
        strTemp = strTemp & "::::::::::::" 
		strTemp = strTemp & ":"
		strTemp = strTemp & ":" & "ISL" & ":"
        strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("LoadingPortNo").Value), 35) & ":" & "TD" & ":"
        strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("EDIDRCode").Value), 20) & "'"
        Return strTemp & vbCrLf
	End Function
	''' <summary>
	''' House-bill form of the 02 record. The caller's MBL code takes the two positions that Get02SH
	''' fills from EDIDRCode, and the record ends with an extra empty field (":'" instead of "'").
	''' </summary>
	Public Function Get02SH1(ByRef rs As ADODB.Recordset, ByVal strMBLCode As String) As String
		Dim strTemp As String

        strTemp = "02" & ":"
        strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("OrderBillCode").Value), 20) & ":"
        strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(strMBLCode), 20) & ":"
        strTemp = strTemp & modOBLSvc.FormatField(G_objService.CO_ConvertToString(SysConst.AllConstants.SVCTransportMode, CInt(rs.Fields("TransModeType").Value)), 9) & ":"
        strTemp = strTemp & "::::::::::::"
		strTemp = strTemp & ":"
		strTemp = strTemp & ":" & "ISL" & ":"
        strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("LoadingPortNo").Value), 35) & ":" & "TD" & ":"
        strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(strMBLCode), 20) & ":'"
        Return strTemp & vbCrLf
	End Function
	''' <summary>
	''' Builds the 03 record: liner code, loading port number and name, shipping date, then a fixed
	''' 3.
	''' </summary>
	Public Function Get03SH(ByRef rs As ADODB.Recordset) As String
		Dim strTemp As String
        Dim rsTemp As ADODB.Recordset

        strTemp = "03" & ":"
        ' The *= join keeps the order bill row even when no MTLiner row matches, so RemberCode can
        ' come back null rather than the query returning no row.
        rsTemp = G_objService.DBConnection.Execute("Select RemberCode From MTLiner,SvcOrderBill Where  SvcOrderBill.LinerNo *= MTLiner.LinerNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rsTemp.Fields("RemberCode").Value), 35) & ":"
        strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("LoadingPortNo").Value), 35) & ":"
        strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("LoadingPortName").Value), 35) & ":"
        strTemp = strTemp & modOBLSvc.FormatDate(rs.Fields("ShippingDate").Value) & ":"
        strTemp = strTemp & "3" & "::'"
        Return strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' Builds the 11 record with the vessel name and a voyage string that is wrapped in "V." and
    ''' "W" and then normalised by the Replace chain below.
    ''' </summary>
    Public Function Get11SH(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String
        Dim rsTemp As ADODB.Recordset

        strTemp = "11" & "::"
        rsTemp = G_objService.DBConnection.Execute("Select MTVessle.VessleNameC From MTVessle,SvcOrderBill Where  SvcOrderBill.VessleNo *= MTVessle.VessleNo And (OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rsTemp.Fields("VessleNameC").Value), 35) & ":"
        ' Example: voyage "045S" gives "V.045SW"; the replacements then remove "V." and turn "SW"
        ' into "S", leaving "045S". A voyage with no direction letter, such as "045", keeps the W
        ' and gives "045W".
        strTemp = strTemp & "V." & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("VOYAGE").Value), 7) & "W" & ":"
        ' These replacements act on the whole record built so far, so they also change matching
        ' text in the vessel name, not just the voyage.
        strTemp = Replace(strTemp, "V.V.", "V.")
        strTemp = Replace(strTemp, "V.", "")
        strTemp = Replace(strTemp, "WW", "W")
        strTemp = Replace(strTemp, "SW", "S")
        strTemp = Replace(strTemp, "NW", "N")
        strTemp = strTemp & ":::::::::" & "'"
        Return strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' Main entry point. It loads one order bill joined to its cargo name, shipper, quantity,
    ''' discharge voyage, customer and port rows, then concatenates the record strings in a fixed
    ''' tag order. When no row matches, nothing is appended.
    ''' </summary>
    Public Function GetOrderBillSH(ByVal lID As Integer, ByVal bShow10 As Boolean) As String
        Dim rs As ADODB.Recordset
        Dim strTemp As String
        Dim strSql As String
        ' The aliases keep names that the builders read: OrderVessleNo separates the bill's vessel
        ' number from other VessleNo columns pulled in by *, and EDIDRCode exposes the quantity
        ' row's CargoNameC under the name Get02SH and Get48SH1 use.
        strSql = "Select *,SvcOrderBill.VessleNo As OrderVessleNo,SvcOrderQuantity.CargoNameC As EDIDRCode from SvcOrderBill,SvcOrderCargoName,SvcOrderShipper,SvcOrderQuantity,SvcOrderDisVslvoyage,SvcOrderCustomer,SvcOrderPort"
        strSql = strSql & " Where SvcOrderBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
        strSql = strSql & " And SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
        strSql = strSql & " And SvcOrderBill.OrderSubQtyID=SvcOrderQuantity.OrderQuantityID"
        strSql = strSql & " And SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID"
        strSql = strSql & " And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
        strSql = strSql & " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
        strSql = strSql & " And (SvcOrderBill.OrderBillID=" & lID & ")"
        rs = G_objService.DBConnection.Execute(strSql)

        If rs.EOF = False Then
            If bShow10 = True Then
            End If
            ' WholePartType 1001 or 1 selects the bill-plus-house-bills layout. Any other value
            ' produces a single bill-level record set in the Else branch.
            If rs.Fields("WholePartType").Value = 1001 Or rs.Fields("WholePartType").Value = 1 Then
                strTemp = strTemp & Get02SH(rs)
                strTemp = strTemp & Get03SH(rs)
                strTemp = strTemp & Get11SH(rs)
                strTemp = strTemp & Get12SH(rs)
                strTemp = strTemp & Get14SH(rs)
                strTemp = strTemp & Get20SH(rs)
                strTemp = strTemp & Get21SH(rs)
                strTemp = strTemp & Get22SH(rs)
                strTemp = strTemp & Get41SH(rs)
                strTemp = strTemp & Get43SH(rs)
                strTemp = strTemp & Get44SH(rs)
                strTemp = strTemp & Get47SH(rs)
                strTemp = strTemp & Get48SH(rs)
                ' Every SvcHBill row of this order adds another full record sequence. It reuses
                ' the order row for most records and passes the house bill's MBL code and HBillID
                ' to the three house-specific builders.
                Dim rsHBill As New ADODB.Recordset
                Dim strMBLCode As String
                Dim lHBillID As Integer
                rsHBill = G_objService.DBConnection.Execute("Select SvcHBill.* From SvcHBill Where  SvcHBill.OrderBillID = " & rs.Fields("OrderBillID").Value)
                Do While rsHBill.EOF = False
                    ' The HBillID keys the quantity lookup in Get41SH1 and the container lookup in
                    ' Get48SH1. The MBL code fills the 02 record.
                    lHBillID = CInt(G_objService.SB_MyVal(rsHBill.Fields("HBillID").Value))
                    strMBLCode = G_objService.SB_MyTrim(rsHBill.Fields("MBLCode").Value)
                    strTemp = strTemp & Get02SH1(rs, strMBLCode)
                    strTemp = strTemp & Get03SH(rs)
                    strTemp = strTemp & Get11SH(rs)
                    strTemp = strTemp & Get12SH(rs)
                    strTemp = strTemp & Get14SH(rs)
                    strTemp = strTemp & Get20SH(rs)
                    strTemp = strTemp & Get21SH(rs)
                    strTemp = strTemp & Get22SH(rs)
                    strTemp = strTemp & Get41SH1(rs, lHBillID)
                    strTemp = strTemp & Get43SH(rs)
                    strTemp = strTemp & Get44SH(rs)
                    strTemp = strTemp & Get47SH(rs)
                    strTemp = strTemp & Get48SH1(rs, lHBillID)
                    ' Moving to the next house bill is what ends the loop; the same order
                    ' recordset rs stays on its single row throughout.
                    rsHBill.MoveNext()
                Loop


            Else
                ' Only a single bill-level sequence is emitted here, with the same tags and order
                ' as the whole-bill branch but no house-bill sets.
                strTemp = strTemp & Get02SH(rs)
                strTemp = strTemp & Get03SH(rs)
                strTemp = strTemp & Get11SH(rs)
                strTemp = strTemp & Get12SH(rs)
                strTemp = strTemp & Get14SH(rs)
                strTemp = strTemp & Get20SH(rs)
                strTemp = strTemp & Get21SH(rs)
                strTemp = strTemp & Get22SH(rs)
                strTemp = strTemp & Get41SH(rs)
                strTemp = strTemp & Get43SH(rs)
                strTemp = strTemp & Get44SH(rs)
                strTemp = strTemp & Get47SH(rs)
                strTemp = strTemp & Get48SH(rs)

            End If
        End If
        Return strTemp
    End Function

    ''' <summary>
    ''' Builds the 12 record from three port lookups: loading port, discharge port (written twice in
    ''' a row) and delivery port. Each port number is cut to its first 5 characters before
    ''' formatting.
    ''' </summary>
    Public Function Get12SH(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String
        Dim rsTemp As ADODB.Recordset

        strTemp = "12" & ":::"
        rsTemp = G_objService.DBConnection.Execute("Select MTPort.PortNo,MTPort.PortNameC From MTPort,SvcOrderPort,SvcOrderBill Where  SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID and SvcOrderPort.LoadingPortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        ' When a lookup returns no row, its fields are left out entirely rather than written as
        ' empty fields, so the record has fewer fields.
        If rsTemp.EOF = False Then
            strTemp = strTemp & modOBLSvc.FormatField(Left(G_objService.SB_MyTrim(rsTemp.Fields("PortNo").Value), 5), 35) & ":"
            strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rsTemp.Fields("PortNameC").Value), 70) & ":"
        End If
        rsTemp = G_objService.DBConnection.Execute("Select MTPort.PortNo,MTPort.PortNameC From MTPort,SvcOrderDisVslvoyage,SvcOrderBill Where SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID and SvcOrderDisVslvoyage.DischargePortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        If rsTemp.EOF = False Then
            strTemp = strTemp & modOBLSvc.FormatField(Left(G_objService.SB_MyTrim(rsTemp.Fields("PortNo").Value), 5), 35) & ":"
            strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rsTemp.Fields("PortNameC").Value), 70) & ":"
            strTemp = strTemp & modOBLSvc.FormatField(Left(G_objService.SB_MyTrim(rsTemp.Fields("PortNo").Value), 5), 35) & ":"
            strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rsTemp.Fields("PortNameC").Value), 70) & ":"
        End If
        rsTemp = G_objService.DBConnection.Execute("Select MTPort.PortNo,MTPort.PortNameC From MTPort,SvcOrderPort,SvcOrderBill Where  SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID and SvcOrderPort.DeliveryPortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        If rsTemp.EOF = False Then
            strTemp = strTemp & modOBLSvc.FormatField(Left(G_objService.SB_MyTrim(rsTemp.Fields("PortNo").Value), 5), 35) & ":"
            ' The closing empty fields and the apostrophe are appended only when the delivery port
            ' lookup finds a row.
            strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rsTemp.Fields("PortNameC").Value), 70) & ":::'"
        End If
        ' Port names with a zone suffix are reduced to the plain city name. These replacements run
        ' on the finished record, so they affect every port name field at once.
        strTemp = Replace(strTemp, "BUSHEHR(S.E.Z.)", "BUSHEHR")
        strTemp = Replace(strTemp, "BUSHEHR(S.E.Z.1)", "BUSHEHR")
        strTemp = Replace(strTemp, "BUSHEHR(S.E.Z.2)", "BUSHEHR")
        strTemp = Replace(strTemp, "BUSHEHR(S.E.Z.3)", "BUSHEHR")
        strTemp = Replace(strTemp, "KHORRAMSHAHR FREE ZONE", "KHORRAMSHAHR")
        strTemp = Replace(strTemp, "KHORRAMSHAHR(S.E.Z.)", "KHORRAMSHAHR")
        Return strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' Builds one 51 line per container row of the order. Quantity, package and weight come from
    ''' the order row rather than the container row, so every line carries the same figures.
    ''' </summary>
    Private Function Get51SH(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String
        Dim rsTemp As ADODB.Recordset

        strTemp = ""
        rsTemp = G_objService.DBConnection.Execute("Select ContainerTypeNameC,ContainerCount,ContainerCode,SealCode From SvcOrderContainer,MTContainerType Where  SvcOrderContainer.ContainerTypeNo *= MTContainerType.ContainerTypeNo And (OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        Do While rsTemp.EOF = False
            strTemp = strTemp & "51" & "::::"
            strTemp = strTemp & modOBLSvc.FormatNum(G_objService.SB_MyTrim(rs.Fields("QuantityCount").Value), 0)
            strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("PackageNo").Value), 35) & ":"
            ' The weight is formatted with 1 decimal place and followed by the literal text "CBM".
            strTemp = strTemp & modOBLSvc.FormatNum(G_objService.SB_MyTrim(rs.Fields("WeightCount").Value), 1) & "CBM" & ":'"
            strTemp = strTemp & vbCrLf
            rsTemp.MoveNext()
        Loop
        Return strTemp
    End Function

    ''' <summary>
    ''' Trailer record with the caller's count. The extra CRLF leaves a blank line after it.
    ''' </summary>
    Public Function Get99SH(ByVal lCount As Integer) As String
        Dim strTemp As String = ""
        strTemp = "99:" & lCount.ToString() & "'"
        Return strTemp & vbCrLf & vbCrLf
    End Function

    ''' <summary>
    ''' MstPayModeType 1 gives collect; any other value, including 0 from an empty field, gives
    ''' prepaid.
    ''' </summary>
    Private Function Get14SH(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String

        If G_objService.SB_MyVal(rs.Fields("MstPayModeType").Value) = 1 Then
            strTemp = "14" & ":" & "C" & ":COLLECT'"
        Else
            strTemp = "14" & ":" & "P" & ":PREPAID'"
        End If
        Return strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' The 16, 17 and 18 builders pass the shipper, consignee or notifier text to FormatShipper1
    ''' with their tag prefix and a limit of 200.
    ''' </summary>
    Private Function Get16SH(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = strTemp & modOBLSvc.FormatShipper1("16" & "::", G_objService.SB_MyTrim(rs.Fields("SHIPPER").Value), 200) & "'"

        Return strTemp & vbCrLf
    End Function

    Private Function Get17SH(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = strTemp & modOBLSvc.FormatShipper1("17" & "::", G_objService.SB_MyTrim(rs.Fields("Consignee").Value), 200) & "'"
        Return strTemp & vbCrLf
    End Function

    Private Function Get18SH(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = strTemp & modOBLSvc.FormatShipper1("18" & "::", G_objService.SB_MyTrim(rs.Fields("Notifier").Value), 200) & "'"

        Return strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' The 20, 21 and 22 records write the shipper, consignee or notifier text unformatted.
    ''' Embedded CRLFs become spaces so a multi-line party address stays on one record line.
    ''' </summary>
    Private Function Get20SH(ByVal rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = "20" & "::"
        strTemp = strTemp & G_objService.SB_MyTrim(rs.Fields("SHIPPER").Value) & ":'"
        ' The replacement runs before the record's own CRLF is appended, so only the line breaks
        ' inside the party text are flattened.
        strTemp = Replace(strTemp, vbCrLf, " ")
        Return strTemp & vbCrLf
    End Function
    Private Function Get21SH(ByVal rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = "21" & "::"
        strTemp = strTemp & G_objService.SB_MyTrim(rs.Fields("Consignee").Value) & ":'"
        strTemp = Replace(strTemp, vbCrLf, " ")
        Return strTemp & vbCrLf
    End Function
    Private Function Get22SH(ByVal rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = "22" & "::"
        strTemp = strTemp & G_objService.SB_MyTrim(rs.Fields("Notifier").Value) & ":'"
        strTemp = Replace(strTemp, vbCrLf, " ")

        Return strTemp & vbCrLf
    End Function
    ''' <summary>
    ''' Builds the bill-level 41 cargo record. The cargo code is GP by default and DC only when the
    ''' order links to a danger row whose class code and UN code are both non-blank.
    ''' </summary>
    Private Function Get41SH(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String
        Dim rsTemp As ADODB.Recordset

        ' This is an inner join, so an order without a danger row returns no row and keeps the GP
        ' default.
        rsTemp = G_objService.DBConnection.Execute("Select UNCode,ClassCode From SvcOrderBill,SvcOrderDanger Where  SvcOrderBill.OrderDangerID = SvcOrderDanger.OrderDangerID And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        strTemp = "41" & "::" & "GP" & ":S:"
        If rsTemp.EOF = False Then
            If G_objService.SB_MyTrim(rsTemp.Fields("ClassCode").Value) = "" Or G_objService.SB_MyTrim(rsTemp.Fields("UNCode").Value) = "" Then
                strTemp = "41" & "::" & "GP" & ":S:"
            Else
                strTemp = "41" & "::" & "DC" & ":S:"
            End If
        End If
        ' Quantity is written with 0 decimals, and weight and volume with 3. The weight appears
        ' twice: once beside the volume and again after the six empty fields.
        strTemp = strTemp & modOBLSvc.FormatNum(G_objService.SB_MyTrim(rs.Fields("QuantityCount").Value), 0) & ":"
        strTemp = strTemp & ":"
        strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("PackageNo").Value), 35) & ":"
        strTemp = strTemp & modOBLSvc.FormatNum(G_objService.SB_MyTrim(rs.Fields("WeightCount").Value), 3) & ":"
        strTemp = strTemp & modOBLSvc.FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 3) & "::::::"
        strTemp = strTemp & modOBLSvc.FormatNum(G_objService.SB_MyTrim(rs.Fields("WeightCount").Value), 3) & ":::"
        strTemp = strTemp & "'"

        Return strTemp & vbCrLf
    End Function
    ''' <summary>
    ''' House-bill form of the 41 record. The dangerous-goods check and the package code still come
    ''' from the order, while quantity, weight and volume come from the quantity row linked to this
    ''' house bill.
    ''' </summary>
    Private Function Get41SH1(ByRef rs As ADODB.Recordset, ByVal lHBillID As Integer) As String
        Dim rsQty As ADODB.Recordset
        Dim strTemp As String
        rsQty = New ADODB.Recordset
        rsQty = G_objService.DBConnection.Execute("Select SvcOrderQuantity.* From SvcHBill,SvcOrderQuantity Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID and SvcHBill.HBillID = " & lHBillID)
        ' If the house bill has no linked quantity row, no 41 record is produced for it.
        If rsQty.EOF = False Then
            Dim rsTemp As ADODB.Recordset
            rsTemp = G_objService.DBConnection.Execute("Select UNCode,ClassCode From SvcOrderBill,SvcOrderDanger Where  SvcOrderBill.OrderDangerID = SvcOrderDanger.OrderDangerID And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
            strTemp = "41" & "::" & "GP" & ":S:"
            If rsTemp.EOF = False Then
                If G_objService.SB_MyTrim(rsTemp.Fields("ClassCode").Value) = "" Or G_objService.SB_MyTrim(rsTemp.Fields("UNCode").Value) = "" Then
                    strTemp = "41" & "::" & "GP" & ":S:"
                Else
                    strTemp = "41" & "::" & "DC" & ":S:"
                End If
            End If
            strTemp = strTemp & modOBLSvc.FormatNum(G_objService.SB_MyTrim(rsQty.Fields("QuantityCount").Value), 0) & ":"
            strTemp = strTemp & ":"
            strTemp = strTemp & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("PackageNo").Value), 35) & ":"
            strTemp = strTemp & modOBLSvc.FormatNum(G_objService.SB_MyTrim(rsQty.Fields("WeightCount").Value), 3) & ":"
            strTemp = strTemp & modOBLSvc.FormatNum(G_objService.SB_MyTrim(rsQty.Fields("VolumnCount").Value), 3) & "::::::"
            strTemp = strTemp & modOBLSvc.FormatNum(G_objService.SB_MyTrim(rsQty.Fields("WeightCount").Value), 3) & ":::"
            strTemp = strTemp & "'"

            Return strTemp & vbCrLf
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the 43 dangerous-goods record only when both class code and UN code are non-blank.
    ''' Otherwise this builder adds nothing.
    ''' </summary>
    Private Function Get43SH(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String
        Dim rsTemp As ADODB.Recordset
        Dim strClass As String

        strClass = ""
        rsTemp = G_objService.DBConnection.Execute("Select UNCode,ClassCode From SvcOrderBill,SvcOrderDanger Where  SvcOrderBill.OrderDangerID = SvcOrderDanger.OrderDangerID And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        If rsTemp.EOF = False Then
            If G_objService.SB_MyTrim(rsTemp.Fields("ClassCode").Value) = "" Or G_objService.SB_MyTrim(rsTemp.Fields("UNCode").Value) = "" Then
            Else
                strClass = strClass & "43" & ":"
                strClass = strClass & modOBLSvc.FormatField(G_objService.SB_MyTrim(rsTemp.Fields("ClassCode").Value), 35) & "::"
                ' The UN code gets width 6, and the class code is written both near the start and
                ' as the last field.
                strClass = strClass & modOBLSvc.FormatField(G_objService.SB_MyTrim(rsTemp.Fields("UNCode").Value), 6) & ":" & "C" & ":::::::" & "C" & ":::::::::"
                strClass = strClass & modOBLSvc.FormatField(G_objService.SB_MyTrim(rsTemp.Fields("ClassCode").Value), 35) & "'"
                strTemp = strClass & vbCrLf
            End If
        End If

        Return strTemp
    End Function

    ''' <summary>
    ''' The 44 and 47 records carry the marks text and the cargo name, with line breaks turned into
    ''' spaces as in the party records.
    ''' </summary>
    Private Function Get44SH(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = "44" & ":"
        strTemp = strTemp & G_objService.SB_MyTrim(rs.Fields("Mark").Value) & ":'"
        strTemp = Replace(strTemp, vbCrLf, " ")

        Return strTemp & vbCrLf
    End Function

    Private Function Get47SH(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = "47" & ":"
        strTemp = strTemp & G_objService.SB_MyTrim(rs.Fields("CargoName").Value) & ":'"
        strTemp = Replace(strTemp, vbCrLf, " ")

        Return strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' Builds one 48 equipment record for each run of consecutive rows with the same container
    ''' type, ordered by StandarCode, summing ContainerCount across the run.
    ''' </summary>
    Private Function Get48SH(ByVal rs As ADODB.Recordset) As String
        Dim strTemp As String
        Dim rsTemp As ADODB.Recordset
        Dim strTemp1 As String
        Dim i As Integer
        strTemp = ""
        ' strTemp1 starts at a sentinel string meaning "no type seen yet". The first row replaces
        ' it, so that row falls into the same-type branch and starts the sum.
        strTemp1 = "google"
        i = 0
        rsTemp = G_objService.DBConnection.Execute("Select MTContainerType.ContainerTypeNo,ContainerCount From SvcOrderContainer,MTContainerType Where  SvcOrderContainer.ContainerTypeNo *= MTContainerType.ContainerTypeNo And (OrderBillID=" & rs.Fields("OrderBillID").Value & ") order by StandarCode")
        ' Example: rows 20GP×2, 20GP×1, 40HC×3. The first two rows give i=3; the third row
        ' differs, so 48 for 20GP with 3 is written and i restarts at 3. The final record after
        ' the loop writes 40HC with 3.
        Do While rsTemp.EOF = False
            If strTemp1 = "google" Then
                strTemp1 = G_objService.SB_MyTrim(rsTemp.Fields("ContainerTypeNo").Value)
            End If
            If strTemp1 <> G_objService.SB_MyTrim(rsTemp.Fields("ContainerTypeNo").Value) Then
                ' Whole bills mark the equipment "L" and other bills "F"; the record layout is
                ' otherwise the same.
                If rs.Fields("WholePartType").Value = 1001 Or rs.Fields("WholePartType").Value = 1 Then
                    strTemp = strTemp & "48" & ":"
                    strTemp = strTemp & modOBLSvc.FormatField(strTemp1, 35) & ":"
                    strTemp = strTemp & modOBLSvc.FormatField(CType(i, String), 6) & ":"
                    strTemp = strTemp & "L"
                    strTemp = strTemp & ":"
                    strTemp = strTemp & "::::" & "N" & "'"
                Else
                    strTemp = strTemp & "48" & ":"
                    strTemp = strTemp & modOBLSvc.FormatField(strTemp1, 35) & ":"
                    strTemp = strTemp & modOBLSvc.FormatField(CType(i, String), 6) & ":"
                    strTemp = strTemp & "F"
                    strTemp = strTemp & ":"
                    strTemp = strTemp & "::::" & "N" & "'"
                End If
                strTemp = strTemp & vbCrLf
                strTemp1 = G_objService.SB_MyTrim(rsTemp.Fields("ContainerTypeNo").Value)
                i = CInt(G_objService.SB_MyVal(rsTemp.Fields("ContainerCount").Value))
            Else
                strTemp1 = G_objService.SB_MyTrim(rsTemp.Fields("ContainerTypeNo").Value)
                i = CInt(i + G_objService.SB_MyVal(rsTemp.Fields("ContainerCount").Value))
            End If
            rsTemp.MoveNext()
        Loop
        ' The last run is written only if at least one row was read, because strTemp1 still holds
        ' the sentinel when there are no rows.
        If strTemp1 <> "google" Then
        If rs.Fields("WholePartType").Value = 1001 Or rs.Fields("WholePartType").Value = 1 Then
            strTemp = strTemp & "48" & ":"
            strTemp = strTemp & modOBLSvc.FormatField(strTemp1, 35) & ":"
            strTemp = strTemp & modOBLSvc.FormatField(CType(i, String), 6) & ":"
            strTemp = strTemp & "L"
            strTemp = strTemp & ":"
            strTemp = strTemp & "::::" & "N" & "'"
        Else
            strTemp = strTemp & "48" & ":"
            strTemp = strTemp & modOBLSvc.FormatField(strTemp1, 35) & ":"
            strTemp = strTemp & modOBLSvc.FormatField(CType(i, String), 6) & ":"
            strTemp = strTemp & "F"
            strTemp = strTemp & ":"
            strTemp = strTemp & "::::" & "N" & "'"
        End If
        strTemp = strTemp & vbCrLf
        End If
        ' Type codes containing these markers are rewritten in the finished text. "20HDPART" and
        ' "40HCPART" are replaced before the shorter "40PART" and "20PART", so the longer codes
        ' keep their HD or HC part.
        strTemp = Replace(strTemp, "20HDPART", "20HD")
        strTemp = Replace(strTemp, "40HCPART", "40HC")
        strTemp = Replace(strTemp, "40PART", "40GP")
        strTemp = Replace(strTemp, "20PART", "20GP")
        strTemp = Replace(strTemp, "20DG", "20DC")
        Return strTemp
    End Function

    ''' <summary>
    ''' House-bill form of the 48 record. It groups the container rows attached to this house bill
    ''' and counts rows per run (j) instead of summing ContainerCount, so each row counts as one
    ''' container.
    ''' </summary>
    Private Function Get48SH1(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String
        Dim rsTemp As ADODB.Recordset
        Dim strTemp As String
        Dim strTemp1 As String
        Dim i, j As Integer
        strTemp = ""
        strTemp1 = "google"
        i = 0
        j = 0
        ' Only rows from this house bill's container details are read; the *= join keeps a detail
        ' row whose type number has no MTContainerType row.
        rsTemp = G_objService.DBConnection.Execute("Select MTContainerType.ContainerTypeNo From SvcConBill,SvcConDetail,MTContainerType Where  SvcConBill.ConBillID=SvcConDetail.ConBillID and SvcConBill.ContainerTypeNo *= MTContainerType.ContainerTypeNo And (SvcConDetail.HBillID=" & lHBillID & ") order by StandarCode")
        Do While rsTemp.EOF = False
            If strTemp1 = "google" Then
                strTemp1 = G_objService.SB_MyTrim(rsTemp.Fields("ContainerTypeNo").Value)
            End If
            If strTemp1 <> G_objService.SB_MyTrim(rsTemp.Fields("ContainerTypeNo").Value) Then
                If rs.Fields("WholePartType").Value = 1001 Or rs.Fields("WholePartType").Value = 1 Then
                    strTemp = strTemp & "48" & ":"
                    strTemp = strTemp & modOBLSvc.FormatField(strTemp1, 35) & ":"
                    strTemp = strTemp & modOBLSvc.FormatField(CType(j, String), 6) & ":"
                    strTemp = strTemp & "L"
                    ' In the whole-bill branch the EDIDRCode of the order fills the field after
                    ' "L". The "F" branch leaves that field empty.
                    strTemp = strTemp & ":" & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("EDIDRCode").Value), 20)
                    strTemp = strTemp & "::::" & "N" & "'"
                Else
                    strTemp = strTemp & "48" & ":"
                    strTemp = strTemp & modOBLSvc.FormatField(strTemp1, 35) & ":"
                    strTemp = strTemp & modOBLSvc.FormatField(CType(j, String), 6) & ":"
                    strTemp = strTemp & "F"
                    strTemp = strTemp & ":"
                    strTemp = strTemp & "::::" & "N" & "'"
                End If
                strTemp = strTemp & vbCrLf
                strTemp1 = G_objService.SB_MyTrim(rsTemp.Fields("ContainerTypeNo").Value)
                ' j restarts at 1 because the row that ended the previous run is the first of the
                ' new one.
                j = 1
            Else
                strTemp1 = G_objService.SB_MyTrim(rsTemp.Fields("ContainerTypeNo").Value)
                j = j + 1
            End If
            ' i serves only as a flag that at least one row was read. It gates the final record
            ' and the code replacements below.
            i = 1
            rsTemp.MoveNext()
        Loop
        If i = 1 Then
            If rs.Fields("WholePartType").Value = 1001 Or rs.Fields("WholePartType").Value = 1 Then
                strTemp = strTemp & "48" & ":"
                strTemp = strTemp & modOBLSvc.FormatField(strTemp1, 35) & ":"
                strTemp = strTemp & modOBLSvc.FormatField(CType(j, String), 6) & ":"
                strTemp = strTemp & "L"
                strTemp = strTemp & ":" & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("EDIDRCode").Value), 20)
                strTemp = strTemp & "::::" & "N" & "'"
            Else
                strTemp = strTemp & "48" & ":"
                strTemp = strTemp & modOBLSvc.FormatField(strTemp1, 35) & ":"
                strTemp = strTemp & modOBLSvc.FormatField(CType(j, String), 6) & ":"
                strTemp = strTemp & "F"
                strTemp = strTemp & ":"
                strTemp = strTemp & "::::" & "N" & "'"
            End If
            strTemp = strTemp & vbCrLf
            strTemp = Replace(strTemp, "20HDPART", "20HD")
            strTemp = Replace(strTemp, "40HCPART", "40HC")
            strTemp = Replace(strTemp, "40PART", "40GP")
            strTemp = Replace(strTemp, "20PART", "20GP")
            strTemp = Replace(strTemp, "20DG", "20DC")

        End If
        Return strTemp
    End Function


    ''' <summary>
    ''' Maps a container type name to a four-character code by prefix. "40HQ" is tested before the
    ''' two-character cases, so it gives 45G0 instead of the 42G0 that any other "40" name gets.
    ''' </summary>
    Private Function SvtContainerType(ByVal strName As String) As String
        Dim strTemp As String
        strTemp = ""

        If Left(strName, 4) = "40HQ" Then
            strTemp = "45G0"
        Else
            Select Case Left(strName, 2)
                Case "40"
                    strTemp = "42G0"
                Case "45"
                    strTemp = "45G0"
                ' Any other name, including "20GP", a short string or an empty one, falls through
                ' to 22G1.
                Case Else
                    strTemp = "22G1"
            End Select

        End If
        Return strTemp
    End Function

End Module
