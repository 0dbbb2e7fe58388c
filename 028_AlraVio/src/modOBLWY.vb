' Builds the text lines of an order-bill EDI message. Each line starts with a two-digit segment
' tag, has colon-separated fields, and ends with an apostrophe and CRLF. GetOrderBillWY reads one
' order-bill row through a seven-table join and appends the segment builders in a fixed order,
' passing each the same current row. The container segment runs its own query keyed on that row.
' Header 00 and trailer 99 are separate public builders. The database connection and helper calls
' all go through the shared modCommon.G_objService.
Imports CalvoBex
Imports ADODB
Imports AWSvcMain

Module modOBLWY

    ''' <summary>
    ''' Header segment: the two string arguments fill fields 2 and 3, then fixed fields follow, then
    ''' the current time formatted yyyyMMddHHmm, always twelve digits, then a fixed port code.
    ''' </summary>
    Public Function Get00WY(ByVal lType As Integer, ByVal strType As String, ByVal strTypeDes As String) As String

        Dim strResult As String
        strResult = "00:" & strType & ":" & strTypeDes
        strResult = strResult & ":9:PILL:PIL"
        strResult = strResult & ":" & Format(Now, "yyyyMMddHHmm") & ":CNNGB'"
        Return strResult & vbCrLf

    End Function

    ''' <summary>
    ''' Reads only the row the recordset is on. Vessel name and voyage pass through FormatField with
    ''' widths 35 and 6, three empty fields follow the voyage, and the FormatDate shipping date
    ''' precedes the fixed port code and name.
    ''' </summary>
    Public Function Get10WY(ByRef rs As Recordset) As String

        Dim strResult As String

        strResult = "10::"
        strResult = strResult & FormatField(modCommon.G_objService.SB_MyTrim(rs.Fields("VessleName").Value), 35) & "::"
        strResult = strResult & FormatField(modCommon.G_objService.SB_MyTrim(rs.Fields("VOYAGE").Value), 6) & ":"
        strResult = strResult & ":"
        strResult = strResult & ":"
        strResult = strResult & ":"
        strResult = strResult & FormatDate(rs.Fields("ShippingDate").Value) & ":CNNGB:NINGBO'"

        Return strResult & vbCrLf

    End Function

    Public Function Get11WY() As String

        Dim strResult As String

        strResult = "11:PIL:PACTFIC INTERNATIONAL LINES (CHINA)LTD'"

        Return strResult & vbCrLf

    End Function

    ' FUNCTION NAME: GetOrderBillWY
    '
    ' Build the EDI Information.
    '
    ' Parameters:   ByVal lID As Integer, -- The ID of Order

    Public Function GetOrderBillWY(ByVal lID As Integer, ByVal bShow10 As Boolean) As String

        Dim objRs As Recordset
        Dim strSql As String
        Dim strResult As String
        Dim strTmp As String
        Dim lCount As Integer

        ' These are inner joins, so if any linked cargo, shipper, quantity, voyage, customer or
        ' port row is missing, no row comes back and the function returns Nothing.
        strSql = "Select * from SvcOrderBill,SvcOrderCargoName,SvcOrderShipper,SvcOrderQuantity,SvcOrderDisVslvoyage,SvcOrderCustomer,SvcOrderPort"
        strSql = strSql & " Where SvcOrderBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
        strSql = strSql & " And SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
        strSql = strSql & " And SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
        strSql = strSql & " And SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID"
        strSql = strSql & " And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
        strSql = strSql & " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
        strSql = strSql & " And (SvcOrderBill.OrderBillID=" & lID & ")"

        objRs = modCommon.G_objService.DBConnection.Execute(strSql)
        ' Execute sits before Try, so Finally closes only an opened recordset, and it does so even
        ' when a segment builder throws, for example on a non-numeric quantity.
        Try
        ' Only the first matching row is used; objRs is never advanced here.
        If Not objRs.EOF Then
            ' When bShow10 is False the output starts with segment 11.
            If bShow10 Then
                strResult = strResult & Get10WY(objRs)
            End If
            strResult = strResult & Get11WY()
            strResult = strResult & Get12WY(objRs)
            strResult = strResult & Get13WY(objRs)
            strResult = strResult & Get16WY(objRs)
            strResult = strResult & Get17WY(objRs)
            strResult = strResult & Get18WY(objRs)
            strResult = strResult & Get41WY(objRs)
            strResult = strResult & Get44WY(objRs)
            strResult = strResult & Get47WY(objRs)
            ' Segment 51 reads OrderBillID and the totals from objRs, so it must run before
            ' Finally closes it.
            strResult = strResult & Get51WY(objRs)

        End If
        Finally
            objRs.Close()
        End Try

        ' No header or trailer is added here; those come from Get00WY and Get99WY.
        Return strResult
    End Function

    ' FUNCTION NAME: Get12WY
    '
    ' Build Segment 12WY.
    '
    ' Parameters:   ByRef rs As Recordset --  The recordset of Order

    Public Function Get12WY(ByRef rs As Recordset) As String

        Dim strResult As String

        strResult = "12:"
        strResult = strResult & FormatField(modCommon.G_objService.SB_MyTrim(rs.Fields("DRCode").Value), 20) & ":"
        strResult = strResult & ":::::CNNGB:NINGBO:"
        strResult = strResult & FormatField(modCommon.G_objService.CO_ConvertToString(SysConst.AllConstants.TYPE_TransportMode, CInt(rs.Fields("TransModeType").Value)), 9) & ":"
        If modCommon.G_objService.SB_MyVal(rs.Fields("MstPayModeType").Value) = 1 Then
            strResult = strResult & "C'"
        Else
            strResult = strResult & "P'"
        End If

        Return strResult & vbCrLf

    End Function

    ''' <summary>
    ''' The delivery port number is looked up as a customer code by exact search. On a hit, the
    ''' Chinese name filled in by the call becomes the fourth field. Otherwise an empty string is
    ''' formatted instead, so the field count stays the same either way.
    ''' </summary>
    Private Function Get13WY(ByRef rs As Recordset) As String

        Dim strResult As String

        strResult = "13:"
        strResult = strResult & FormatField(modCommon.G_objService.SB_MyTrim(rs.Fields("DischargePortNo").Value), 35) & ":"
        strResult = strResult & FormatField(modCommon.G_objService.SB_MyTrim(rs.Fields("DischargePortName").Value), 35) & ":"
        strResult = strResult & FormatField(modCommon.G_objService.SB_MyTrim(rs.Fields("DeliveryPortName").Value), 35) & ":"
        Dim strNo As String
        Dim strChineseName As String
        Dim strFullName As String
        If modCommon.G_objService.MT_ExactSearch(SysConst.MaintainTypeConstants.TYPE_Customer, modCommon.G_objService.SB_MyTrim(rs.Fields("DeliveryPortNo").Value), strNo, strChineseName, strFullName) Then
            strResult = strResult & FormatField(modCommon.G_objService.SB_MyTrim(strChineseName), 35) & "::'"
        Else
            strResult = strResult & FormatField("", 35) & "::'"
        End If
        Dim strTmp As String
        strTmp = strResult & vbCrLf
        strTmp = strResult & vbCrLf
        Return strTmp
    End Function

    ''' <summary>
    ''' Segments 16, 17 and 18 share one pattern: the trimmed party text goes to
    ''' modOBLSvc.FormatShipper with the segment prefix and 0, and the line break is appended here.
    ''' </summary>
    Private Function Get16WY(ByRef rs As Recordset) As String

        Dim strResult As String

        strResult = strResult & modOBLSvc.FormatShipper("16::", modCommon.G_objService.SB_MyTrim(rs.Fields("SHIPPER").Value), 0)

        Return strResult & vbCrLf

    End Function

    Private Function Get17WY(ByRef rs As Recordset) As String

        Dim strResult As String

        strResult = strResult & modOBLSvc.FormatShipper("17::", modCommon.G_objService.SB_MyTrim(rs.Fields("Consignee").Value), 0)

        Return strResult & vbCrLf

    End Function

    Private Function Get18WY(ByRef rs As Recordset) As String

        Dim strResult As String

        strResult = strResult & modOBLSvc.FormatShipper("18::", modCommon.G_objService.SB_MyTrim(rs.Fields("Notifier").Value), 0)

        Return strResult & vbCrLf

    End Function

    ''' <summary>
    ''' Quantity, weight and volume use FormatNum with 0, 1 and 3 as second argument. CDbl throws on
    ''' an empty or non-numeric trimmed value, which aborts the whole bill.
    ''' </summary>
    Private Function Get41WY(ByRef rs As Recordset) As String

        Dim strResult As String

        strResult = "41:::"
        strResult = strResult & FormatNum(CDbl(modCommon.G_objService.SB_MyTrim(rs.Fields("QuantityCount").Value)), 0) & ":"
        strResult = strResult & ":"
        strResult = strResult & FormatField(modCommon.G_objService.SB_MyTrim(rs.Fields("Package").Value), 35) & ":"
        strResult = strResult & FormatNum(CDbl(modCommon.G_objService.SB_MyTrim(rs.Fields("WeightCount").Value)), 1) & "::"
        strResult = strResult & FormatNum(CDbl(modCommon.G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value)), 3) & "'"

        Return strResult & vbCrLf

    End Function

    ''' <summary>
    ''' Marks here and cargo name in segment 47 use the same FormatShipper call as the party
    ''' segments, but with a single-colon prefix.
    ''' </summary>
    Private Function Get44WY(ByRef rs As Recordset) As String

        Dim strResult As String

        strResult = strResult & modOBLSvc.FormatShipper("44:", modCommon.G_objService.SB_MyTrim(rs.Fields("Mark").Value), 0)

        Return strResult & vbCrLf

    End Function

    Private Function Get47WY(ByRef rs As Recordset) As String

        Dim strResult As String

        strResult = strResult & modOBLSvc.FormatShipper("47:", modCommon.G_objService.SB_MyTrim(rs.Fields("CargoName").Value), 0)

        Return strResult & vbCrLf

    End Function

    Private Function Get51WY(ByRef rs As Recordset) As String

        Dim objRs As Recordset
        Dim strResult As String = ""

        ' The *= operator is the legacy SQL Server left outer join, so a container whose type
        ' number has no match in MTContainerType still comes back, with no type name.
        objRs = modCommon.G_objService.DBConnection.Execute("Select ContainerTypeNameC,ContainerCount,ContainerCode,SealCode From SvcOrderContainer,MTContainerType Where  SvcOrderContainer.ContainerTypeNo *= MTContainerType.ContainerTypeNo And (OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
        ' Writes one 51 line per container row; a bill with no containers yields an empty string.
        Do While Not objRs.EOF

            strResult = strResult & "51:001:"
            strResult = strResult & FormatField(modCommon.G_objService.SB_MyTrim(objRs.Fields("ContainerCode").Value), 12) & ":"
            strResult = strResult & FormatField(modCommon.G_objService.SB_MyTrim(objRs.Fields("SealCode").Value), 10) & ":"
            strResult = strResult & FormatField(SvtContainerType(modCommon.G_objService.SB_MyTrim(objRs.Fields("ContainerTypeNameC").Value)), 12) & ":F:"
            ' Quantity, weight and volume come from the bill row rs, not the container row, so
            ' every container line repeats the bill totals. For example, two containers on a bill
            ' of 100 packages both show 100.
            strResult = strResult & FormatNum(CDbl(modCommon.G_objService.SB_MyTrim(rs.Fields("QuantityCount").Value)), 0) & ":"
            strResult = strResult & FormatNum(CDbl(modCommon.G_objService.SB_MyTrim(rs.Fields("WeightCount").Value)), 1) & "::"
            strResult = strResult & FormatNum(CDbl(modCommon.G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value)), 3) & "'"
            strResult = strResult & vbCrLf

            objRs.MoveNext()
        Loop
        objRs.Close()

        Return strResult

    End Function

    'FUNCTION NAME: Get99WY
    '
    ' Build the END of EDI Information.
    '
    ' Parameters:   ByVal lCount As Integer -- The count of records

    Public Function Get99WY(ByVal lCount As Integer) As String

        Dim strResult As String

        strResult = "99:" & lCount.ToString & "'"
        Return strResult & vbCrLf & vbCrLf

    End Function

    ''' <summary>
    ''' Only the leading characters of the name decide the code. 40HQ is tested first because it
    ''' also starts with 40. So 40HQ gives 45G0, 40GP gives 42G0, and any name starting with 45
    ''' gives 45G0. Anything else, such as 20GP or a name shorter than two characters, gives 22G1.
    ''' </summary>
    Private Function SvtContainerType(ByVal strName As String) As String

        SvtContainerType = ""

        If Left(strName, 4) = "40HQ" Then

            SvtContainerType = "45G0"
        Else
            Select Case Left(strName, 2)
                Case "40"
                    SvtContainerType = "42G0"
                Case "45"
                    SvtContainerType = "45G0"
                Case Else
                    SvtContainerType = "22G1"
            End Select
        End If


    End Function


End Module
