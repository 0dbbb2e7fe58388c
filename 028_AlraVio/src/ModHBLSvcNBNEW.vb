' Builds a line-based booking message for one house bill from the order tables, using ADODB
' queries on G_objService.DBConnection. GetHBillNBNEW reads one joined row for the bill and passes
' that recordset to each segment builder in a fixed order. Each builder returns one or more lines
' of colon-separated fields closed by an apostrophe and CRLF, and the caller joins them. Several
' builders run their own lookups keyed by the row's OrderBillID or HBillID. The functions ending
' in NBOLNEW write the same layouts but re-query the bill by a separately passed ID. Option Strict
' Off lets the late-bound field values be compared with numbers and joined to strings without
' explicit conversion.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.CommFun
Imports CalvoBex.BaseCls
Imports CalvoBex.PubConst
Imports CalvoBex.SysConst
Imports ObsaViaMain

Module ModHBLSvcNBNEW

    ''' <summary>
    ''' Returns the whole message for bill lID: the header lines when bShow10 is True, then the body
    ''' segments only when WholePartType is 1001 or 1. If the query finds no row, nothing is ever
    ''' assigned and the result stays Nothing. With any other WholePartType the result holds only
    ''' the header lines, or Nothing if bShow10 is False.
    ''' </summary>
    Public Function GetHBillNBNEW(ByVal lID As Long, ByVal bShow10 As Boolean) As String
        Dim rs As ADODB.Recordset


        Dim i As Long


        Dim sSQL, sTmpName As String

        rs = New ADODB.Recordset

        ' The ten tables are joined with plain equality tests, so the bill gives a row only when
        ' each of its nine foreign IDs finds a match; one missing link leaves the result empty.
        ' MBLCode is renamed EDIDRCode, the name Get14NEW reads.
        sSQL = "Select *,SvcOrderVslvoyage.*,SvcHBill.MBLCode As EDIDRCode,SvcHBill.HBillID,SvcOrderQuantity.package,SvcOrderBill.TransModeType,SvcOrderBill.WholePartType from SvcHBill,SvcOrderCargoName,SvcOrderShipper,SvcOrderQuantity,SvcOrderDisVslvoyage,SvcOrderCustomer,SvcOrderPort,SvcOrderDanger,SvcOrderVslvoyage,SvcOrderBill"
        sSQL = sSQL & " Where SvcHBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
        sSQL = sSQL & " And SvcHBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
        sSQL = sSQL & " And SvcHBill.OrderDangerID=SvcOrderDanger.OrderDangerID"
        sSQL = sSQL & " And SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
        sSQL = sSQL & " And SvcHBill.OrderVslvoyageID=SvcOrderVslvoyage.OrderVslvoyageID"
        sSQL = sSQL & " And SvcHBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID"
        sSQL = sSQL & " And SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
        sSQL = sSQL & " And SvcHBill.OrderPortID=SvcOrderPort.OrderPortID"
        sSQL = sSQL & " And SvcHBill.OrderBillID=SvcOrderBill.OrderBillID"
        sSQL = sSQL & " And (SvcHBill.HBillID=" & lID & ")"

        rs = G_objService.DBConnection.Execute(sSQL)

        ' Every builder below reads this single current row, and rs is closed only after the last
        ' builder has run.
        If Not rs.EOF Then
            If bShow10 Then
                ' The header order is fixed: segment 00 comes first, then whatever Get10 returns.
                GetHBillNBNEW = GetHBillNBNEW & Get00NBNEW(0, "IFTMBF", "BOOKING", rs)

                GetHBillNBNEW = GetHBillNBNEW & Get10(rs)

            End If

            ' Only these two values produce body segments. Get40NEW and Get48NEW later write L for
            ' 1001 and F otherwise, so inside this branch F means WholePartType 1.
            If rs.Fields("WholePartType").Value = 1001 Or rs.Fields("WholePartType").Value = 1 Then
                GetHBillNBNEW = GetHBillNBNEW & Get12NEW(rs) 'Transport Information Requirement


                GetHBillNBNEW = GetHBillNBNEW & Get14NEW(rs) 'Multimodal transport information Unrequired


                GetHBillNBNEW = GetHBillNBNEW & Get20NEW(rs) 'Exporting company Required ok


                GetHBillNBNEW = GetHBillNBNEW & Get21NEW(rs) 'Importing company  Required ok


                GetHBillNBNEW = GetHBillNBNEW & Get22NEW(rs) 'Notifier Required ok


                GetHBillNBNEW = GetHBillNBNEW & Get40NEW(rs) 'Cargo Information Required


                GetHBillNBNEW = GetHBillNBNEW & Get41NEW(rs) 'Cargo Information Required ok


                GetHBillNBNEW = GetHBillNBNEW & Get44NEW(rs) 'Shiping Mark Unrequired


                GetHBillNBNEW = GetHBillNBNEW & Get47NEW(rs) 'Freight Name Required




                GetHBillNBNEW = GetHBillNBNEW & Get48NEW(rs) 'Cargo information in detailed Unrequired


                GetHBillNBNEW = GetHBillNBNEW & Get60NEW(rs) ' Required


                GetHBillNBNEW = GetHBillNBNEW & Get71NEW(rs) 'Transport Fee Required


            End If


        End If
        rs.Close()

    End Function

	  ''' <summary>
	  ''' Builds the 00 header line, taking the sender organisation code from MTObject through the
	  ''' bill's agent number. With an org code present, the line reads 00:IFTMBF:BOOKING:9:SHTDNB:,
	  ''' then the code as FormatField$ returns it for width 35, a colon, the twelve-digit time from
	  ''' yyyyMMddHHmm, and finally :::2.0' before CRLF.
	  ''' </summary>
	  Public Function Get00NBNEW(ByVal lType As Integer, ByVal strType As String, ByVal strTypeDes As String, ByVal rs As ADODB.Recordset) As String

        Dim rsTemp As ADODB.Recordset
        Dim sSQL As String

        '报文标识符
        Get00NBNEW = "00:" & strType & ":" & strTypeDes
        Get00NBNEW = Get00NBNEW & ":9:"

        '发送方标识符
        Get00NBNEW = Get00NBNEW & "SHTDNB"

        Get00NBNEW = Get00NBNEW & ":"

        ' *= is the SQL Server outer join, so the SvcOrderBill row comes back even when no
        ' MTObject matches the agent number. If the query returns no row at all, neither the
        ' sender code nor the time is written, and the line goes straight on to the reserved
        ' fields.
        sSQL = "Select MTObject.orgcode From MTObject,SvcOrderBill Where SvcOrderBill.OrderAgentNo*=MTObject.ObjectNo " & " And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")"
        rsTemp = G_objService.DBConnection.Execute(sSQL)

        If Not rsTemp.EOF Then
            ' A blank org code is replaced by the fixed code PENNBO, and the time is still written
            ' after it.
            If G_objService.SB_MyTrim(rsTemp.Fields("orgcode").Value) <> "" Then
                Get00NBNEW = Get00NBNEW & FormatField$(G_objService.SB_MyTrim(rsTemp.Fields("orgcode").Value), 35)

                Get00NBNEW = Get00NBNEW & ":"

                Get00NBNEW = Get00NBNEW & Format(Now, "yyyyMMddHHmm")

                Get00NBNEW = Get00NBNEW & ":"
            Else
                Get00NBNEW = Get00NBNEW & "PENNBO" ''Testing Data of ningbo
                Get00NBNEW = Get00NBNEW & ":"

                Get00NBNEW = Get00NBNEW & Format(Now, "yyyyMMddHHmm")
                Get00NBNEW = Get00NBNEW & ":"
            End If
        End If
        rsTemp.Close()


        '此位置是预留给校验码
        Get00NBNEW = Get00NBNEW & ":"

        '报文标准的版本号
        Get00NBNEW = Get00NBNEW & ":"

        '报文标准的版本号"
        Get00NBNEW = Get00NBNEW & "2.0" & "'"


        Get00NBNEW = Get00NBNEW & vbCrLf

    End Function

    ''' <summary>
    ''' Writes the port segment. The loading port is fixed as CNNGB and NINGBO. The discharge port
    ''' code and name come from MTPort through the bill's discharge voyage record. The delivery port
    ''' name follows, written twice and split by ::. If either lookup returns no row, its fields are
    ''' left out, but the closing apostrophe is still written.
    ''' </summary>
    Private Function Get12NEW(ByVal rs As ADODB.Recordset) As String
        '12  装货港，卸货港



        Dim rsTemp As ADODB.Recordset
        Dim sSQL As String

        Get12NEW = "12:CNNGB:NINGBO:"


        sSQL = "Select MTPort.PortNo,MTPort.PortNameC From MTPort,SvcOrderDisVslvoyage,SvcOrderBill Where SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID and SvcOrderDisVslvoyage.DischargePortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")"
        rsTemp = G_objService.DBConnection.Execute(sSQL)

        If Not rsTemp.EOF Then
            Get12NEW = Get12NEW & FormatField$(G_objService.SB_MyTrim(rsTemp.Fields("PortNo").Value), 35)
            Get12NEW = Get12NEW & ":"

            Get12NEW = Get12NEW & FormatField$(G_objService.SB_MyTrim(rsTemp.Fields("PortNameC").Value), 35)
            Get12NEW = Get12NEW & "::"
        End If
        rsTemp.Close()

        ' The delivery port name is passed with width 70, unlike the width of 35 used for the
        ' discharge port fields.
        sSQL = "Select MTPort.PortNameC From MTPort,SvcOrderPort,SvcOrderBill Where  SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID and SvcOrderPort.DeliveryPortNo *= MTPort.PortNo And (SvcOrderBill.OrderBillID=" & rs.Fields("OrderBillID").Value & ")"
        rsTemp = G_objService.DBConnection.Execute(sSQL)

        If Not rsTemp.EOF Then
            Get12NEW = Get12NEW & FormatField$(G_objService.SB_MyTrim(rsTemp.Fields("PortNameC").Value), 70)

            Get12NEW = Get12NEW & "::"
            '货物目的地（地址）

            Get12NEW = Get12NEW & FormatField$(G_objService.SB_MyTrim(rsTemp.Fields("PortNameC").Value), 70)

        End If
        rsTemp.Close()


        Get12NEW = Get12NEW & "'"
        Get12NEW = Get12NEW & vbCrLf
    End Function

    ''' <summary>
    ''' Field layout: 14, three empty fields, the bill's MBLCode (read as EDIDRCode) at width 20,
    ''' three more empty fields, then the transport mode text. That text comes from converting
    ''' TransModeType through BaseConst_TransModeType, at width 9. The payment code and nine empty
    ''' fields close the line.
    ''' </summary>
    Private Function Get14NEW(ByVal rs As ADODB.Recordset) As String
        '多式联运信息
        '（多式联运信息无需填写，多式联运信息(14),单证号码(14-2),运输方式(14-3),付费方式代码,此处的付费方式和60的付费方式相关)

        Get14NEW = "14::::"

        Get14NEW = Get14NEW & FormatField$(G_objService.SB_MyTrim(rs.Fields("EDIDRCode").Value), 20)
        Get14NEW = Get14NEW & ":"


        Get14NEW = Get14NEW & ":::"
        Get14NEW = Get14NEW & FormatField$(G_objService.CO_ConvertToString(BaseConst_TransModeType, rs.Fields("TransModeType").Value), 9)

        ' A value of 1 gives C, and any other value gives P. Get60NEW uses the same test, so the
        ' two segments always agree. For example, MstPayModeType 2 ends this line with
        ' :P:::::::::'.
        If G_objService.SB_MyVal(rs.Fields("MstPayModeType").Value) = 1 Then
            Get14NEW = Get14NEW & ":C:::::::::'"
        Else
            Get14NEW = Get14NEW & ":P:::::::::'"
        End If
        Get14NEW = Get14NEW & vbCrLf
    End Function

    ''' <summary>
    ''' Reads bill lHBillID only to check that a row exists; every value written still comes from
    ''' rs. So rs must carry MBLCode, TransModeType and MstPayModeType. With no row the function
    ''' returns Nothing.
    ''' </summary>
    Private Function Get14NBOLNEW(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String
        '多式联运信息
        Dim rsTemp As ADODB.Recordset
        Dim sTemp As String

        rsTemp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not rsTemp.EOF Then
            sTemp = "14::::"

            sTemp = sTemp & FormatField$(G_objService.SB_MyTrim(rs.Fields("MBLCode").Value), 20)
            sTemp = sTemp & ":"

            sTemp = sTemp & ":::"

            sTemp = sTemp & FormatField$(G_objService.CO_ConvertToString(BaseConst_TransModeType, rs.Fields("TransModeType").Value), 9)

            If G_objService.SB_MyVal(rs.Fields("MstPayModeType").Value) = 1 Then
                sTemp = sTemp & ":C:::::::::'"
            Else
                sTemp = sTemp & ":P:::::::::'"
            End If
            Get14NBOLNEW = sTemp

            Get14NBOLNEW = Get14NBOLNEW & vbCrLf
        End If
    End Function

    ''' <summary>
    ''' The shipper text from the main row is passed to FormatShipper1 with the prefix 20:: and 200
    ''' as its last argument, and the apostrophe closes the segment.
    ''' </summary>
    Private Function Get20NEW(ByVal rs As ADODB.Recordset) As String
        '发货人(参看deposition)


        Get20NEW = FormatShipper1("20::", G_objService.SB_MyTrim(rs.Fields("SHIPPER").Value), 200) & "'"
        Get20NEW = Get20NEW & vbCrLf
    End Function

    ''' <summary>
    ''' sTemp starts as Nothing, so the concatenation begins from an empty string. Without a
    ''' matching bill row the function returns Nothing.
    ''' </summary>
    Private Function Get20NBOLNEW(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String
        '发货人(参看deposition)
        Dim rsTemp As ADODB.Recordset
        Dim sTemp As String
        rsTemp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not rsTemp.EOF Then
            sTemp = sTemp & FormatShipper1("20::", G_objService.SB_MyTrim(rsTemp.Fields("SHIPPER").Value), 200) & "'"
            Get20NBOLNEW = sTemp
            Get20NBOLNEW = Get20NBOLNEW & vbCrLf
        End If
    End Function

    ''' <summary>
    ''' Same layout as Get20NEW, with the consignee text and the prefix 21::.
    ''' </summary>
    Private Function Get21NEW(ByVal rs As ADODB.Recordset) As String
        '收货人（参看deposition）

        Get21NEW = FormatShipper1("21::", G_objService.SB_MyTrim(rs.Fields("Consignee").Value), 200) & "'"
        Get21NEW = Get21NEW & vbCrLf
    End Function

    Private Function Get21NBOLNEW(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String
        '收货人（参看deposition）
        Dim rsTemp As ADODB.Recordset
        Dim sTemp As String

        rsTemp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not rsTemp.EOF Then
            sTemp = sTemp & FormatShipper1("21::", G_objService.SB_MyTrim(rsTemp.Fields("Consignee").Value), 200) & "'"
            Get21NBOLNEW = sTemp
            Get21NBOLNEW = Get21NBOLNEW & vbCrLf
        End If
    End Function

    ''' <summary>
    ''' The prefix 22:0:: carries an extra 0 field that the 20 and 21 prefixes do not have.
    ''' </summary>
    Private Function Get22NEW(ByVal rs As ADODB.Recordset) As String
        '通知人信息（参看deposition）

        Get22NEW = FormatShipper1("22:0::", G_objService.SB_MyTrim(rs.Fields("Notifier").Value), 200) & "'"
        Get22NEW = Get22NEW & vbCrLf
    End Function

    Private Function Get22NBOLNEW(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String
        Dim rsTemp As ADODB.Recordset
        Dim sTemp As String
        rsTemp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not rsTemp.EOF Then


            sTemp = sTemp & FormatShipper1("22:0::", G_objService.SB_MyTrim(rsTemp.Fields("Notifier").Value), 200) & "'"
            Get22NBOLNEW = sTemp
            Get22NBOLNEW = Get22NBOLNEW & vbCrLf
        End If
    End Function

    ''' <summary>
    ''' Writes one 40 line for each distinct container StandarCode among the bill's containers, with
    ''' how many containers share it. The ORDER BY puts equal codes next to each other, so each code
    ''' forms one run. Without that sort, a code could appear on several lines with split counts.
    ''' </summary>
    Private Function Get40NEW(ByVal rs As ADODB.Recordset) As String
        '货物及其包装信息，集装箱及其封条信息

        Dim iCount, iOrderSNo As Integer
        Dim rsTemp As ADODB.Recordset
        Dim sTemp, sContainer As String
        iOrderSNo = 1


        ' The value google marks that no code has been read yet. The first row replaces it, so its
        ' comparison matches and its count becomes 1.
        sContainer = "google"
        iCount = 0

        ' Containers are reached through SvcConDetail for this HBillID. The outer join keeps
        ' containers whose ContainerTypeNo has no MTContainerType match.
        rsTemp = G_objService.DBConnection.Execute("Select StandarCode From SvcConBill,SvcConDetail,MTContainerType Where  SvcConBill.ConBillID=SvcConDetail.ConBillID and SvcConBill.ContainerTypeNo *= MTContainerType.ContainerTypeNo And (SvcConDetail.HBillID=" & G_objService.SB_MyVal(rs.Fields("HBillID").Value) & ") order by StandarCode")
        Do While Not rsTemp.EOF
            If sContainer = "google" Then sContainer = G_objService.SB_MyTrim(rsTemp.Fields("StandarCode").Value)
            ' When the code changes, the finished run is written with its count, and a new run
            ' starts at 1 for the current row.
            If sContainer <> G_objService.SB_MyTrim(rsTemp.Fields("StandarCode").Value) Then
                sTemp = sTemp & "40:a:"
                sTemp = sTemp & FormatField$(sContainer, 35)
                sTemp = sTemp & ":"
                sTemp = sTemp & FormatField$(iCount, 6)
                sTemp = sTemp & ":"
                If rs.Fields("WholePartType").Value = 1001 Then
                    sTemp = sTemp & "L'"
                Else
                    sTemp = sTemp & "F'"
                End If
                sTemp = sTemp & vbCrLf
                iOrderSNo = iOrderSNo + 1
                sContainer = G_objService.SB_MyTrim(rsTemp.Fields("StandarCode").Value)
                iCount = 1
            Else

                sContainer = G_objService.SB_MyTrim(rsTemp.Fields("StandarCode").Value)
                iCount = iCount + 1
            End If

            rsTemp.MoveNext()
        Loop
        rsTemp.Close()
        ' The loop writes a group only when the code changes, so the last group is always written
        ' here. For example, the codes 20GP, 20GP, 40HQ give a 20GP line with count 2 and then a
        ' 40HQ line with count 1. With no rows, no 40 line is written.
        If iCount > 0 Then
        sTemp = sTemp & "40:a:"

        sTemp = sTemp & FormatField$(sContainer, 35)
        sTemp = sTemp & ":"
        sTemp = sTemp & FormatField$(iCount, 6)
        sTemp = sTemp & ":"
        If rs.Fields("WholePartType").Value = 1001 Then
            sTemp = sTemp & "L'"
        Else
            sTemp = sTemp & "F'"
        End If
        sTemp = sTemp & vbCrLf
        End If
        Get40NEW = sTemp
    End Function

    ''' <summary>
    ''' Field layout: 41:1, two empty fields, the quantity from FormatNum with 0, one empty field,
    ''' the package text at width 35, the weight from FormatNum with 1, and the volume from
    ''' FormatNum with 3.
    ''' </summary>
    Private Function Get41NEW(ByVal rs As ADODB.Recordset) As String
        '货物及其包装信息

        Get41NEW = "41:1:::"
        Get41NEW = Get41NEW & FormatNum(G_objService.SB_MyTrim(rs.Fields("QuantityCount").Value), 0)
        Get41NEW = Get41NEW & ":"

        Get41NEW = Get41NEW & ":"

        Get41NEW = Get41NEW & FormatField$(G_objService.SB_MyTrim(rs.Fields("Package").Value), 35)
        Get41NEW = Get41NEW & ":"

        Get41NEW = Get41NEW & FormatNum(G_objService.SB_MyTrim(rs.Fields("WeightCount").Value), 1)

        Get41NEW = Get41NEW & ":"

        ' The four tests compare FormatNum(volume, 2) against 10, 100 and 1000. Their ranges do
        ' not overlap, together they cover every value, and each appends the same text, so exactly
        ' one volume field is written. For example, 12.5 fails the first test, passes the second,
        ' and fails the last two.
        If FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) < 10 Then Get41NEW = Get41NEW & FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 3) & "'"
        If FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) < 100 And FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) >= 10 Then Get41NEW = Get41NEW & FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 3) & "'"
        If FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) < 1000 And FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) >= 100 Then Get41NEW = Get41NEW & FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 3) & "'"
        If FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 2) >= 1000 Then Get41NEW = Get41NEW & FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 3) & "'"

        Get41NEW = Get41NEW & vbCrLf

    End Function

    ''' <summary>
    ''' Quantity, weight and volume come from the SvcOrderQuantity row of lHBillid, while the
    ''' package text still comes from rs. With no row the function returns Nothing.
    ''' </summary>
    Private Function Get41NBOLNEW(ByVal rs As ADODB.Recordset, ByVal lHBillid As Integer) As String
        '货物及其包装信息
        Dim rsTemp As ADODB.Recordset
        Dim sTemp As String

        rsTemp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderQuantity.* From SvcHBill,SvcOrderQuantity Where  SvcHBill.OrderQuantityID= SvcOrderQuantity.OrderQuantityID And SvcHBill.HBillID=" & lHBillid)
        If Not rsTemp.EOF Then
            sTemp = "41:1:::"

            sTemp = sTemp & FormatNum(G_objService.SB_MyTrim(rsTemp.Fields("QuantityCount").Value), 0)

            sTemp = sTemp & ":"

            sTemp = sTemp & ":"

            sTemp = sTemp & FormatField$(G_objService.SB_MyTrim(rs.Fields("Package").Value), 35)
            sTemp = sTemp & ":"

            sTemp = sTemp & FormatNum(G_objService.SB_MyTrim(rsTemp.Fields("WeightCount").Value), 1)

            sTemp = sTemp & ":"

            If FormatNum(G_objService.SB_MyTrim(rsTemp.Fields("VolumnCount").Value), 2) < 10 Then sTemp = sTemp & FormatNum(G_objService.SB_MyTrim(rsTemp.Fields("VolumnCount").Value), 3) & "'"
            If FormatNum(G_objService.SB_MyTrim(rsTemp.Fields("VolumnCount").Value), 2) < 100 And FormatNum(G_objService.SB_MyTrim(rsTemp.Fields("VolumnCount").Value), 2) >= 10 Then sTemp = sTemp & FormatNum(G_objService.SB_MyTrim(rsTemp.Fields("VolumnCount").Value), 3) & "'"
            If FormatNum(G_objService.SB_MyTrim(rsTemp.Fields("VolumnCount").Value), 2) < 1000 And FormatNum(G_objService.SB_MyTrim(rsTemp.Fields("VolumnCount").Value), 2) >= 100 Then sTemp = sTemp & FormatNum(G_objService.SB_MyTrim(rsTemp.Fields("VolumnCount").Value), 3) & "'"
            If FormatNum(G_objService.SB_MyTrim(rsTemp.Fields("VolumnCount").Value), 2) >= 1000 Then sTemp = sTemp & FormatNum(G_objService.SB_MyTrim(rsTemp.Fields("VolumnCount").Value), 3) & "'"
            Get41NBOLNEW = sTemp
            Get41NBOLNEW = Get41NBOLNEW & vbCrLf
        End If
    End Function

    ''' <summary>
    ''' The marks prefix 44: has a single colon, unlike the party segments.
    ''' </summary>
    Private Function Get44NEW(ByVal rs As ADODB.Recordset) As String
        '唛头信息
        Get44NEW = FormatShipper1("44:", G_objService.SB_MyTrim(rs.Fields("Mark").Value), 200) & "'"
        Get44NEW = Get44NEW & vbCrLf
    End Function

    Private Function Get44NBOLNEW(ByVal rs As ADODB.Recordset, ByVal lHBillid As Integer) As String
        '唛头信息
        Dim rsTemp As ADODB.Recordset
        Dim sTemp As String

        rsTemp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillid)
        If Not rsTemp.EOF Then
            sTemp = sTemp & FormatShipper1("44:", G_objService.SB_MyTrim(rsTemp.Fields("Mark").Value), 200) & "'"

            Get44NBOLNEW = sTemp

            Get44NBOLNEW = Get44NBOLNEW & vbCrLf
        End If
    End Function


    ''' <summary>
    ''' The cargo name goes through FormatShipper3 rather than the FormatShipper1 used by the party
    ''' and marks segments.
    ''' </summary>
    Private Function Get47NEW(ByVal rs As ADODB.Recordset) As String
        Get47NEW = FormatShipper3("47:", G_objService.SB_MyTrim(rs.Fields("CargoName").Value), 200) & "'"
        Get47NEW = Get47NEW & vbCrLf
    End Function

    Private Function Get47NBOLNEW(ByVal rs As ADODB.Recordset, ByVal lHBillID As Integer) As String
        Dim rsTemp As ADODB.Recordset
        Dim sTemp As String
        rsTemp = G_objService.DBConnection.Execute("Select SvcHBill.*,SvcOrderCargoName.*,SvcOrderShipper.* From SvcHBill,SvcOrderCargoName,SvcOrderShipper Where  SvcHBill.OrderCargoNameID= SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderShipperID= SvcOrderShipper.OrderShipperID And SvcHBill.HBillID=" & lHBillID)
        If Not rsTemp.EOF Then
            sTemp = sTemp & FormatShipper3("47:", G_objService.SB_MyTrim(rsTemp.Fields("CargoName").Value), 200) & "'"
            Get47NBOLNEW = sTemp
            Get47NBOLNEW = Get47NBOLNEW & vbCrLf
        End If
    End Function


    ''' <summary>
    ''' Writes one 48 line for each SvcConBill row whose own HBillID is this bill, unlike Get40NEW,
    ''' which reaches containers through SvcConDetail. The fields are: container code, seal,
    ''' SvcConBill.ContainerTypeNo, L or F, TotalQty as a number, PackageNo from the main row,
    ''' TotalWt and ConWt. Two empty fields and a fixed 2 follow. The values are written without
    ''' FormatField$. With no containers the function returns Nothing.
    ''' </summary>
    Private Function Get48NEW(ByRef rs As ADODB.Recordset) As String
        '货物信息

        Dim rsTemp As ADODB.Recordset
        rsTemp = G_objService.DBConnection.Execute("Select MTContainerType.ContainerTypeNo As MTContainerTypeNo,MTContainerType.StandarCode,SvcConBill.ConWt,SvcConBill.TotalQty,SvcConBill.TotalWt,SvcConBill.TotalVol,SvcConBill.ContainerTypeNo,SvcConBill.ContainerCode,SvcConBill.SealCode From SvcConBill,MTContainerType Where SvcConBill.ContainerTypeNo *= MTContainerType.ContainerTypeNo and SvcConBill.HBillID=" & rs.Fields("HBillID").Value)
        Do While Not rsTemp.EOF
            Get48NEW = Get48NEW & "48:"


            Get48NEW = Get48NEW & G_objService.SB_MyTrim(rsTemp.Fields("ContainerCode").Value) & ":"

            Get48NEW = Get48NEW & G_objService.SB_MyTrim(rsTemp.Fields("SealCode").Value) & ":"

            Get48NEW = Get48NEW & G_objService.SB_MyTrim(rsTemp.Fields("ContainerTypeNo").Value) & ":"

            If rs.Fields("WholePartType").Value = 1001 Then
                Get48NEW = Get48NEW & "L:"
            Else
                Get48NEW = Get48NEW & "F:"
            End If


            Get48NEW = Get48NEW & G_objService.SB_MyVal(rsTemp.Fields("TotalQty").Value) & ":"

            Get48NEW = Get48NEW & G_objService.SB_MyTrim(rs.Fields("PackageNo").Value) & ":"


            Get48NEW = Get48NEW & G_objService.SB_MyTrim(rsTemp.Fields("TotalWt").Value) & ":"
            Get48NEW = Get48NEW & G_objService.SB_MyTrim(rsTemp.Fields("ConWt").Value) & ":::2'"


            Get48NEW = Get48NEW & vbCrLf
            rsTemp.MoveNext()
        Loop
        rsTemp.Close()
    End Function

    ''' <summary>
    ''' The result is either 60:C:FREIGHT COLLECT' or 60:P:FREIGHT PREPAID', using the same
    ''' MstPayModeType test as the 14 segment.
    ''' </summary>
    Private Function Get60NEW(ByVal rs As ADODB.Recordset) As String
        '运费 

        Get60NEW = "60"
        If G_objService.SB_MyVal(rs.Fields("MstPayModeType").Value) = 1 Then
            Get60NEW = Get60NEW & ":C:FREIGHT COLLECT'"
        Else
            Get60NEW = Get60NEW & ":P:FREIGHT PREPAID'"
        End If
        Get60NEW = Get60NEW & vbCrLf
    End Function

    ''' <summary>
    ''' The signing place is fixed as CNNGB and NINGBO. The date is today as eight digits from
    ''' yyyyMMdd, placed between the 2 and 3 qualifiers.
    ''' </summary>
    Private Function Get71NEW(ByVal rs As ADODB.Recordset) As String
        '签单地点和时间


        Get71NEW = "71:2:CNNGB:"

        Get71NEW = Get71NEW & Format(Now, "yyyyMMdd")

        Get71NEW = Get71NEW & ":"

        Get71NEW = Get71NEW & "3:NINGBO:'"

        Get71NEW = Get71NEW & vbCrLf
    End Function

End Module
