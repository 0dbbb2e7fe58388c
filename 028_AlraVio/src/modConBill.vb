' Builds a text message for one container bill, one segment per line: each segment starts with a
' two-digit tag, fields are separated by colons, and the segment ends with an apostrophe and CRLF.
' GetConBill loads the container bill together with its order, voyage, customer, port, quantity
' and cargo-name rows in a single joined query. It then passes that recordset to the Get helpers,
' which run their own lookups by the IDs it carries and return their segment text. The lType value
' picks between two layouts, 100 and 200, which differ in the header, the 11 and 50 segments and
' the source of the 52 quantities. For WholePartType 1 or 1001 the 51–56 goods segments repeat
' once per container detail row; otherwise one set is built from the joined record.
#Region "Imports..."

Imports ObsaViaMain.basMain
Imports ObsaViaMain.basMTDB
Imports ObsaViaMain.basSQLDB
Imports ObsaViaMain.modCommon
Imports System.Math
#End Region

Module modConBill


    ''' <summary>
    ''' Returns the whole message for container bill lID, or an empty string when the joined query
    ''' finds no row. bShow10 matters only for layout 100, where it decides whether the 00 and 10
    ''' header segments come first; layout 200 always writes them. For any other lType the 00, 10
    ''' and 11 segments are skipped and the output starts at 50.
    ''' </summary>
    Public Function GetConBill(ByVal lID As Integer, ByVal bShow10 As Boolean, ByVal lType As Integer) As String

        Dim strTemp As String
        strTemp = ""
        Dim lContainerNo As Integer
        Dim lConDetailID As Integer
        Dim BModify As Boolean
        Dim rs_temp As ADODB.Recordset
        Dim rs_tempb As ADODB.Recordset

        Dim strSql As String

        ' Every table is joined by a condition in the WHERE clause, so a bill missing any one of
        ' its order, voyage, customer, port, quantity or cargo-name rows yields no row. CargoNameC
        ' from the quantity row is exposed as EDIDRCode, which the 51 segments can fall back to.
        strSql = "Select *,SvcOrderBill.VessleNo As OrderVessleNo,SvcOrderBill.OrderBillID,SvcOrderQuantity.CargoNameC As EDIDRCode,SvcOrderBill.WholePartType from SvcOrderBill,SvcOrderDisVslvoyage,SvcOrderCustomer,SvcOrderPort,SvcConBill,SvcOrderQuantity,SvcOrderCargoName"

        strSql = strSql & " Where SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID"
        strSql = strSql & " And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"

        strSql = strSql & " And SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"

        strSql = strSql & " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
        strSql = strSql & " And SvcOrderBill.OrderBillID=SvcConBill.OrderBillID"


        strSql = strSql & " And SvcOrderBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
        ' Only the current (first) row of rs_temp is read: no helper moves this recordset, so all
        ' segments describe the same bill row.
        strSql = strSql & " And (SvcConBill.ConBillID=" & lID & ")"

        rs_temp = G_objService.DBConnection.Execute(strSql)
        If rs_temp.EOF = False Then
            If lType = 100 Then
                If bShow10 = True Then
                    strTemp = strTemp & Get00NBCL(0, "COSTCO", "CONTAINER LOAD PLAN", rs_temp, lType)
                    strTemp = strTemp & Get10NBCL(rs_temp, lType)

                End If
                strTemp = strTemp & Get11(rs_temp, lType)
            End If

            If lType = 200 Then
                strTemp = strTemp & Get00NBCL(0, "COSTCO", "CONTAINER LOAD PLAN", rs_temp, lType)
                strTemp = strTemp & Get10NBCL(rs_temp, lType)
                strTemp = strTemp & Get11(rs_temp, lType)

            End If
            ' The 50 segment is written once per bill, before any goods segments, whatever the
            ' layout.
            strTemp = strTemp & Get50(rs_temp, lType)
            ' The same WholePartType test sets the L/F load flag in Get50, so the two must change
            ' together.
            If rs_temp.Fields("WholePartType").Value = 1001 Or rs_temp.Fields("WholePartType").Value = 1 Then
                ' All detail rows share ConBillID lID and therefore join to the same SvcConBill
                ' row.
                rs_tempb = G_objService.DBConnection.Execute("Select SvcConDetail.* From SvcConBill,SvcConDetail Where SvcConDetail.ConBillID=SvcConBill.ConBillID and SvcConDetail.ConBillID=" & lID & " Order By SvcConBill.ContainerCode")
                Do While Not rs_tempb.EOF
                    ' The detail's HBillID is kept in lContainerNo and passed to the NBCL helpers
                    ' as the house-bill key, while ConDetailID selects the row used by 56 and, in
                    ' layout 200, by 52. Example: two detail rows give two full 51–56 blocks, one
                    ' after the other.
                    lContainerNo = G_objService.SB_MyVal(rs_tempb.Fields("HBillID").Value)
                    lConDetailID = G_objService.SB_MyVal(rs_tempb.Fields("ConDetailID").Value)


                    strTemp = strTemp & Get51NBCL(rs_temp, lContainerNo)
                    strTemp = strTemp & Get52NBCL(rs_temp, lConDetailID, lType, lContainerNo)

                    strTemp = strTemp & Get53NBCL(rs_temp, lContainerNo)

                    strTemp = strTemp & Get54NBCL(rs_temp, lContainerNo)

                    strTemp = strTemp & Get56NBCL(rs_temp, lConDetailID, lType)

                    rs_tempb.MoveNext()

                Loop
            Else
                ' Single-block path: each goods segment comes from the joined record or from
                ' lookups keyed by it.
                strTemp = strTemp & Get51(rs_temp)
                strTemp = strTemp & Get52(rs_temp)
                strTemp = strTemp & Get53(rs_temp)
                strTemp = strTemp & Get54(rs_temp)
                strTemp = strTemp & Get56(rs_temp)

            End If



        End If


        GetConBill = strTemp


    End Function

    ''' <summary>
    ''' Header segment. Example: lType1 200 gives "00:COSTCO:CONTAINER LOAD PLAN:9:SHTDNB:NPEDI:"
    ''' followed by a 12-digit local timestamp and "'". For 100 the sender part is SHTDNB:PENNBO and
    ''' the timestamp has 10 digits with a two-digit year. Any other value keeps PENNBO and writes
    ''' no timestamp field or its colon.
    ''' </summary>
    Public Function Get00NBCL(ByVal lType As Integer, ByVal strType As String, ByVal strTypeDes As String, ByRef rs As ADODB.Recordset, ByVal lType1 As Integer) As String
        Dim strTemp As String
        Dim dt, dy As String
        strTemp = "00:" & strType & ":" & strTypeDes

        strTemp = strTemp & ":9:"
        If lType1 = 100 Then
            strTemp = strTemp & "SHTDNB:PENNBO"
        ElseIf lType1 = 200 Then
            strTemp = strTemp & "SHTDNB:NPEDI"
        Else
            strTemp = strTemp & "SHTDNB:PENNBO"
        End If

        If lType1 = 100 Then
            strTemp = strTemp & ":" & Format(Now, "yyMMddHHmm")
        ElseIf lType1 = 200 Then
            strTemp = strTemp & ":" & Format(Now, "yyyyMMddHHmm")
        End If

        strTemp = strTemp & "'"

        Get00NBCL = strTemp & vbCrLf

    End Function

    ''' <summary>
    ''' Chooses by trimmed CarrierNo: "0306" gives MSC, and any other value gives PENNBO.
    ''' </summary>
    Private Function Get01(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String

        ' 01:MSC'
        If G_objService.SB_MyTrim(rs.Fields("CarrierNo").Value) = "0306" Then
            strTemp = "01:MSC'"
        Else
            strTemp = "01:PENNBO'"
        End If
        Get01 = strTemp & vbCrLf


    End Function

    ''' <summary>
    ''' Port segment. Layout 200 writes three port pairs (delivery, loading, discharge), each a code
    ''' cut to five characters and a name, both passed to FormatField with width 35, then an empty
    ''' field before the terminator. A pair is left out together with its colons when its lookup
    ''' returns no row. Layout 100 writes two empty fields, the loading code and name, then three
    ''' empty fields. Other values return Nothing, which &amp; treats as "".
    ''' </summary>
    Private Function Get11(ByRef rs As ADODB.Recordset, ByRef lType1 As Integer) As String
        Dim strTemp As String
        Dim rs_tmp As ADODB.Recordset


        If lType1 = 200 Then
            strTemp = "11:"
            ' *= is the legacy SQL Server left outer join, so a row still comes back when MTPort
            ' has no matching code, with PortNo null. Delivery and loading names are read from the
            ' joined record; the discharge name comes from MTPort's PortNameC.
            rs_tmp = G_objService.DBConnection.Execute("Select MTPort.PortNo From MTPort,SvcOrderPort,SvcOrderBill Where  SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID and SvcOrderPort.DeliveryPortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
            If Not rs_tmp.EOF Then
                strTemp = strTemp & FormatField(Left(G_objService.SB_MyTrim(rs_tmp.Fields("PortNo").Value), 5), 35) & ":"
                strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs.Fields("DeliveryPortName").Value), 35) & ":"
            End If
            rs_tmp = G_objService.DBConnection.Execute("Select MTPort.PortNo From MTPort,SvcOrderPort,SvcOrderBill Where  SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID and SvcOrderPort.LoadingPortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
            If Not rs_tmp.EOF Then
                strTemp = strTemp & FormatField(Left(G_objService.SB_MyTrim(rs_tmp.Fields("PortNo").Value), 5), 35) & ":"
                strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs.Fields("LoadingPortName").Value), 35) & ":"
            End If

            rs_tmp = G_objService.DBConnection.Execute("Select MTPort.PortNo,MTPort.PortNameC From MTPort,SvcOrderDisVslvoyage,SvcOrderBill Where SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID and SvcOrderDisVslvoyage.DischargePortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")
            If Not rs_tmp.EOF Then
                strTemp = strTemp & FormatField(Left(G_objService.SB_MyTrim(rs_tmp.Fields("PortNo").Value), 5), 35) & ":"
                strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs_tmp.Fields("PortNameC").Value), 35) & ":"
            End If
            strTemp = strTemp & ":'"
            Get11 = strTemp & vbCrLf
            Exit Function
        End If

        If lType1 = 100 Then
            strTemp = "11:::"

            rs_tmp = G_objService.DBConnection.Execute("Select MTPort.PortNo From MTPort,SvcOrderPort,SvcOrderBill Where  SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID and SvcOrderPort.LoadingPortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")")

            ' Here the loading code is not cut to five characters as it is in layout 200.
            strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs_tmp.Fields("PortNo").Value), 35) & ":"
            strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs.Fields("LoadingPortName").Value), 35) & ":"
            strTemp = strTemp & ":::'"

            Get11 = strTemp & vbCrLf
            Exit Function
        End If


    End Function

    ''' <summary>
    ''' Container segment. The fields are container code (12), container type (35), L or F by
    ''' WholePartType, a literal O, packing time as yyyyMMddHHmm, seal (10), consignee code (35) and
    ''' an empty field. Layout 100 ends there. Layout 200 appends five empty fields, "SH" plus
    ''' EIRCode, TDNB, W, an operator code and two empty fields. Any other layout gets no closing
    ''' apostrophe.
    ''' </summary>
    Private Function Get50(ByRef rs As ADODB.Recordset, ByRef ltype1 As Integer) As String
        Dim strTemp, strTempb As String
        Dim rs_temp As ADODB.Recordset
        Dim BModify As Boolean
        Dim strSql As String

        strTemp = "50:"

        strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs.Fields("ContainerCode").Value), 12) & ":"

        ' If the type lookup returns no row, or lType is neither 100 nor 200, the type field and
        ' its colon are omitted, so every later field moves one place left.
        rs_temp = G_objService.DBConnection.Execute("Select MTContainerType.ContainerTypeNo From SvcConBill,MTContainerType Where  SvcConBill.ContainerTypeNo *= MTContainerType.ContainerTypeNo And (ConBillID=" & rs.Fields("ConBillID").Value & ")")
        If rs_temp.EOF = False Then
            If ltype1 = 100 Then

                strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs_temp.Fields("ContainerTypeNo").Value), 35) & ":"
            ElseIf ltype1 = 200 Then
                strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs_temp.Fields("ContainerTypeNo").Value), 35) & ":"
            End If
        End If

        If rs.Fields("WholePartType").Value = 1001 Or rs.Fields("WholePartType").Value = 1 Then
            strTemp = strTemp & "L:"
        Else
            strTemp = strTemp & "F:"
        End If

        strTemp = strTemp & "O:"
        strTemp = strTemp & Format(rs.Fields("PackingDate").Value, "yyyyMMddHHmm") & ":"

        strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs.Fields("SealCode").Value), 10) & ":"

        ' Single quotes in FixConsigneeNo are doubled so the value stays inside the literal, and a
        ' space is added before the closing quote. With no MTObject match, the literal IRISL fills
        ' the consignee field; either way two colons follow it.
        rs_temp = G_objService.DBConnection.Execute("Select RemberCode,ObjectNameC From MTObject Where ObjectNo='" & Replace("" & rs.Fields("FixConsigneeNo").Value, "'", "''") & " '")
        If rs_temp.EOF = False Then
            strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs_temp.Fields("RemberCode").Value), 35) & ":"

            strTemp = strTemp & ":"
        Else
            strTemp = strTemp & "IRISL::"
        End If

        If ltype1 = 100 Then
            strTemp = strTemp & "'"
        ElseIf ltype1 = 200 Then
            strTemp = strTemp & ":::::"
            strTemp = strTemp & "SH" & G_objService.SB_MyTrim(rs.Fields("EIRCode").Value) & ":"
            strTemp = strTemp & "TDNB:W:"
            ' Operator mapping: TDNB0003 gives SHTDNBOP1, TDNB0006 gives SHTDNBOP2 and TDNB0010
            ' gives SHTDNBOP3. Any other OPNo leaves the field empty but keeps the closing "::'".
            If G_objService.SB_MyTrim(rs.Fields("OPNo").Value) = "TDNB0003" Then
                strTemp = strTemp & "SHTDNBOP1::'"
            ElseIf G_objService.SB_MyTrim(rs.Fields("OPNo").Value) = "TDNB0006" Then
                strTemp = strTemp & "SHTDNBOP2::'"
            ElseIf G_objService.SB_MyTrim(rs.Fields("OPNo").Value) = "TDNB0010" Then
                strTemp = strTemp & "SHTDNBOP3::'"
            Else
                strTemp = strTemp & "::'"
            End If
        End If

        Get50 = strTemp & vbCrLf

    End Function

    ''' <summary>
    ''' Reads the cargo code through OrderSubQtyID rather than the OrderQuantityID used by the main
    ''' query, so it can differ from rs's EDIDRCode. With no row the function returns Nothing and no
    ''' 51 line is written.
    ''' </summary>
    Private Function Get51(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String
        Dim rs_tmp As ADODB.Recordset

        rs_tmp = G_objService.DBConnection.Execute("Select SvcOrderQuantity.CargoNameC As EDIDRCode From SvcOrderQuantity,SvcOrderBill Where SvcOrderBill.OrderSubQtyID=SvcOrderQuantity.OrderQuantityID And SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value)
        If Not rs_tmp.EOF Then
            strTemp = "51:"
            strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs_tmp.Fields("EDIDRCode").Value), 20) & "'"
            Get51 = strTemp & vbCrLf
        End If

    End Function

    ''' <summary>
    ''' Uses the house bill's MBLCode when it is non-blank. When it is blank, or no house bill row
    ''' exists, the main record's EDIDRCode is used instead, so a 51 line is always produced.
    ''' </summary>
    Private Function Get51NBCL(ByRef rs As ADODB.Recordset, ByRef lHBillID As Integer) As String
        Dim strTemp As String
        Dim rs_temp As New ADODB.Recordset
        rs_temp = G_objService.DBConnection.Execute("Select SvcHBill.* From SvcHBill Where SvcHBill.HBillID = " & lHBillID)


        If rs_temp.EOF = False Then

            If (G_objService.SB_MyTrim(rs_temp.Fields("MBLCode").Value)) = "" Then

                strTemp = "51:"

                strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs.Fields("EDIDRCode").Value), 20) & "'"

                Get51NBCL = strTemp & vbCrLf
            Else
                strTemp = "51:"

                strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs_temp.Fields("MBLCode").Value), 20) & "'"

                Get51NBCL = strTemp & vbCrLf

            End If
        Else
            strTemp = "51:"

            strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs.Fields("EDIDRCode").Value), 20) & "'"

            Get51NBCL = strTemp & vbCrLf
        End If


    End Function

    ''' <summary>
    ''' Goods totals from the joined record: a fixed 1, quantity, an empty field, package type (35),
    ''' then weight and volume, with FormatNum given 0, 1 and 3 for the three numbers.
    ''' </summary>
    Private Function Get52(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String

        strTemp = "52:1:"

        strTemp = strTemp & FormatNum(G_objService.SB_MyTrim(rs.Fields("TotalQty").Value), 0) & ":"

        strTemp = strTemp & ":"
        strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs.Fields("Package").Value), 35) & ":"
        strTemp = strTemp & FormatNum(G_objService.SB_MyTrim(rs.Fields("TotalWt").Value), 1) & ":"
        strTemp = strTemp & FormatNum(G_objService.SB_MyTrim(rs.Fields("TotalVol").Value), 3) & "'"
        Get52 = strTemp & vbCrLf

    End Function

    ''' <summary>
    ''' Layout 100 takes quantity, weight and volume from the house bill's SvcOrderQuantity row,
    ''' keyed by lHBillID. Layout 200 takes them from the container detail row, keyed by
    ''' lConDetailID. Package type always comes from rs. If the lookup finds no row the result is a
    ''' bare CRLF; any other lType returns Nothing.
    ''' </summary>
    Private Function Get52NBCL(ByRef rs As ADODB.Recordset, ByRef lConDetailID As Integer, ByRef lType As Integer, ByRef lHBillID As Integer) As String
        Dim strTemp, strTempb As String
        Dim rs_temp, rs_tempb As ADODB.Recordset
        If lType = 100 Then

            rs_temp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderQuantity.* From SvcHBill,SvcOrderQuantity Where  SvcHBill.OrderQuantityID= SvcOrderQuantity.OrderQuantityID And SvcHBill.HBillID=" & lHBillID)

            If rs_temp.EOF = False Then
                strTemp = "52:1:"

                strTemp = strTemp & FormatNum(G_objService.SB_MyTrim(rs_temp.Fields("QuantityCount").Value), 0) & ":"
                strTemp = strTemp & ":"
                strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs.Fields("Package").Value), 35) & ":"
                strTemp = strTemp & FormatNum(G_objService.SB_MyTrim(rs_temp.Fields("WeightCount").Value), 1) & ":"
                strTemp = strTemp & FormatNum(G_objService.SB_MyTrim(rs_temp.Fields("VolumnCount").Value), 3) & "'"
            End If

            Get52NBCL = strTemp & vbCrLf
        ElseIf lType = 200 Then
            rs_temp = G_objService.DBConnection.Execute("Select SvcConBill.ConWt,SvcConDetail.ConQty as TotalQty,SvcConDetail.ConWt as TotalWt,SvcConDetail.ConVol as TotalVol,SvcConBill.ContainerTypeNo,SvcConBill.ContainerCode,SvcConBill.SealCode From SvcConBill,SvcConDetail Where SvcConDetail.ConBillID=SvcConBill.ConBillID and SvcConDetail.ConDetailID=" & lConDetailID)
            If rs_temp.EOF = False Then

                strTempb = "52:1:"

                strTempb = strTempb & FormatNum(G_objService.SB_MyTrim(rs_temp.Fields("TotalQty").Value), 0) & ":"

                strTempb = strTempb & ":"

                strTempb = strTempb & FormatField(G_objService.SB_MyTrim(rs.Fields("Package").Value), 35) & ":"

                strTempb = strTempb & FormatNum(G_objService.SB_MyTrim(rs_temp.Fields("TotalWt").Value), 1) & ":"
                strTempb = strTempb & FormatNum(G_objService.SB_MyTrim(rs_temp.Fields("TotalVol").Value), 3) & "'"

            End If

            Get52NBCL = strTempb & vbCrLf

        End If

    End Function

    ''' <summary>
    ''' Commas and periods become spaces, then non-blank text is cleaned by SanitizeText and cut to
    ''' 15 characters before FormatShipper1 lays it out with tag "54:" and 200. Example: "A.B,C"
    ''' becomes "A B C". strTemp starts as Nothing, which &amp; treats as "".
    ''' </summary>
    Private Function Get54(ByRef rs As ADODB.Recordset) As String
        Dim strTemp, strMark As String

        strMark = G_objService.SB_MyTrim((rs.Fields("Mark").Value))
        strMark = Replace(strMark, ",", " ")
        strMark = Replace(strMark, ".", " ")
        If strMark <> "" Then

            strMark = SanitizeText(strMark)

            strMark = Left(strMark, 15)

        End If


        strTemp = strTemp & G_objService.SB_MyTrim(FormatShipper1("54:", strMark, 200)) & "'"

        Get54 = strTemp & vbCrLf

    End Function

    ''' <summary>
    ''' Applies the same cleaning to the Mark read through the house bill. If the house bill, its
    ''' cargo-name row or its shipper row is missing, the function returns Nothing and no 54 line is
    ''' written.
    ''' </summary>
    Private Function Get54NBCL(ByRef rs As ADODB.Recordset, ByRef lHBIllid As Integer) As String
        Dim strTemp, strMark As String

        Dim rs_temp As ADODB.Recordset
        rs_temp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBIllid)

        If rs_temp.EOF = False Then
            strMark = (G_objService.SB_MyTrim(rs_temp.Fields("Mark").Value))
            strMark = Replace(strMark, ",", " ")
            strMark = Replace(strMark, ".", " ")

            If strMark <> "" Then

                strMark = SanitizeText(strMark)
                strMark = Left(strMark, 15)

            End If

            strTemp = strTemp & G_objService.SB_MyTrim(FormatShipper1("54:", strMark, 200)) & "'"

            Get54NBCL = strTemp & vbCrLf
        End If


    End Function


    ''' <summary>
    ''' Cargo name laid out by FormatShipper3 with tag "53:" and 200.
    ''' </summary>
    Private Function Get53(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String
        strTemp = strTemp & FormatShipper3("53:", G_objService.SB_MyTrim(rs.Fields("CargoName").Value), 200) & "'"
        Get53 = strTemp & vbCrLf

    End Function

    ''' <summary>
    ''' The test reads the house bill cargo row's Mark, but the value written is always a CargoName.
    ''' It is the house bill's CargoName when that Mark is non-blank; otherwise, or when no row is
    ''' found, it is the main record's CargoName.
    ''' </summary>
    Private Function Get53NBCL(ByRef rs As ADODB.Recordset, ByRef lHBillID As Integer) As String

        Dim strTemp As String
        Dim rs_temp As New ADODB.Recordset

        rs_temp = G_objService.DBConnection.Execute("Select SvcOrderCargoName.* From SvcHBill,SvcOrderCargoName Where SvcHBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID and SvcHBill.HBillID = " & lHBillID)

        If rs_temp.EOF = False Then
            If (G_objService.SB_MyTrim(rs_temp.Fields("Mark").Value)) = "" Then
                strTemp = strTemp & FormatShipper3("53:", G_objService.SB_MyTrim(rs.Fields("CargoName").Value), 200) & "'"
            Else
                strTemp = strTemp & FormatShipper3("53:", G_objService.SB_MyTrim(rs_temp.Fields("CargoName").Value), 200) & "'"
            End If
        Else
            strTemp = strTemp & FormatShipper3("53:", G_objService.SB_MyTrim(rs.Fields("CargoName").Value), 200) & "'"
        End If

        Get53NBCL = strTemp & vbCrLf

    End Function

    ''' <summary>
    ''' Container totals: code (12), quantity, the type's ConWeight from MTContainerType (empty when
    ''' the type is unknown), then total weight and volume. Values pass through SB_MyVal here rather
    ''' than SB_MyTrim as in Get52.
    ''' </summary>
    Private Function Get56(ByRef rs As ADODB.Recordset) As String
        Dim strTemp As String
        Dim rs_tmp As ADODB.Recordset
        strTemp = "56:"

        strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs.Fields("ContainerCode").Value), 12) & ":"

        strTemp = strTemp & FormatNum(G_objService.SB_MyVal(rs.Fields("TotalQty").Value), 0) & ":"
        ' As in the consignee lookup, the code is quote-doubled and followed by a space inside the
        ' literal.
        rs_tmp = G_objService.DBConnection.Execute("Select ConWeight From MTContainerType Where  (MTContainerType.ContainerTypeNo='" & Replace("" & rs.Fields("ContainerTypeNo").Value, "'", "''") & " ')")
        If rs_tmp.EOF = False Then
            strTemp = strTemp & FormatNum(G_objService.SB_MyVal(rs_tmp.Fields("ConWeight").Value), 1) & ":"
        Else
            strTemp = strTemp & ":"
        End If

        strTemp = strTemp & FormatNum(G_objService.SB_MyVal(rs.Fields("TotalWt").Value), 1) & ":"
        strTemp = strTemp & FormatNum(G_objService.SB_MyVal(rs.Fields("TotalVol").Value), 3) & "'"
        Get56 = strTemp & vbCrLf
    End Function

    ''' <summary>
    ''' Code, quantity, weight and volume come from the detail row for lConDetailID, but the
    ''' ConWeight lookup uses the container type from rs. With no detail row the result is a bare
    ''' CRLF.
    ''' </summary>
    Private Function Get56NBCL(ByRef rs As ADODB.Recordset, ByRef lConDetailID As Integer, ByRef lType As Integer) As String

        Dim strTemp As String
        Dim rs_tmp As ADODB.Recordset
        Dim rs_tmpb As ADODB.Recordset


        rs_tmp = G_objService.DBConnection.Execute("Select SvcConBill.ConWt,SvcConDetail.ConQty as TotalQty,SvcConDetail.ConWt as TotalWt,SvcConDetail.ConVol as TotalVol,SvcConBill.ContainerTypeNo,SvcConBill.ContainerCode,SvcConBill.SealCode  From SvcConBill,SvcConDetail Where SvcConDetail.ConBillID=SvcConBill.ConBillID and SvcConDetail.ConDetailID=" & lConDetailID)

        If rs_tmp.EOF = False Then

            strTemp = "56:"

            strTemp = strTemp & FormatField(G_objService.SB_MyTrim(rs_tmp.Fields("ContainerCode").Value), 12) & ":"

            strTemp = strTemp & FormatNum(G_objService.SB_MyVal(rs_tmp.Fields("TotalQty").Value), 0) & ":"
            rs_tmpb = G_objService.DBConnection.Execute("Select ConWeight From MTContainerType Where  (MTContainerType.ContainerTypeNo='" & Replace("" & rs.Fields("ContainerTypeNo").Value, "'", "''") & " ')")
            If rs_tmpb.EOF = False Then
                strTemp = strTemp & FormatNum(G_objService.SB_MyVal(rs_tmpb.Fields("ConWeight").Value), 1) & ":"
            Else
                strTemp = strTemp & ":"
            End If

            strTemp = strTemp & FormatNum(G_objService.SB_MyVal(rs_tmp.Fields("TotalWt").Value), 1) & ":"
            strTemp = strTemp & FormatNum(G_objService.SB_MyVal(rs_tmp.Fields("TotalVol").Value), 3) & "'"
        End If

        Get56NBCL = strTemp & vbCrLf

    End Function

    ''' <summary>
    ''' Replaces every printable ASCII character that is not a letter, digit or space (0x21–0x2F,
    ''' 0x3A–0x40, 0x5B–0x60, 0x7B–0x7E) with a space. It does the same for the fullwidth forms of
    ''' those characters (U+FF01–FF0F, FF1A–FF20, FF3B–FF40, FF5B–FF5E). Example: "AB#1/C" becomes
    ''' "AB 1 C".
    ''' </summary>
    Public Function SanitizeText(ByVal input As String) As String
        Dim chs As Char() = input.ToCharArray()

        Dim i As Integer = 0
        Do While i < chs.Length

            If chs(i) = " "c Then

            ElseIf (chs(i) > " "c And chs(i) < "0"c) Or (chs(i) > "9"c And chs(i) < "A"c) Or (chs(i) > "Z"c And chs(i) < "a"c) Or (chs(i) > "z"c And chs(i) < ChrW(&H7F)) Then
                chs(i) = " "c
            ElseIf (chs(i) > ChrW(&HFF00) And chs(i) < ChrW(&HFF10)) Or (chs(i) > ChrW(&HFF19) And chs(i) < ChrW(&HFF21)) Or (chs(i) > ChrW(&HFF3A) And chs(i) < ChrW(&HFF41)) Or (chs(i) > ChrW(&HFF5A) And chs(i) < ChrW(&HFF5F)) Then
                chs(i) = " "c
            End If
            ' The increment is what advances the loop; Min's result is discarded, so this acts as
            ' i += 1.
            System.Math.Min(System.Threading.Interlocked.Increment(i), i - 1)
        Loop

        Dim strOut As String
        strOut = G_objService.SB_MyTrim(chs)
        ' CRLF pairs, tabs and the ideographic space U+3000 are turned into spaces here because
        ' the character loop leaves them untouched. A lone CR or LF remains.
        strOut = Replace(strOut, vbCrLf, " ")

        strOut = Replace(strOut, Chr(9), " ")
        strOut = Replace(strOut, ChrW(12288), " ")

        ' Each pass turns a run of n spaces into ceil(n/2), because pairs are replaced left to
        ' right without overlapping. Example: 5 spaces become 3, then 2, then 1 after three
        ' passes. Twelve passes reduce any run of up to 4096 spaces to one.
        strOut = Replace(strOut, "  ", " ")
        strOut = Replace(strOut, "  ", " ")
        strOut = Replace(strOut, "  ", " ")
        strOut = Replace(strOut, "  ", " ")
        strOut = Replace(strOut, "  ", " ")
        strOut = Replace(strOut, "  ", " ")
        strOut = Replace(strOut, "  ", " ")
        strOut = Replace(strOut, "  ", " ")
        strOut = Replace(strOut, "  ", " ")
        strOut = Replace(strOut, "  ", " ")
        strOut = Replace(strOut, "  ", " ")
        strOut = Replace(strOut, "  ", " ")

        Return New String(strOut)

    End Function
End Module
