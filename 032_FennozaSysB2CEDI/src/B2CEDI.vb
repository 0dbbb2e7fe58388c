' Exchanges EDI messages for B2C express orders and warehouse stock plans with outside systems.
' Imports parse an XML message into order headers and item lines saved through the AWB2C and
' AWWMSMain objects. Exports post stored orders or order status to HTTP services and write the
' reply back onto the B2CExpress row. SetService must succeed first, because every path uses
' G_objService for database access, logging and value conversion. EDIImportData and EDIExportData
' choose the handler by method name, and each call leaves its reply XML in strEDIResult and any
' failure text in strErrorMsg.
Imports System.Xml
Imports System.Text

Imports CalvoBex.SysServer
Imports Newtonsoft.Json.Linq
Imports CalvoBex
Imports System.IO
Imports System.Net

Partial Public Class B2CEDI
    Inherits CalvoBex.SysBaseCargo
    Public strEDIResult As String = "" '交换的EDI数据
    ''' <summary>
    ''' Failure text for ErrorMessage. Failure paths set it and unknown method names clear it, but a
    ''' successful handler does not reset it, so text from an earlier call can remain.
    ''' </summary>
    Public strErrorMsg As String = ""
    ''' <summary>
    ''' Binds the database service only when DB_IsConnect is True. On False it only logs and returns
    ''' False, leaving G_objService as it was, so callers must check the result before importing or
    ''' exporting.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            ' Paths are set only after the service is accepted, so a failed SetService leaves them
            ' unset.
            InitPath()
            Return True
        Else
            Call objSvc.Sys_WriteDebug("EDIXJ", "SetService Error!")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Read-only view of strErrorMsg for callers after an import or export returns False.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Points both strPathBase and strPathBack at the application's base directory, so the two
    ''' paths are the same folder.
    ''' </summary>
    Private Sub InitPath()

        strPathBase = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString
        strPathBack = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString

    End Sub

    ''' <summary>
    ''' The XML reply from the last import, or the single error result written by SubMakeResult.
    ''' </summary>
    ReadOnly Property EDIResult() As String
        Get
            EDIResult = strEDIResult
        End Get
    End Property

    ''' <summary>
    ''' Dispatches an incoming message by method name and returns the handler's result. Any
    ''' exception from a handler is turned into a full error reply in strEDIResult and a False
    ''' return.
    ''' </summary>
    Public Function EDIImportData(ByVal strMethod As String, ByVal strEDI As String) As Boolean

        Try
            Select Case strMethod
                Case "B2C.OrderNew"
                    Return SubEDI_B2CImpExpress(strEDI)
                ' These names, and the WMS get names below, have empty branches. Control leaves
                ' the Select without a Return, so the function returns False and leaves
                ' strErrorMsg and strEDIResult as they were.
                Case "B2C.OrderGet"
                Case "B2C.OrderStatusGet"
                Case "B2C.OrderStatusNew"
                Case "WMS.OrderInNew"
                    Return SubEDI_WMSOBLIn(strEDI)
                Case "WMS.OrderOutNew"
                    Return SubEDI_WMSOBLOut(strEDI)
                Case "WMS.RecvGet"
                Case "WMS.ReleaseGet"
                Case Else
                    ' An unknown method name clears the error text, so ErrorMessage reads empty
                    ' rather than showing an earlier failure.
                    strErrorMsg = ""
                    Return False
            End Select

        Catch ex As Exception
            strErrorMsg = "EDI操作导入数据错误！" & ex.Message
            Call SubMakeResult(False, strErrorMsg, 0, Nothing)
            Return False
        End Try

    End Function
   
    ''' <summary>
    ''' Dispatches an export of one stored record, identified by lMyKeyID, to the matching sender.
    ''' "WMS.Released" has an empty branch and returns False without setting any message.
    ''' </summary>
    Public Function EDIExportData(ByVal strMethod As String, ByVal lMyKeyID As Integer) As Boolean
        
        Try
            Select Case strMethod
                Case "B2C.Order"
                    Return SubEDI_B2CExpExpress(lMyKeyID)
                Case "B2C.OrderVip"
                    Return SubEDI_B2CExpERP(lMyKeyID)
                Case "B2C.StatusPick"
                    Return SubEDI_B2CExpStatusPick(lMyKeyID)
                Case "B2C.StatusOut"
                    Return SubEDI_B2CExpStatusOut(lMyKeyID)
                Case "WMS.Received"
                    Return SubEDI_WMSExpReceived(lMyKeyID)
                Case "WMS.Released"
                Case Else
                    strErrorMsg = ""
                    Return False
            End Select

        Catch ex As Exception
            strErrorMsg = "EDI操作导入数据错误！" & ex.Message
            Call SubMakeResult(False, strErrorMsg, 0, Nothing)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Imports an order message shaped as message/head plus message/body/ordeInforList/orderInfo.
    ''' Each orderInfo is handled on its own by SubImpExpress and appends one result fragment. Once
    ''' the list element is found, the function returns True even if single orders were rejected,
    ''' because per-order success travels in the reply.
    ''' </summary>
    Private Function SubEDI_B2CImpExpress(ByVal strEDI As String) As Boolean

        Dim objXmlDoc As New XmlDocument
        Dim i As Integer

        Dim nodRoot, nodHead, nodListRoot As XmlNode
        Dim nodItemRoot As Xml.XmlNodeList

        Try

            Call objXmlDoc.LoadXml(strEDI)

            ' A bare name in SelectSingleNode is matched against the document's children, so the
            ' root element must be named exactly "message". XPath names are case-sensitive.
            nodRoot = objXmlDoc.SelectSingleNode("message")
            If nodRoot IsNot Nothing Then
                nodHead = nodRoot.SelectSingleNode("head")
                If nodHead IsNot Nothing Then
                    Dim strMsgType As String = ReadXMLNodeValue(nodHead, "msgType")
                End If
            Else
                strErrorMsg = "EDI格式错误！在message位置"
                Call SubMakeResult(False, strErrorMsg, 0, Nothing)
                Return False
            End If

            ' The head element is optional and is only read, but body is required. nodHead is
            ' reused here to hold the body node.
            nodHead = nodRoot.SelectSingleNode("body")
            If nodHead IsNot Nothing Then
                ' The list element must be spelled "ordeInforList" to match. Any other spelling
                ' takes the format-error branch below.
                nodListRoot = nodHead.SelectSingleNode("ordeInforList")
                If nodListRoot IsNot Nothing Then

                    nodItemRoot = nodListRoot.SelectNodes("orderInfo")
                    If nodItemRoot Is Nothing Then Exit Function

                    Dim strRetList As New Text.StringBuilder("")
                    Dim suParams As String
                    ' An empty orderInfo list skips the loop and still produces a message with an
                    ' empty resultList and a True return.
                    For i = 0 To nodItemRoot.Count - 1
                        suParams = ""
                        ' If SubImpExpress throws, the loop stops and the Catch replaces the whole
                        ' reply with one error result. Orders already saved earlier in the loop
                        ' stay in the database.
                        Call SubImpExpress(nodItemRoot(i), suParams)
                        strRetList.Append(suParams)
                    Next
                    ' The per-order fragments are wrapped only after the loop, because
                    ' SubMakeResultBody overwrites strEDIResult with each fragment.
                    strEDIResult = SubMakeResultHead(strRetList.ToString)

                    ' MakeCacuCargoCount runs once per message, after all orders, on a fresh
                    ' B2CExpress bound to the same service. It runs only when the list element was
                    ' found.
                    Dim objExpress As New AWB2C.B2CExpress
                    Call objExpress.SetService(G_objService)
                    Call objExpress.MakeCacuCargoCount()
                    Return True

                Else
                    strErrorMsg = "EDI格式错误！在orderInfoList位置"
                    Call SubMakeResult(False, strErrorMsg, 0, Nothing)
                    Return False
                End If
            Else
                strErrorMsg = "EDI格式错误！在body位置"
                Call SubMakeResult(False, strErrorMsg, 0, Nothing)
                Return False
            End If

        Catch ex As Exception
            ' Errors are logged together with the whole incoming message, and an error result
            ' replaces whatever was built before the failure.
            Call G_objService.Sys_WriteDebug("B2CImpExpress", ex.Message & "  " & strEDI)
            strErrorMsg = "EDI操作导入数据错误！" & ex.Message
            Call SubMakeResult(False, strErrorMsg, 0, Nothing)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Maps one orderInfo element to a B2CExpress header and saves it, then saves each orderDetail
    ''' as an outbound pre-item linked by ExpressID. strRet always receives one result fragment.
    ''' Failures carry only poNo, and success adds orderNo.
    ''' </summary>
    Private Function SubImpExpress(ByVal oRoot As XmlNode, ByRef strRet As String) As Boolean

        Dim objExpress As New AWB2C.B2CExpress
        Call objExpress.SetService(G_objService)

        Dim nodHead, nodItemRoot As XmlNode
        Dim strTemp, strAddr As String
        Dim i As Integer
        Dim myPara(,) As String
        Dim strFiledNo, strSQL As String
        Dim strMarterialNoS As String
        Dim rsData As ADODB.Recordset
        Dim objNodeList As XmlNodeList


        ' Every imported order starts with status 5, is stamped with the current time, and records
        ' "SysEDI" as its maker.
        objExpress.B2CStatus = 5
        objExpress.MakeingDate = Now
        objExpress.MakeingPerson = "SysEDI"
        ' Makes a 2x2 array. Row 0 holds poNo and row 1 holds orderNo. Failure results pass a
        ' count of 1, so only row 0 is written. The success result passes 2.
        ReDim myPara(1, 1)

        strFiledNo = ""
        nodHead = oRoot.SelectSingleNode("orderHead")
        strFiledNo = ReadXMLNodeValue(nodHead, "corpCode")
        ' corpCode is upper-cased and mapped by SubExecScriptCvtObject type 0. An empty corpCode
        ' leaves B2CCustomerNo at its default.
        If strFiledNo.Length > 0 Then
            strTemp = SubExecScriptCvtObject(0, strFiledNo)
            If strTemp.Length = 0 Then
                Call G_objService.Sys_WriteDebug("B2C EDI", "没有对应的委托客户！客户代码：" & strFiledNo)
            Else
                objExpress.B2CCustomerNo = strTemp
            End If
        End If
        ' routeCode is mapped by type 1. An unknown code returns "", which is logged, and the
        ' order is still imported without WareHouseNo.
        strFiledNo = ReadXMLNodeValue(nodHead, "routeCode")
        If strFiledNo.Length > 0 Then
            strTemp = SubExecScriptCvtObject(1, strFiledNo)
            If strTemp.Length = 0 Then
                Call G_objService.Sys_WriteDebug("B2C EDI", "没有对应的操作仓库！仓库代码：" & strFiledNo)
            Else
                objExpress.WareHouseNo = strTemp
            End If
        End If
        ' orderID is required and must be new. The same value already stored in B2CTraceCode
        ' rejects the order before anything is saved, and single quotes are doubled for the SQL
        ' literal.
        strFiledNo = ReadXMLNodeValue(nodHead, "orderID")
        If strFiledNo.Length > 0 Then
            objExpress.B2CTraceCode = strFiledNo

            ' poNo is filled before the duplicate check, so the duplicate rejection and every
            ' later result echo the order ID.
            myPara(0, 0) = "poNo"
            myPara(0, 1) = objExpress.B2CTraceCode

            strSQL = "Select ExpressID From B2CExpress Where B2CTraceCode='" & Replace(strFiledNo, "'", "''") & "'"
            rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
            If rsData.EOF = False Then
                strRet = SubMakeResultBody(False, "此订单号已经存在!", 1, myPara)
                Return False
            End If

        Else
            strRet = SubMakeResultBody(False, "订单号不能为空!", 1, myPara)
            Return False
        End If
        ' The bill date text is converted by DB_MyDate and is applied only when present.
        strFiledNo = ReadXMLNodeValue(nodHead, "billDt")
        If strFiledNo.Length > 0 Then
            objExpress.BookingDate = G_objService.DB_MyDate(strFiledNo)
        End If

        strFiledNo = ReadXMLNodeValue(nodHead, "buyName")
        If strFiledNo.Length > 0 Then
            objExpress.BuyerName = strFiledNo
        End If
        strFiledNo = ReadXMLNodeValue(nodHead, "buyTel")
        If strFiledNo.Length > 0 Then
            objExpress.BuyerTel = strFiledNo
        End If

        strFiledNo = ReadXMLNodeValue(nodHead, "buyMail")
        If strFiledNo.Length > 0 Then
            objExpress.BuyerEmail = strFiledNo
        End If

        strFiledNo = ReadXMLNodeValue(nodHead, "buyAddress")
        If strFiledNo.Length > 0 Then
            objExpress.BuyerAddress = strFiledNo
        End If
        ' paperType is read as a number: 1 gives 0, 2 gives 1, 3 gives 10, and any other value
        ' gives 0. For example, "2" is parsed to 2 and stored as 1.
        strFiledNo = ReadXMLNodeValue(nodHead, "paperType")
        If strFiledNo.Length > 0 Then
            Dim dblPaper As Double = G_objService.SB_MyVal(strFiledNo)
            If dblPaper = 1 Then
                objExpress.BuyerPaperType = 0
            ElseIf dblPaper = 2 Then
                objExpress.BuyerPaperType = 1
            ElseIf dblPaper = 3 Then
                objExpress.BuyerPaperType = 10
            Else
                objExpress.BuyerPaperType = 0
            End If
        End If

        strFiledNo = ReadXMLNodeValue(nodHead, "paperNumber")
        If strFiledNo.Length > 0 Then
            objExpress.BuyerPaperCode = strFiledNo
        End If
        strFiledNo = ReadXMLNodeValue(nodHead, "consigneeName")
        If strFiledNo.Length > 0 Then
            objExpress.B2CToPsn = strFiledNo
        End If
        ' Province, city and district are each appended with a trailing space, even when empty,
        ' and the result prefixes consigneeAddress. For example, "A", "" and "C" with address "X"
        ' give "A  C X". Without a consigneeAddress, B2CToAddr is not set.
        strAddr = ""

        strFiledNo = ReadXMLNodeValue(nodHead, "consigneeProv")
        strAddr = strAddr & strFiledNo & " "

        If strFiledNo.Length > 0 Then
            ' The province, city and district names are resolved to master-data numbers by prefix
            ' lookup. A name with no match stores "".
            objExpress.B2CToProvinceNo = SubCvtProvince(strFiledNo)
        End If
       
        strFiledNo = ReadXMLNodeValue(nodHead, "consigneeCity")
        strAddr = strAddr & strFiledNo & " "
        If strFiledNo.Length > 0 Then
            objExpress.B2CToCityNo = SubCvtCity(strFiledNo)
        End If
      
        strFiledNo = ReadXMLNodeValue(nodHead, "consigneeDist")
        strAddr = strAddr & strFiledNo & " "
        If strFiledNo.Length > 0 Then
            objExpress.B2CToAreaNo = SubCvtArea(strFiledNo)
        End If
      
        strFiledNo = ReadXMLNodeValue(nodHead, "consigneeAddress")
        If strFiledNo.Length > 0 Then
            objExpress.B2CToAddr = strAddr & strFiledNo
        End If
      
        strFiledNo = ReadXMLNodeValue(nodHead, "consigneeTel")
        If strFiledNo.Length > 0 Then
            objExpress.B2CToPhone = strFiledNo
        End If
      
        strFiledNo = ReadXMLNodeValue(nodHead, "consigneeZipCode")
        If strFiledNo.Length > 0 Then
            objExpress.B2CToZIP = strFiledNo
        End If
      
        strFiledNo = ReadXMLNodeValue(nodHead, "consigneeMobile")
        If strFiledNo.Length > 0 Then
            objExpress.B2CToMobile = strFiledNo
        End If
      
        strFiledNo = ReadXMLNodeValue(nodHead, "shipperName")
        If strFiledNo.Length > 0 Then
            objExpress.B2CFromPsn = strFiledNo
        End If
        
        ' Unlike the consignee, the shipper's province, city and district are stored only as
        ' numbers and are not prefixed to shipperAddress.
        strFiledNo = ReadXMLNodeValue(nodHead, "shipperProv")
        If strFiledNo.Length > 0 Then
            objExpress.B2CFromProvinceNo = SubCvtProvince(strFiledNo)
        End If
       
        strFiledNo = ReadXMLNodeValue(nodHead, "shipperCity")
        If strFiledNo.Length > 0 Then
            objExpress.B2CFromCityNo = SubCvtCity(strFiledNo)
        End If
      
        strFiledNo = ReadXMLNodeValue(nodHead, "shipperDist")
        If strFiledNo.Length > 0 Then
            objExpress.B2CFromAreaNo = SubCvtArea(strFiledNo)
        End If
      
        strFiledNo = ReadXMLNodeValue(nodHead, "shipperAddress")
        If strFiledNo.Length > 0 Then
            objExpress.B2CFromAddr = strFiledNo
        End If
      
        strFiledNo = ReadXMLNodeValue(nodHead, "shipperTel")
        If strFiledNo.Length > 0 Then
            objExpress.B2CFromPhone = strFiledNo
        End If
     
        strFiledNo = ReadXMLNodeValue(nodHead, "shipperCode")
        If strFiledNo.Length > 0 Then
            objExpress.B2CFromZIP = strFiledNo
        End If
        ' The amounts are parsed with SB_MyVal. saleAmt goes to FeeRecv1Amount, discount to
        ' FeeRecv3Amount, tax to FeeRecv4Amount, and orderAmt to FeeRecvTotal. The total is stored
        ' as sent and is not recomputed from the parts.
        strFiledNo = ReadXMLNodeValue(nodHead, "saleAmt")
        If strFiledNo.Length > 0 Then
            objExpress.FeeRecv1Amount = G_objService.SB_MyVal(strFiledNo)
        End If
        strFiledNo = ReadXMLNodeValue(nodHead, "discount")
        If strFiledNo.Length > 0 Then
            objExpress.FeeRecv3Amount = G_objService.SB_MyVal(strFiledNo)
        End If
        strFiledNo = ReadXMLNodeValue(nodHead, "tax")
        If strFiledNo.Length > 0 Then
            objExpress.FeeRecv4Amount = G_objService.SB_MyVal(strFiledNo)
        End If
        strFiledNo = ReadXMLNodeValue(nodHead, "orderAmt")
        If strFiledNo.Length > 0 Then
            objExpress.FeeRecvTotal = G_objService.SB_MyVal(strFiledNo)
        End If
        ' From here, trimmed tag values go into site, person, note and invoice fields whose names
        ' differ from the tags. The pairings in these blocks are the mapping.
        strFiledNo = ReadXMLNodeValue(nodHead, "carrierPointCode")
        If strFiledNo.Length > 0 Then
            objExpress.B2CSite1 = G_objService.SB_MyTrim(strFiledNo)
        End If

        strFiledNo = ReadXMLNodeValue(nodHead, "customsCode")
        If strFiledNo.Length > 0 Then
            objExpress.B2CInSitePsn1 = G_objService.SB_MyTrim(strFiledNo)
        End If

        strFiledNo = ReadXMLNodeValue(nodHead, "forergnFw")
        If strFiledNo.Length > 0 Then
            objExpress.B2COutSitePsn1 = G_objService.SB_MyTrim(strFiledNo)
        End If

        strFiledNo = ReadXMLNodeValue(nodHead, "domesticFw")
        If strFiledNo.Length > 0 Then
            objExpress.B2CSite2 = G_objService.SB_MyTrim(strFiledNo)
        End If

        strFiledNo = ReadXMLNodeValue(nodHead, "transportDay")
        If strFiledNo.Length > 0 Then
            objExpress.B2CDistributeNote = G_objService.SB_MyTrim(strFiledNo)
        End If

        strFiledNo = ReadXMLNodeValue(nodHead, "carrierPointName")
        If strFiledNo.Length > 0 Then
            objExpress.B2COutSitePsn2 = G_objService.SB_MyTrim(strFiledNo)
        End If

        strFiledNo = ReadXMLNodeValue(nodHead, "pickCode")
        If strFiledNo.Length > 0 Then
            objExpress.B2CSite3 = G_objService.SB_MyTrim(strFiledNo)
        End If

        strFiledNo = ReadXMLNodeValue(nodHead, "carriersName")
        If strFiledNo.Length > 0 Then
            objExpress.B2CInSitePsn3 = G_objService.SB_MyTrim(strFiledNo)
        End If

        strFiledNo = ReadXMLNodeValue(nodHead, "clearanceMode")
        If strFiledNo.Length > 0 Then
            objExpress.B2COutSitePsn3 = G_objService.SB_MyTrim(strFiledNo)
        End If
        
        strFiledNo = ReadXMLNodeValue(nodHead, "mailNo")
        If strFiledNo.Length > 0 Then
            objExpress.InvoHeader = G_objService.SB_MyTrim(strFiledNo)
        End If

        strFiledNo = ReadXMLNodeValue(nodHead, "remark")
        If strFiledNo.Length > 0 Then
            objExpress.B2CNote = G_objService.SB_MyTrim(strFiledNo)
        End If

        ' The item check runs before the header is saved, so an order with a rejected item line
        ' writes nothing. strMarterialNoS is then read as a comma-separated list with one entry
        ' per orderDetail, in document order.
        strMarterialNoS = ""
        nodItemRoot = oRoot.SelectSingleNode("orderDetailList")
        If SubCheckItemBarCodes(nodItemRoot, "orderDetail", strMarterialNoS) = False Then
            strRet = SubMakeResultBody(False, strErrorMsg, 1, myPara)
            Return False
        End If

        ' Items are saved only after the header save succeeds, because they need the new
        ' ExpressID. An item that fails to save is only logged and does not change this order's
        ' result.
        If objExpress.SaveToDB = True Then
            Call G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "导入B2C订单" & objExpress.B2CTraceCode & "成功！", objExpress.ExpressID, -1, -1)

            objNodeList = nodItemRoot.SelectNodes("orderDetail")
            If objNodeList IsNot Nothing Then
                For i = 0 To objNodeList.Count - 1
                    ' SB_SeperateGetItem is called with a 1-based position. For example, with
                    ' "M1,M2" the first orderDetail (i = 0) gets "M1".
                    strFiledNo = G_objService.SB_SeperateGetItem(strMarterialNoS, i + 1, ",")
                    ' -1 is passed as the order-bill ID for item lines created from a B2C order.
                    Call SubImpExprOutPreItem(objNodeList(i), strFiledNo, objExpress.ExpressID, -1)
                Next
            End If
        Else
            G_objService.Sys_WriteDebug("Express保存错误", objExpress.ErrorMessage)
            strRet = SubMakeResultBody(False, objExpress.ErrorMessage, 1, myPara)
            Return False
        End If

        ' orderNo is read from the saved header and is added only on success, so the success
        ' fragment carries both poNo and orderNo.
        myPara(1, 0) = "orderNo"
        myPara(1, 1) = objExpress.B2CExpressNo
        strRet = SubMakeResultBody(True, "导入数据成功!", 2, myPara)

        Return True

    End Function
    ''' <summary>
    ''' Builds and saves one outbound pre-item for a B2C order line. The cargo number comes from the
    ''' caller's converted list, not from the line's own tags. Returns the SaveToDB result and logs
    ''' failures with the ExpressID.
    ''' </summary>
    Private Function SubImpExprOutPreItem(ByVal oRoot As XmlNode, ByVal strMarterialNo As String, _
                                          ByVal lExpressID As Integer, ByVal lOBLID As Integer) As Boolean

        Dim objItem As New AWWMSMain.WMSOutPreItem
        Call objItem.SetService(G_objService)

        Dim nodValue As XmlNode
        Dim strFiledNo As String
        nodValue = oRoot
        strFiledNo = ""
     
        strFiledNo = ReadXMLNodeValue(nodValue, "gdsCode")
        objItem.OutPreItemCargoNo = strMarterialNo

        strFiledNo = ReadXMLNodeValue(nodValue, "gdsCName")
        If strFiledNo.Length > 0 Then
            objItem.OutPreItemCargoName = strFiledNo
        End If

        strFiledNo = ReadXMLNodeValue(nodValue, "saleQty")
        If strFiledNo.Length > 0 Then
            objItem.OutPreItemQty = G_objService.SB_MyVal(strFiledNo)
        End If

        strFiledNo = ReadXMLNodeValue(nodValue, "salePri")
        If strFiledNo.Length > 0 Then
            objItem.OutPreItemPri = G_objService.SB_MyVal(strFiledNo)
        End If

        strFiledNo = ReadXMLNodeValue(nodValue, "saleAmt")
        If strFiledNo.Length > 0 Then
            objItem.OutPreItemAmount = G_objService.SB_MyVal(strFiledNo)
        End If
        ' A missing or non-positive saleAmt falls back to price times quantity. For example,
        ' salePri 12.5 and saleQty 3 give 37.5.
        If objItem.OutPreItemAmount <= 0 Then
            objItem.OutPreItemAmount = objItem.OutPreItemPri * objItem.OutPreItemQty
        End If

        strFiledNo = ReadXMLNodeValue(nodValue, "batchNo")
        If strFiledNo.Length > 0 Then
            objItem.OutPreItemColor = strFiledNo
        End If

        ' printPrice is stored as the item's cost price, separate from the sale price.
        strFiledNo = ReadXMLNodeValue(nodValue, "printPrice")
        If strFiledNo.Length > 0 Then
            objItem.OutPreItemPriCost = G_objService.SB_MyVal(strFiledNo)
        End If

        strFiledNo = ReadXMLNodeValue(nodValue, "grade")
        If strFiledNo.Length > 0 Then
            objItem.OutPreItemColor = strFiledNo
        End If

        objItem.ExpressID = lExpressID
        objItem.OrderBillID = lOBLID

        ' The function name takes the save result, so a failed save both returns False and writes
        ' the object's ErrorMessage to the debug log.
        SubImpExprOutPreItem = objItem.SaveToDB
        If SubImpExprOutPreItem = False Then
            G_objService.Sys_WriteDebug("SubImpExprOutPreItem", "ExpressID=" & lExpressID & "---" & objItem.ErrorMessage)
        End If

    End Function
    ''' <summary>
    ''' Inbound counterpart of SubImpExprOutPreItem for stock-in lines. It reads fewer tags, links
    ''' only to an order bill, and returns the save result without logging.
    ''' </summary>
    Private Function SubImpExprInPreItem(ByVal oRoot As XmlNode, ByVal strMarterialNo As String, ByVal lOBLID As Integer) As Boolean

        Dim objItem As New AWWMSMain.WMSInPreItem
        Call objItem.SetService(G_objService)

        Dim nodValue As XmlNode
        Dim strFiledNo As String
        nodValue = oRoot
        strFiledNo = ""

        strFiledNo = ReadXMLNodeValue(nodValue, "gdsCode")
        objItem.InPreItemCargoNo = strMarterialNo

        strFiledNo = ReadXMLNodeValue(nodValue, "gdsCName")
        If strFiledNo.Length > 0 Then
            objItem.InPreItemCargoName = strFiledNo
        End If

        strFiledNo = ReadXMLNodeValue(nodValue, "saleQty")
        If strFiledNo.Length > 0 Then
            objItem.InPreItemQty = G_objService.SB_MyVal(strFiledNo)
        End If

        strFiledNo = ReadXMLNodeValue(nodValue, "batchNo")
        If strFiledNo.Length > 0 Then
            objItem.InPreItemColor = strFiledNo
        End If

        objItem.OrderBillID = lOBLID
        SubImpExprInPreItem = objItem.SaveToDB

    End Function
    ''' <summary>
    ''' Looks up the material number for an exact barcode match. If several rows match, the first
    ''' returned row is used. No match gives "".
    ''' </summary>
    Private Function SubCvtCargoNo(ByVal strMatBarCode As String) As String

        Dim rsData As ADODB.Recordset
        rsData = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where MaterialBarCode='" & Replace(strMatBarCode, "'", "''") & "'", False)
        If rsData.EOF = False Then
            SubCvtCargoNo = G_objService.SB_MyTrim(rsData.Fields("MaterialNo").Value)
        Else
            SubCvtCargoNo = ""
        End If
    End Function
    ''' <summary>
    ''' The province suffix character is removed before a prefix LIKE match. For example, "浙江省"
    ''' becomes the pattern "浙江%". If several rows match, the first returned row is used, and no
    ''' match gives "".
    ''' </summary>
    Private Function SubCvtProvince(ByVal strNameC As String) As String

        Dim rsData As ADODB.Recordset
        strNameC = strNameC.Replace("省", "")
        rsData = G_objService.DB_ExecSelectSQL("Select ProvinceNo From MTProvince Where ProvinceNameC Like '" & Replace(strNameC, "'", "''") & "%'", False)
        If rsData.EOF = False Then
            SubCvtProvince = G_objService.SB_MyTrim(rsData.Fields("ProvinceNo").Value)
        Else
            SubCvtProvince = ""
        End If
    End Function
    ''' <summary>
    ''' No suffix is removed here. A city name is matched as a prefix of the stored name, so "杭州"
    ''' finds "杭州市", but "杭州市" only finds stored names that begin with it.
    ''' </summary>
    Private Function SubCvtCity(ByVal strNameC As String) As String

        Dim rsData As ADODB.Recordset

        rsData = G_objService.DB_ExecSelectSQL("Select CityNo From MTCity Where CityNameC Like '" & Replace(strNameC, "'", "''") & "%'", False)
        If rsData.EOF = False Then
            SubCvtCity = G_objService.SB_MyTrim(rsData.Fields("CityNo").Value)
        Else
            SubCvtCity = ""
        End If
    End Function
    ''' <summary>
    ''' Same prefix rule as the city lookup, applied to district names in MTArea.
    ''' </summary>
    Private Function SubCvtArea(ByVal strNameC As String) As String

        Dim rsData As ADODB.Recordset

        rsData = G_objService.DB_ExecSelectSQL("Select AreaNo From MTArea Where AreaNameC Like '" & Replace(strNameC, "'", "''") & "%'", False)
        If rsData.EOF = False Then
            SubCvtArea = G_objService.SB_MyTrim(rsData.Fields("AreaNo").Value)
        Else
            SubCvtArea = ""
        End If
    End Function
    ''' <summary>
    ''' The full single-result message used for errors. Keys are written verbatim, so each
    ''' ArrPara(i, 0) must be a valid element name; values are escaped.
    ''' lParaCount must not exceed the first dimension of ArrPara. With Nothing it must be 0.
    ''' </summary>
    Private Sub SubMakeResult(ByVal bRet As Boolean, ByVal strRetNote As String, ByVal lParaCount As Integer, ByVal ArrPara(,) As String)

        Dim i As Integer

        ' The result is reset first, so an error result replaces any list of order results built
        ' earlier in the call.
        strEDIResult = ""
        strEDIResult = strEDIResult & "<message>"
        strEDIResult = strEDIResult & "<head>"
        strEDIResult = strEDIResult & "<businessType>RESULT</businessType>"
        strEDIResult = strEDIResult & "</head>"
        strEDIResult = strEDIResult & "<body>"
        strEDIResult = strEDIResult & "<resultList>"
        strEDIResult = strEDIResult & "<result>"
        ' Success is written as noteCode 0 and failure as -1. SubMakeResultBody uses the same
        ' codes.
        If bRet = True Then
            strEDIResult = strEDIResult & "<success>True</success>"
            strEDIResult = strEDIResult & "<noteCode>0</noteCode>"
        Else
            strEDIResult = strEDIResult & "<success>False</success>"
            strEDIResult = strEDIResult & "<noteCode>-1</noteCode>"
        End If
        For i = 0 To lParaCount - 1
            strEDIResult = strEDIResult & "<" & ArrPara(i, 0) & ">" & System.Security.SecurityElement.Escape(ArrPara(i, 1)) & "</" & ArrPara(i, 0) & ">"
        Next
        strEDIResult = strEDIResult & "<note>" & System.Security.SecurityElement.Escape(strRetNote) & "</note>"
        strEDIResult = strEDIResult & "</result>"
        strEDIResult = strEDIResult & "</resultList>"
        strEDIResult = strEDIResult & "</body>"
        strEDIResult = strEDIResult & "</message>"

    End Sub
    ''' <summary>
    ''' Builds one result element for a single order and returns it. It also overwrites strEDIResult
    ''' with that bare fragment, so the caller must later store a wrapped message there.
    ''' </summary>
    Private Function SubMakeResultBody(ByVal bRet As Boolean, ByVal strRetNote As String, ByVal lParaCount As Integer, ByVal ArrPara(,) As String) As String

        Dim i As Integer

        strEDIResult = ""

        strEDIResult = strEDIResult & "<result>"
        If bRet = True Then
            strEDIResult = strEDIResult & "<success>True</success>"
            strEDIResult = strEDIResult & "<noteCode>0</noteCode>"
        Else
            strEDIResult = strEDIResult & "<success>False</success>"
            strEDIResult = strEDIResult & "<noteCode>-1</noteCode>"
        End If
        For i = 0 To lParaCount - 1
            strEDIResult = strEDIResult & "<" & ArrPara(i, 0) & ">" & System.Security.SecurityElement.Escape(ArrPara(i, 1)) & "</" & ArrPara(i, 0) & ">"
        Next
        strEDIResult = strEDIResult & "<note>" & System.Security.SecurityElement.Escape(strRetNote) & "</note>"
        strEDIResult = strEDIResult & "</result>"

        Return strEDIResult

    End Function
    ''' <summary>
    ''' Wraps already-built result fragments in the message/head/body/resultList envelope. It does
    ''' not touch strEDIResult, so the caller assigns the returned string.
    ''' </summary>
    Private Function SubMakeResultHead(ByVal strRet As String) As String

        Dim myBuilder As New Text.StringBuilder("")

        myBuilder.Append("<message>")
        myBuilder.Append("<head>")
        myBuilder.Append("<businessType>RESULT</businessType>")
        myBuilder.Append("</head>")
        myBuilder.Append("<body>")
        myBuilder.Append("<resultList>")
        myBuilder.Append(strRet)
        myBuilder.Append("</resultList>")
        myBuilder.Append("</body>")
        myBuilder.Append("</message>")

        Return myBuilder.ToString

    End Function


    ''' <summary>
    ''' Builds the courier payload for one order and logs it together with the current error text.
    ''' Posting happens only when the payload is non-empty, so an empty build returns False without
    ''' a network call.
    ''' </summary>
    Private Function SubEDI_B2CExpExpress(ByVal lMyExpressID As Integer) As Boolean

        Dim strEDI As String = SubExpB2CExpExpress(lMyExpressID)
        Call G_objService.Sys_WriteDebug("SubEDI_B2CExpExpress", strEDI & "  " & strErrorMsg)

        If strEDI.Length > 0 Then
            Return SubPostExpress(lMyExpressID, strEDI)
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Posts one order to the courier API as a signed form and reads a JSON reply. Status 1 counts
    ''' as success: it logs, stamps the export date and result on the order row, and stores the
    ''' returned consignment number when there is one. The URL comes from SubHostURL, with the
    ''' literal as its fallback.
    ''' </summary>
    Private Function SubPostExpress(lMyExpressID As Integer, ByVal strEDI As String) As Boolean
        Dim url As String = SubHostURL("B2CExpressURL", "http://api.courier-service.example/shipment")
        Try
            Dim u As Uri = New Uri(url)
            ' The signing string joins fixed key parts around the raw payload in parameter-name
            ' order (api_id, data, method), and the hash helper's output is sent as sign. Any
            ' change to the payload or the parameter order changes the signature.
            Dim strTmp As String = "YOUR_API_SECRETapi_idYOUR_API_IDdata" & strEDI & "methodcreateYOUR_API_SECRET"
            Dim strSign As String = SubSysMD5Frank(strTmp)

            Dim req As HttpWebRequest = WebRequest.Create(u)
            ' The timeout is in milliseconds, so 60000 waits up to 60 seconds before the request
            ' throws into the Catch below.
            req.Timeout = 60000
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            ' The body carries the URL-encoded payload, while the signature was computed over the
            ' unencoded payload.
            Dim buff As Byte() = System.Text.Encoding.UTF8.GetBytes("data=" & WebUtility.UrlEncode(strEDI) & "&sign=" & strSign & "&api_id=YOUR_API_ID&method=create")
            req.ContentLength = buff.Length
            Using str As IO.Stream = req.GetRequestStream()
                str.Write(buff, 0, buff.Length)
            End Using

            Dim strResult As String = ""
            Using res As HttpWebResponse = req.GetResponse()
                Using ioData As IO.StreamReader = New IO.StreamReader(res.GetResponseStream(), System.Text.Encoding.GetEncoding("UTF-8"))
                    strResult = ioData.ReadToEnd()
                End Using
            End Using

            Dim bRet As Boolean = False
            ' A reply that is not JSON makes Parse throw. The Catch then logs the failure together
            ' with the payload.
            Dim myJData As JObject = JObject.Parse(strResult)

            Dim uJToken As JToken
            uJToken = myJData.Item("status")
            ' A reply without a status field returns False with no log entry and no new error
            ' text.
            If uJToken IsNot Nothing Then
                ' Status is compared numerically through SB_MyVal, so a status of 1 counts as
                ' success whether it arrives as a number or as text.
                If G_objService.SB_MyVal(uJToken.ToString) = 1 Then
                    bRet = True
                    Call G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "导出B2C订单到快递系统成功！(ExpressID=" & lMyExpressID.ToString & ")", lMyExpressID, -1, -1)

                    Dim strConNo As String = ""
                    uJToken = myJData.Item("connote")
                    If uJToken IsNot Nothing Then
                        strConNo = uJToken.ToString
                    End If

                    Dim strSQL As String = ""
                    ' The barcode and courier number are written only when a consignment number
                    ' came back. Otherwise, only the export date and the result fields are
                    ' updated.
                    If strConNo.Length = 0 Then
                        strSQL = "Update B2CExpress Set EDIDateExpr=GetDate(),ImpResultType=1,ImpResultNote='导出B2C订单到快递系统成功！',ImpResulteDate=GetDate() Where ExpressID=" & lMyExpressID
                    Else
                        strSQL = "Update B2CExpress Set EDIDateExpr=GetDate(),B2CBarCode='" & Replace(strConNo, "'", "''") & "',ExpressCorpNo='00001',ImpResultType=1,ImpResultNote='导出B2C订单到快递系统成功！',ImpResulteDate=GetDate() Where ExpressID=" & lMyExpressID
                    End If
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                Else
                    ' The service's msg text becomes the error text. If msg is absent, the earlier
                    ' strErrorMsg is logged unchanged.
                    uJToken = myJData.Item("msg")
                    If uJToken IsNot Nothing Then
                        strErrorMsg = uJToken.ToString
                    End If
                    Call G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "导出B2C订单错误！" & strErrorMsg, lMyExpressID, -1, -1)
                    G_objService.Sys_WriteDebug("Express上传数据错误", "MyExpressID=" & lMyExpressID & strErrorMsg)
                End If
            End If

            Return bRet

        Catch ex As Exception
            strErrorMsg = "PostData" & ex.Message
            Call G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "导出B2C订单错误！PostData" & ex.Message & "  " & strEDI, lMyExpressID, -1, -1)
            G_objService.Sys_WriteDebug("B2CEDI错误", "PostData" & ex.Message & "  " & strEDI)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Posts an order-status payload as the form field data_content and reads an XML reply of the
    ''' form message/body/resultList/result. An rtuCode of 0 marks success and sets ReturnStatus and
    ''' the reach date on the order. Any other code leaves the row unchanged and returns False.
    ''' </summary>
    Private Function SubPostB2CStatus(lMyExpressID As Integer, ByVal strEDI As String, ByVal strLogNote As String) As Boolean
        Dim url As String = SubHostURL("B2CStatusURL", "http://supply.partner-shop.example/WareHouse/orderExecStateBatch.aspx?uid=SAMPLECORP")
        Try
            Dim u As Uri = New Uri(url)
            Dim strTmp As String = "SAMPLECORP" & strEDI & "YOUR_SIGN_KEY"
            Dim strSign As String = SubSysMD5BRARETIA(strTmp)

            Dim req As HttpWebRequest = WebRequest.Create(u)
            req.Timeout = 60000
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"

            Dim buff As Byte() = System.Text.Encoding.UTF8.GetBytes("data_content=" & WebUtility.UrlEncode(strEDI))
            req.ContentLength = buff.Length
            Using str As IO.Stream = req.GetRequestStream()
                str.Write(buff, 0, buff.Length)
            End Using

            Dim strResult As String = ""
            Using res As HttpWebResponse = req.GetResponse()
                Using ioData As IO.StreamReader = New IO.StreamReader(res.GetResponseStream(), System.Text.Encoding.GetEncoding("UTF-8"))
                    strResult = ioData.ReadToEnd()
                End Using
            End Using

            Dim bRet As Boolean = False
            Dim nodRoot, nodFrist As XmlNode
            Dim nodXml As New XmlDocument
            ' A reply that is not well-formed XML makes LoadXml throw, which the Catch turns into
            ' a False return.
            nodXml.LoadXml(strResult)
            nodRoot = nodXml.SelectSingleNode("message")
            If nodRoot IsNot Nothing Then
                nodFrist = nodRoot.SelectSingleNode("body")
                If nodFrist IsNot Nothing Then
                    nodFrist = nodFrist.SelectSingleNode("resultList")
                    If nodFrist IsNot Nothing Then
                        nodFrist = nodFrist.SelectSingleNode("result")
                        If nodFrist IsNot Nothing Then
                            Dim strSuc As String = ReadXMLNodeValue(nodFrist, "success")
                            ' The error text is set from the reply note before the code is
                            ' checked, so strErrorMsg holds the note even after a success.
                            strErrorMsg = "返回错误：" & ReadXMLNodeValue(nodFrist, "note")
                            Dim lRet As Integer = CInt(G_objService.SB_MyVal(ReadXMLNodeValue(nodFrist, "rtuCode")))
                            If lRet = 0 Then
                                bRet = True
                                Call G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "导出B2C订单状态成功！" & strLogNote, lMyExpressID, -1, -1)
                                Dim strSQL As String = "Update B2CExpress Set ReturnStatus=1,ReturnNote='导出B2C订单状态成功！',B2CReachDate=GetDate() Where ExpressID=" & lMyExpressID
                                G_objService.DB_ExecUpdateSQL(strSQL, False)
                            Else
                                ' Known failure codes append a label to the error text: -1 for a
                                ' system exception, -100 for no such order, and -101 for a
                                ' repeated status. Other codes keep only the note.
                                If lRet = -1 Then strErrorMsg = strErrorMsg & "(系统异常)"
                                If lRet = -100 Then strErrorMsg = strErrorMsg & "(无此订单)"
                                If lRet = -101 Then strErrorMsg = strErrorMsg & "(状态重复)"
                                G_objService.Sys_WriteDebug("SubPostB2CStatus", strResult)
                            End If
                        End If
                    End If
                End If
            Else
                ' Only a missing message root writes an error result. Missing body, resultList or
                ' result elements fall through and return False without any new message.
                G_objService.Sys_WriteDebug("B2CStatus上传数据错误", "MyExpressID=" & lMyExpressID & strResult)
                strErrorMsg = "EDI格式错误！在message位置"
                Call SubMakeResult(False, strErrorMsg, 0, Nothing)
                Return False
            End If

            Return bRet

        Catch ex As Exception
            strErrorMsg = "PostData" & ex.Message
            G_objService.Sys_WriteDebug("B2CStatus错误", "PostData" & ex.Message & "  " & strEDI)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds the status payload and posts it only when the payload is non-empty. strLog is passed
    ''' to the builder and then used as the note in the success log.
    ''' </summary>
    Private Function SubEDI_B2CExpStatusOut(ByVal lMyExpressID As Integer) As Boolean

        Dim strLog As String = ""
        Dim strEDI As String = SubEDI_B2CExpStatus(lMyExpressID, strLog)
        Call G_objService.Sys_WriteDebug("SubEDI_B2CExpStatusOut", strEDI)

        If strEDI.Length > 0 Then
            Return SubPostB2CStatus(lMyExpressID, strEDI, strLog)
        Else
            Return False
        End If

    End Function

    Private Sub SubEDI_WMSExpInMain()

 
    End Sub
    Private Sub SubEDI_WMSExpOutMain()

    End Sub
    ''' <summary>
    ''' Maps an external code to an internal number by fixed tables, after upper-casing the input.
    ''' Type 0 never returns empty: "VIP" gives one customer number and any other code gives the
    ''' other. Type 1 knows three location codes and gives "" for the rest. Type 2 and unknown types
    ''' always give "".
    ''' </summary>
    Private Function SubExecScriptCvtObject(ByVal lType As Integer, ByVal strValue As String) As String

        Dim lFormListBtnID As Integer = -1
        Dim strSQL As String = ""
        strValue = strValue.ToUpper

        Select Case lType
            Case 0  '客户
                lFormListBtnID = 98000
                strSQL = "Select FormListBtnID From SysFormListBtn Where InnerIdx=98000"
                Select Case strValue
                    Case "VIP"
                        Return "00104"
                    Case Else
                        Return "00034"
                End Select

            Case 1  '仓库
                lFormListBtnID = 98001
                strSQL = "Select FormListBtnID From SysFormListBtn Where InnerIdx=98001"

                Select Case strValue
                    ' Input is upper-cased first, so "cnsha" matches here and returns "00035".
                    Case "CNSHA"
                        Return "00035"
                    Case "AUSYD"
                        Return "00002"
                    Case "HKHKG"
                        Return "00026"
                    Case Else
                        Return ""
                End Select
            Case 2  '通关仓库代码
                lFormListBtnID = 98002
                strSQL = "Select FormListBtnID From SysFormListBtn Where InnerIdx=98002"
                Return ""
            Case Else
                Return ""
        End Select


    End Function

    ''' <summary>
    ''' Imports a stock-in message with the same envelope checks as the order import, but reads
    ''' body/stockInfoList/stockInfo and hands each entry to SubImpOBLIn. Per-entry results are not
    ''' collected and strEDIResult is not set on success. The return is True once the list is found.
    ''' </summary>
    Private Function SubEDI_WMSOBLIn(ByVal strEDI As String) As Boolean

        Dim objXmlDoc As New XmlDocument
        Dim i As Integer

        Dim nodRoot, nodHead, nodListRoot As XmlNode
        Dim nodItemRoot As Xml.XmlNodeList

        Try

            Call objXmlDoc.LoadXml(strEDI)

            nodRoot = objXmlDoc.SelectSingleNode("message")
            If nodRoot IsNot Nothing Then
                nodHead = nodRoot.SelectSingleNode("head")
                If nodHead IsNot Nothing Then
                    Dim strMsgType As String = ReadXMLNodeValue(nodHead, "msgType")
                    Select Case strMsgType
                        Case "NewPlan"
                        Case Else
                    End Select
                End If
            Else
                strErrorMsg = "EDI格式错误！在message位置"
                Call SubMakeResult(False, strErrorMsg, 0, Nothing)
                Return False
            End If

            ' nodHead is reused to hold the body node, which is required even though head is
            ' optional.
            nodHead = nodRoot.SelectSingleNode("body")
            If nodHead IsNot Nothing Then
                nodListRoot = nodHead.SelectSingleNode("stockInfoList")
                If nodListRoot IsNot Nothing Then

                    nodItemRoot = nodListRoot.SelectNodes("stockInfo")
                    If nodItemRoot Is Nothing Then Exit Function

                    ' Each stockInfo entry is processed in document order. An exception from one
                    ' entry stops the loop and goes to the Catch.
                    For i = 0 To nodItemRoot.Count - 1
                        Call SubImpOBLIn(nodItemRoot(i))
                    Next
                    Return True

                Else
                    strErrorMsg = "EDI格式错误！在orderInfoList位置"
                    Call SubMakeResult(False, strErrorMsg, 0, Nothing)
                    Return False
                End If
            Else
                strErrorMsg = "EDI格式错误！在body位置"
                Call SubMakeResult(False, strErrorMsg, 0, Nothing)
                Return False
            End If

        Catch ex As Exception
            ' After logging and writing the error reply, the Catch falls out of the function, so
            ' the return value is the default False.
            Call G_objService.Sys_WriteDebug("SubEDI_WMSOBLIn", ex.Message & "  " & strEDI)
            strErrorMsg = "EDI操作导入数据错误！" & ex.Message
            Call SubMakeResult(False, strErrorMsg, 0, Nothing)
        End Try

    End Function
    ''' <summary>
    ''' Stock-out counterpart of SubEDI_WMSOBLIn. It uses the same envelope and list names but
    ''' passes each stockInfo entry to SubImpOBLOut.
    ''' </summary>
    Private Function SubEDI_WMSOBLOut(ByVal strEDI As String) As Boolean

        Dim objXmlDoc As New XmlDocument
        Dim i As Integer

        Dim nodRoot, nodHead, nodListRoot As XmlNode
        Dim nodItemRoot As Xml.XmlNodeList

        Try

            Call objXmlDoc.LoadXml(strEDI)

            nodRoot = objXmlDoc.SelectSingleNode("message")
            If nodRoot IsNot Nothing Then
                nodHead = nodRoot.SelectSingleNode("head")
                If nodHead IsNot Nothing Then
                    Dim strMsgType As String = ReadXMLNodeValue(nodHead, "msgType")
                    Select Case strMsgType
                        Case "NewPlan"
                        Case Else
                    End Select
                End If
            Else
                strErrorMsg = "EDI格式错误！在message位置"
                Call SubMakeResult(False, strErrorMsg, 0, Nothing)
                Return False
            End If

            nodHead = nodRoot.SelectSingleNode("body")
            If nodHead IsNot Nothing Then
                nodListRoot = nodHead.SelectSingleNode("stockInfoList")
                If nodListRoot IsNot Nothing Then

                    nodItemRoot = nodListRoot.SelectNodes("stockInfo")
                    If nodItemRoot Is Nothing Then Exit Function

                    ' Entries are handled one at a time in document order. None of them writes a
                    ' per-entry result, so a successful return leaves strEDIResult untouched.
                    For i = 0 To nodItemRoot.Count - 1
                        Call SubImpOBLOut(nodItemRoot(i))
                    Next
                    Return True

                Else
                    strErrorMsg = "EDI格式错误！在orderInfoList位置"
                    Call SubMakeResult(False, strErrorMsg, 0, Nothing)
                    Return False
                End If
            Else
                strErrorMsg = "EDI格式错误！在body位置"
                Call SubMakeResult(False, strErrorMsg, 0, Nothing)
                Return False
            End If

        Catch ex As Exception
            ' As in the stock-in import, the Catch logs the message, writes an error reply, and
            ' leaves the function returning False by default.
            Call G_objService.Sys_WriteDebug("SubEDI_WMSOBLOut", ex.Message & "  " & strEDI)
            strErrorMsg = "EDI操作导入数据错误！" & ex.Message
            Call SubMakeResult(False, strErrorMsg, 0, Nothing)
        End Try

    End Function

End Class
