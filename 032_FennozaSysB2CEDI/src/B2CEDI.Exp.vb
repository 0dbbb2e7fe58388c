' B2CEDI: the export messages, the item checks and the WMS plan imports (the rest of the class is in B2CEDI.vb).
Partial Public Class B2CEDI

    ''' <summary>
    ''' URL of an outside host: the DB.Config key strKey when set (runs point it at this machine), else the fixed host.
    ''' </summary>
    Private Function SubHostURL(ByVal strKey As String, ByVal strDefault As String) As String
        Dim oXml As New Xml.XmlDocument
        Dim oNode As Xml.XmlNode
        Try
            ' Reads DB.Config from the application base folder on every call. The empty Catch
            ' turns a missing file or bad XML into the default.
            oXml.Load(IO.Path.Combine(System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString, "DB.Config"))
            oNode = oXml.SelectSingleNode("SystemConfig/" & strKey)
            ' The key is a child element of SystemConfig; a whitespace-only value counts as unset.
            If oNode IsNot Nothing AndAlso oNode.InnerText.Trim.Length > 0 Then Return oNode.InnerText.Trim
        Catch ex As Exception
        End Try
        Return strDefault
    End Function

    '导出B2C订单到快递系统：订单头和明细的JSON
    Private Function SubExpB2CExpExpress(ByVal lMyExpressID As Integer) As String
        Dim rs, rsItem As ADODB.Recordset
        Dim oJson As New Newtonsoft.Json.Linq.JObject
        Dim oItems As New Newtonsoft.Json.Linq.JArray
        Dim oItem As Newtonsoft.Json.Linq.JObject

        rs = G_objService.DB_ExecSelectSQL("Select * From B2CExpress Where ExpressID=" & lMyExpressID, False)
        ' A missing order gives "" with strErrorMsg set, and callers test for an empty length.
        If rs.EOF Then
            strErrorMsg = "没有此B2C订单！ExpressID=" & lMyExpressID
            Return ""
        End If
        oJson("orderID") = G_objService.SB_MyTrim(rs.Fields("B2CTraceCode").Value)
        oJson("orderNo") = G_objService.SB_MyTrim(rs.Fields("B2CExpressNo").Value)
        oJson("consigneeName") = G_objService.SB_MyTrim(rs.Fields("B2CToPsn").Value)
        oJson("consigneeAddress") = G_objService.SB_MyTrim(rs.Fields("B2CToAddr").Value)
        oJson("consigneeTel") = G_objService.SB_MyTrim(rs.Fields("B2CToPhone").Value)
        oJson("consigneeMobile") = G_objService.SB_MyTrim(rs.Fields("B2CToMobile").Value)
        oJson("consigneeZipCode") = G_objService.SB_MyTrim(rs.Fields("B2CToZIP").Value)
        oJson("shipperName") = G_objService.SB_MyTrim(rs.Fields("B2CFromPsn").Value)
        oJson("shipperAddress") = G_objService.SB_MyTrim(rs.Fields("B2CFromAddr").Value)
        oJson("shipperTel") = G_objService.SB_MyTrim(rs.Fields("B2CFromPhone").Value)
        oJson("remark") = G_objService.SB_MyTrim(rs.Fields("B2CNote").Value)

        ' Items are linked by ExpressID; an order without items still sends an empty
        ' orderDetailList array.
        rsItem = G_objService.DB_ExecSelectSQL("Select * From WMSOutPreItem Where ExpressID=" & lMyExpressID, False)
        Do While Not rsItem.EOF
            oItem = New Newtonsoft.Json.Linq.JObject
            oItem("gdsCode") = G_objService.SB_MyTrim(rsItem.Fields("OutPreItemCargoNo").Value)
            oItem("gdsCName") = G_objService.SB_MyTrim(rsItem.Fields("OutPreItemCargoName").Value)
            ' SB_MyVal makes qty a JSON number rather than text.
            oItem("qty") = G_objService.SB_MyVal(rsItem.Fields("OutPreItemQty").Value)
            oItems.Add(oItem)
            rsItem.MoveNext()
        Loop
        oJson("orderDetailList") = oItems
        ' Formatting.None gives compact JSON on a single line.
        Return oJson.ToString(Newtonsoft.Json.Formatting.None)
    End Function

    '导出B2C订单状态：订单号、状态、运单号，strLog返回成功时的日志说明
    Private Function SubEDI_B2CExpStatus(ByVal lMyExpressID As Integer, ByRef strLog As String) As String
        Dim rs As ADODB.Recordset
        Dim oXML As New Xml.XmlDocument
        Dim nodRoot, nodHead, nodList, nodItem As Xml.XmlNode

        rs = G_objService.DB_ExecSelectSQL("Select B2CTraceCode,B2CStatus,B2CBarCode,ExpressCorpNo From B2CExpress Where ExpressID=" & lMyExpressID, False)
        If rs.EOF Then
            strErrorMsg = "没有此B2C订单！ExpressID=" & lMyExpressID
            Return ""
        End If
        ' Builds message/head/businessType = ORDERSTATUS and
        ' message/body/orderStatusList/orderStatus; nodHead is reused to hold the body node.
        nodRoot = oXML.AppendChild(oXML.CreateElement("message"))
        nodHead = WriteXMLNodeAdd(oXML, nodRoot, "head", "")
        WriteXMLNodeAdd(oXML, nodHead, "businessType", "ORDERSTATUS")
        nodHead = WriteXMLNodeAdd(oXML, nodRoot, "body", "")
        nodList = WriteXMLNodeAdd(oXML, nodHead, "orderStatusList", "")
        nodItem = WriteXMLNodeAdd(oXML, nodList, "orderStatus", "")
        WriteXMLNodeAdd(oXML, nodItem, "orderID", G_objService.SB_MyTrim(rs.Fields("B2CTraceCode").Value))
        WriteXMLNodeAdd(oXML, nodItem, "status", G_objService.SB_MyTrim(rs.Fields("B2CStatus").Value))
        WriteXMLNodeAdd(oXML, nodItem, "mailNo", G_objService.SB_MyTrim(rs.Fields("B2CBarCode").Value))
        WriteXMLNodeAdd(oXML, nodItem, "carrierCode", G_objService.SB_MyTrim(rs.Fields("ExpressCorpNo").Value))
        ' statusDt is the time the message is built, not a time stored with the order.
        WriteXMLNodeAdd(oXML, nodItem, "statusDt", Format(Now, "yyyy-MM-dd HH:mm:ss"))
        ' strLog is set only when the order exists.
        strLog = "(ExpressID=" & lMyExpressID & ",Status=" & G_objService.SB_MyTrim(rs.Fields("B2CStatus").Value) & ")"
        Return oXML.OuterXml
    End Function

    '拣货状态：与出库状态同一报文，状态取订单当前状态
    Private Function SubEDI_B2CExpStatusPick(ByVal lMyExpressID As Integer) As Boolean
        ' A pick status sends the same message as an outbound status.
        Return SubEDI_B2CExpStatusOut(lMyExpressID)
    End Function

    'VIP订单导出到ERP：订单报文发往DB.Config的B2CERPURL
    Private Function SubEDI_B2CExpERP(ByVal lMyExpressID As Integer) As Boolean
        Dim strRet As String = ""
        ' The order message is built before the URL check, so a missing order reports its own
        ' error first.
        Dim strEDI As String = SubExpB2CExpExpress(lMyExpressID)
        Dim strURL As String = SubHostURL("B2CERPURL", "")
        If strEDI.Length = 0 Then Return False
        If strURL.Length = 0 Then
            strErrorMsg = "DB.Config没有设置B2CERPURL！"
            Return False
        End If
        ' SubHTTPPostData puts the reply in strRet. On failure the method returns without storing
        ' the reply in strEDIResult or writing a log entry.
        If SubHTTPPostData(G_objService, strURL, strEDI, strRet) = False Then Return False
        strEDIResult = strRet
        Call G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "导出B2C订单到ERP！" & strRet, lMyExpressID, -1, -1)
        Return True
    End Function

    'WMS收货回执：入库单的收货明细，报文发往DB.Config的B2CWMSURL
    Private Function SubEDI_WMSExpReceived(ByVal lMyInMainID As Integer) As Boolean
        Dim rs As ADODB.Recordset
        Dim oXML As New Xml.XmlDocument
        Dim nodRoot, nodBody, nodList, nodItem As Xml.XmlNode
        Dim strRet As String = ""
        Dim strURL As String = SubHostURL("B2CWMSURL", "")

        ' The URL is checked first, so nothing is queried or built when B2CWMSURL is unset.
        If strURL.Length = 0 Then
            strErrorMsg = "DB.Config没有设置B2CWMSURL！"
            Return False
        End If
        nodRoot = oXML.AppendChild(oXML.CreateElement("message"))
        ' The inner call creates head and returns it, and businessType is added under it.
        WriteXMLNodeAdd(oXML, WriteXMLNodeAdd(oXML, nodRoot, "head", ""), "businessType", "RECEIVED")
        nodBody = WriteXMLNodeAdd(oXML, nodRoot, "body", "")
        nodList = WriteXMLNodeAdd(oXML, nodBody, "stockInfoList", "")
        rs = G_objService.DB_ExecSelectSQL("Select InItemCargoNo,InItemQty From WMSInItem Where InMainID=" & lMyInMainID, False)
        Do While Not rs.EOF
            nodItem = WriteXMLNodeAdd(oXML, nodList, "stockDetail", "")
            ' Material numbers are sent as barcodes; a number without an MTMaterial row is sent
            ' unchanged.
            WriteXMLNodeAdd(oXML, nodItem, "gdsCode", CvtNoToBarCode(G_objService.SB_MyTrim(rs.Fields("InItemCargoNo").Value)))
            WriteXMLNodeAdd(oXML, nodItem, "recvQty", G_objService.SB_MyTrim(rs.Fields("InItemQty").Value))
            rs.MoveNext()
        Loop
        If SubHTTPPostData(G_objService, strURL, oXML.OuterXml, strRet) = False Then Return False
        strEDIResult = strRet
        Return True
    End Function

    Private Function CvtNoToBarCode(ByVal strMaterialNo As String) As String
        ' Single quotes are doubled for the SQL literal, and the first matching row supplies the
        ' barcode.
        Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select MaterialBarCode From MTMaterial Where MaterialNo='" & Replace(strMaterialNo, "'", "''") & "'", False)
        If rs.EOF Then Return strMaterialNo
        Return G_objService.SB_MyTrim(rs.Fields("MaterialBarCode").Value)
    End Function

    ''' <summary>
    ''' Every strItemName node under nodList must carry a gdsCode that is a known material barcode. strMarterialNoS
    ''' returns their material numbers, comma-separated, in node order; the first unknown one sets strErrorMsg.
    ''' </summary>
    Private Function SubCheckItemBarCodes(ByVal nodList As Xml.XmlNode, ByVal strItemName As String, ByRef strMarterialNoS As String) As Boolean
        Dim strBarCode, strNo As String
        strMarterialNoS = ""
        ' A missing list node fails. A list with no strItemName nodes returns True with an empty
        ' strMarterialNoS.
        If nodList Is Nothing Then
            strErrorMsg = "EDI格式错误！没有货物明细"
            Return False
        End If
        For Each nodItem As Xml.XmlNode In nodList.SelectNodes(strItemName)
            strBarCode = ReadXMLNodeValue(nodItem, "gdsCode")
            ' SubCvtCargoNo returns an empty string for a barcode with no material, and the check
            ' stops at the first such barcode.
            strNo = SubCvtCargoNo(strBarCode)
            If strNo.Length = 0 Then
                strErrorMsg = "没有对应的货物！条码：" & strBarCode
                Return False
            End If
            ' For example, two nodes with barcodes mapping to M1 and M2 give "M1,M2".
            strMarterialNoS = strMarterialNoS & IIf(strMarterialNoS.Length > 0, ",", "") & strNo
        Next
        Return True
    End Function

    '入库预报：stockInfo的orderNo为已有委托单号(OrderBillCode)，明细作为入库预报货物
    Private Function SubImpOBLIn(ByVal oRoot As Xml.XmlNode) As Boolean
        Return SubImpOBL(oRoot, True)
    End Function

    '出库预报：stockInfo的orderNo为已有委托单号(OrderBillCode)，明细作为出库预报货物
    Private Function SubImpOBLOut(ByVal oRoot As Xml.XmlNode) As Boolean
        Return SubImpOBL(oRoot, False)
    End Function

    Private Function SubImpOBL(ByVal oRoot As Xml.XmlNode, ByVal bIn As Boolean) As Boolean
        Dim strMarterialNoS As String = ""
        Dim strOrderNo As String = ReadXMLNodeValue(oRoot, "orderNo")
        Dim nodList As Xml.XmlNode = oRoot.SelectSingleNode("stockDetailList")
        Dim rs As ADODB.Recordset
        Dim lOBLID, i As Integer

        ' The order number is quote-escaped, and the first matching order is used.
        rs = G_objService.DB_ExecSelectSQL("Select OrderBillID From SvcOrderBill Where OrderBillCode='" & Replace(strOrderNo, "'", "''") & "'", False)
        If rs.EOF Then
            strErrorMsg = "没有此委托单！" & strOrderNo
            Call G_objService.Sys_WriteDebug("B2C EDI", strErrorMsg)
            Return False
        End If
        lOBLID = G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)
        ' Every barcode is checked before any item is imported, so one unknown barcode imports
        ' nothing.
        If SubCheckItemBarCodes(nodList, "stockDetail", strMarterialNoS) = False Then
            Call G_objService.Sys_WriteDebug("B2C EDI", strErrorMsg)
            Return False
        End If
        ' Starts at True and combines each item's result with And, not AndAlso. Every item is
        ' therefore still imported after a failure, but the total becomes False.
        SubImpOBL = True
        For Each nodItem As Xml.XmlNode In nodList.SelectNodes("stockDetail")
            ' i counts nodes from 1 in the same order that SubCheckItemBarCodes listed them, so
            ' node i takes the i-th entry of strMarterialNoS.
            i = i + 1
            If bIn Then
                SubImpOBL = SubImpExprInPreItem(nodItem, G_objService.SB_SeperateGetItem(strMarterialNoS, i, ","), lOBLID) And SubImpOBL
            Else
                SubImpOBL = SubImpExprOutPreItem(nodItem, G_objService.SB_SeperateGetItem(strMarterialNoS, i, ","), -1, lOBLID) And SubImpOBL
            End If
        Next
    End Function

    '状态报文签名：MD5(uid+报文+密钥)
    Private Function SubSysMD5BRARETIA(ByVal Sourcein As String) As String
        ' Passes the text unchanged to SubSysMD5Frank and returns its result.
        Return SubSysMD5Frank(Sourcein)
    End Function
End Class
