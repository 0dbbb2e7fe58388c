Imports AWSvcMain
Imports Fennoza.AWWMSMain
Imports Fennoza.AWTruckMain
Imports Fennoza.DorneZo
Imports Fennoza.AWConYard
Imports Fennoza.BelneTo
Imports Fennoza.AWConManage
Imports ADODB

Imports System.Web.Security.AntiXss.AntiXssEncoder

Partial Public Class SvcSysOperate
    Inherits WelraVio.SysPageBase

#Region "页面事件定义"
    '按OPType(MethodPara/OPType)调用相应的操作方法(1..88, 按本类各文件中方法的先后顺序编号)
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oXMLPara As New System.Xml.XmlDocument
        Dim oRootPara As System.Xml.XmlElement = Nothing
        Dim oXMLRet As New System.Xml.XmlDocument
        Dim oRootRet As System.Xml.XmlElement = oXMLRet.CreateElement("XMLMethodRet")
        Dim bRet As Boolean = False
        Dim lOPType As Integer = LoadBasePara(oXMLPara, oRootPara)
        Try
            Select Case lOPType
                Case 1 : bRet = LocationAutoAdd(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 2 : bRet = BarCodeAutoAdd(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 3 : bRet = OrderAutoAdd(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 4 : bRet = Picking(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 5 : bRet = CancelPicking(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 6 : bRet = PreConfirm(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 7 : bRet = CancelPreConfirm(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 8 : bRet = DeletePallet(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 9 : bRet = CancelAut(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 10 : bRet = CalInventory(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 11 : bRet = RemoveInMain(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 12 : bRet = MakeInMainOBL(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 13 : bRet = WMSOutPreMainToOutMain(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 14 : bRet = WMSOutPreItemToOutItem(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 15 : bRet = WMSOutPreItemCaculate(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 16 : bRet = CWInMainOutALL(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 17 : bRet = CWInItemOutALL(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 18 : bRet = CWOutItemDel(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 19 : bRet = WMSInventoryMakeByWareHouse(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 20 : bRet = WMSInventoryMakeByPallet(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 21 : bRet = WMSStkFeeMake(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 22 : bRet = WMSInventoryOver(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 23 : bRet = FinVoucherAddFee(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 24 : bRet = FinVoucherMkFromAcc(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 25 : bRet = FinVoucherOver(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 26 : bRet = FinVoucherFeeOver(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 27 : bRet = EncryptID(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 28 : bRet = TempletEditFlag(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 29 : bRet = SaleBaseType(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 30 : bRet = VisitOver(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 31 : bRet = MBLCombineHBLCargoName(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 32 : bRet = PrvHardWareCheck(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 33 : bRet = PrveUserGrpDelOther(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 34 : bRet = PrveUserGrpAddOther(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 35 : bRet = PrveUserGrpAddControl(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 36 : bRet = PrveUserGrpDelControl(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 37 : bRet = PrveUserClearPwd(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 38 : bRet = MsgSetStatus(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 39 : bRet = MsgSendDelUser(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 40 : bRet = MsgSendAddUser(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 41 : bRet = WMSB2CTotal(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 42 : bRet = B2CBetweenReturnGoods(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 43 : bRet = B2CReturnGoods(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 44 : bRet = B2CKPIShow(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 45 : bRet = ConvertCRMToObject(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 46 : bRet = SetConOver(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 47 : bRet = DeskTopUpdate(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 48 : bRet = CWTrkAddressAdd(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 49 : bRet = DoFeeEdit(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 50 : bRet = InMainConfirm(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 51 : bRet = InMainCancelConfirm(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 52 : bRet = InMainCommit(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 53 : bRet = InMainCancelCommit(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 54 : bRet = InItemAdd(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 55 : bRet = PalletDtlAdd(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 56 : bRet = CheckTotal(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 57 : bRet = InItemAutoAdd(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 58 : bRet = InItemAutoAddAll(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 59 : bRet = InMainOut(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 60 : bRet = InItemToPallet(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 61 : bRet = ChangeLCStatus(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 62 : bRet = SelectChangeLCStatus(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 63 : bRet = CancelLCStatus(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 64 : bRet = OverFee(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 65 : bRet = PalletBarCodeAdd(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 66 : bRet = PalletBarCodeRemove(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 67 : bRet = FreezePallet(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 68 : bRet = CancelFreezePallet(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 69 : bRet = CancelFreezePalletDtl(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 70 : bRet = MKInMain(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 71 : bRet = GetLocationNos(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 72 : bRet = PingAdd(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 73 : bRet = MMSApplyIn(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 74 : bRet = MMSSureIn(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 75 : bRet = MMSApplyOut(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 76 : bRet = MMSSureOut(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 77 : bRet = ConYMoveLocation(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 78 : bRet = ResetSession(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 79 : bRet = ShowMoveLC(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 80 : bRet = OpMoveLC(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 81 : bRet = Dochange(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 82 : bRet = NetBooingStatus(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 83 : bRet = C2CDirectSelect(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 84 : bRet = EditB2CStockType(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 85 : bRet = EditB2CType(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 86 : bRet = AddInventoryPalletDtl(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 87 : bRet = SysMakeFlowNo(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case 88 : bRet = AllPutBox(oXMLPara, oRootPara, oXMLRet, oRootRet)
                Case Else : m_strErrorMsg = "OPType值无效(OPType=" & lOPType & ")"
            End Select
        Catch ex As Exception
            bRet = False
            m_strErrorMsg &= ex.Message
            G_objService.Sys_WriteDebug("SvcSysOperate", "OPType=" & lOPType & "--" & ex.Message)
        End Try
        If oRootRet.SelectSingleNode("Result") Is Nothing Then GetXmlRetBase(oXMLRet, oRootRet, bRet, m_strErrorMsg)
        oXMLRet.AppendChild(oRootRet)
        Response.ContentType = "text/xml"
        Response.Expires = 0
        Response.Write(oXMLRet.OuterXml)
        Response.End()
    End Sub
#End Region

#Region "参数处理函数"
    Private Function LoadBasePara(ByRef oXML As System.Xml.XmlDocument, ByRef oRoot As System.Xml.XmlElement) As Integer
        On Error GoTo L0
        Dim lOPType As Integer = -1
        oXML.XmlResolver = Nothing
        oXML.Load(Request.InputStream)
        oRoot = oXML.SelectSingleNode("MethodPara")
        If Not oRoot Is Nothing Then
            Dim oNode As System.Xml.XmlNode = oRoot.SelectSingleNode("OPType")
            If oNode IsNot Nothing Then lOPType = G_objService.SB_MyVal(oNode.InnerText)
        End If
        Return lOPType
L0:
        m_strErrorMsg &= ErrorToString()
        Return -1
    End Function

    Private Function GetOtherPara(ByRef oXML As System.Xml.XmlDocument, ByRef oRoot As System.Xml.XmlElement, ByVal lParaIdx As Integer) As Object
        Dim oNode As System.Xml.XmlNode = oRoot.SelectSingleNode("Para" & lParaIdx)
        If Not oNode Is Nothing Then Return oNode.Attributes("Value").InnerText
        Return ""
    End Function

    Private Sub GetXmlRetBase(ByRef oXML As System.Xml.XmlDocument, ByRef oRoot As System.Xml.XmlElement, ByVal bResult As Boolean, ByVal strShowError As String)
        AddOneElem(oXML, oRoot, "Result", IIf(bResult, "1", "0"))
        AddOneElem(oXML, oRoot, "ErrMsg", strShowError)
    End Sub

    Private Sub AddOneElem(ByRef oXML As System.Xml.XmlDocument, ByRef oRoot As System.Xml.XmlElement, ByVal strElemName As String, ByVal strValue As String)
        Dim oNewElem As System.Xml.XmlElement = oXML.CreateElement(strElemName)
        oNewElem.InnerText = strValue
        oRoot.AppendChild(oNewElem)
    End Sub
#End Region

#Region "Preloan"
    '货物自动配货
    Private Function LocationAutoAdd(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean

        ' Allocates stock to one outbound item from a comma-separated list of pallet detail IDs
        ' (parameter 1) for the item in parameter 2. Pallets are taken in list order until the
        ' item's outstanding quantity is covered. It returns True only when the final allocation
        ' closes the gap; if the list runs out first, allocations already made stay in place and
        ' the function returns False.
        Dim i As Integer

        Dim objOutPreItem As New WMSOutPreItem
        Dim strParam As String
        Dim objPalletDtl As New WMSPalletDtl
        Dim bRet As Boolean
        Dim lngOutPreItemID As Integer
        Dim lngPalletDtlID As Integer
        Dim dblPalletDtlQty As Decimal
        Dim lngDtlInItemID As Integer
        Dim dblQty As Decimal
        Dim lngLocationCount As Integer
        Dim objSelRecord As ADODB.Recordset

        ' An empty or whitespace-only list leaves through Exit Function, so the function returns
        ' the default False without touching the item.
        strParam = Trim(GetOtherPara(oXMLPara, oRootPara, 1))
        lngOutPreItemID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 2))

        If strParam = "" Then
            Exit Function
        End If

        objOutPreItem.SetService(G_objService)
        bRet = objOutPreItem.LoadFromDB(lngOutPreItemID)
        If bRet = False Then Exit Function
        ' CheckTotal runs on the loaded item before the outstanding amount is derived from
        ' OutPreItemQty minus ReadyItemQty; for example, 10 ordered with 3 already allocated
        ' leaves 7 to place.
        objOutPreItem.CheckTotal(lngOutPreItemID)
        dblQty = objOutPreItem.OutPreItemQty - objOutPreItem.ReadyItemQty

        ' Zero or negative outstanding quantity means the item is already fully or over-allocated,
        ' so no pallet is tried.
        If dblQty <= 0 Then
            m_strErrorMsg = "该货物已配货完成！"
            Return False
        End If

        ' The list is walked with 1-based indexes, matching how SB_SeperateGetItem is called.
        lngLocationCount = G_objService.SB_SeperateGetCount(strParam, ",")
        For i = 1 To lngLocationCount
            Dim strSQL As String = ""
            ' The available quantity on each pallet detail is computed in SQL as PalletInCount
            ' minus what Fun_CanOutPreItemDtlPalletQty returns for that detail. FreezeFlag is
            ' fetched so that frozen details can be skipped.
            strSQL = "select PalletDtlID,WMSPalletDtl.PalletInCount-oInMain.Fun_CanOutPreItemDtlPalletQty(WMSPalletDtl.PalletDtlID) as qty,WMSPalletDtl.InItemID as DtlInItemID,WMSPalletDtl.FreezeFlag " & _
                "  from WMSPalletDtl " & _
                " where WMSPalletDtl.PalletDtlID='" & G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strParam, i, ",")) & "' "
            objSelRecord = G_objService.DB_ExecSelectSQL(strSQL)
            ' IDs with no matching row, and details whose FreezeFlag is not zero, are skipped
            ' silently and the loop moves on to the next ID.
            If objSelRecord.EOF = False Then
                If G_objService.SB_MyVal(objSelRecord.Fields("FreezeFlag").Value) = 0 Then
                    dblPalletDtlQty = G_objService.SB_MyVal(objSelRecord.Fields("qty").Value)
                    lngPalletDtlID = G_objService.SB_MyVal(objSelRecord.Fields("PalletDtlID").Value)
                    lngDtlInItemID = G_objService.SB_MyVal(objSelRecord.Fields("DtlInItemID").Value)
                    ' When the pallet cannot cover the rest, its whole available quantity is
                    ' allocated and subtracted: with 7 outstanding and 4 available, 4 is allocated
                    ' and 3 remains for the next pallet.
                    If dblQty - dblPalletDtlQty > 0 Then
                        bRet = objOutPreItem.MakeItemAllocatePalletDtl(objOutPreItem.OutPreItemID, lngPalletDtlID, dblPalletDtlQty)
                        If bRet = True Then
                            dblQty = dblQty - dblPalletDtlQty
                        Else
                            ' A failed allocation records the error but does not stop the loop, so
                            ' later pallets are still tried and dblQty stays unchanged.
                            m_strErrorMsg = objOutPreItem.ErrorMessage
                        End If
                    ElseIf dblQty - dblPalletDtlQty <= 0 Then
                        bRet = objOutPreItem.MakeItemAllocatePalletDtl(objOutPreItem.OutPreItemID, lngPalletDtlID, dblQty)
                        If bRet = True Then
                            Return True
                        Else
                            m_strErrorMsg = objOutPreItem.ErrorMessage
                        End If
                    End If
                End If
            End If
        Next

        ' Reached when the list is exhausted without a closing allocation succeeding, even if some
        ' pallets were allocated along the way.
        Return False
    End Function

    '条码配货
    Private Function BarCodeAutoAdd(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean

        Dim strParam As String
        Dim i As Integer
        Dim lngOutPreItemID As Integer

        Dim objOutPreItem As New WMSOutPreItem
        Dim objPalletDtl As New WMSPalletDtl

        ' Reads the same two parameters as LocationAutoAdd and returns False when the list is
        ' empty; with a non-empty list it also falls through to the default False.
        strParam = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        lngOutPreItemID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 2))

        If strParam = "" Then
            Exit Function
        End If

    End Function

    '订单自动配货完成
    Private Function OrderAutoAdd(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean


    End Function
#End Region



#Region "拣货"
    '拣货
    Private Function Picking(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        ' Confirms picking for a whole outbound order (parameter 1). Every item must pass
        ' validation before PickingFlag is set; the first failure sets m_strErrorMsg and returns
        ' False without saving anything.
        Dim lngOutPreMainID As Integer = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        Dim objOutPreItem As WMSOutPreItem
        Dim objOutPreMain As WMSOutPreMain
        Dim bRet As Boolean = False
        ' IDs of zero or below are rejected without setting a message.
        If lngOutPreMainID <= 0 Then
            bRet = False
            Return bRet
        End If
        Dim objOutPreItemRes As ADODB.Recordset
        Dim strSQL As String
        Dim dblOutPrePackageQty, dblOutPreItemQty, dblReadyPkgQty, dblReadyItemQty As Decimal
        Dim strOutPreItemCargoNo As String
        objOutPreItem = New WMSOutPreItem()
        objOutPreMain = New WMSOutPreMain()
        objOutPreMain.SetService(G_objService)
        objOutPreItem.SetService(G_objService)
        ' Items are read directly from WMSOutPreItem by order ID, while the order header is loaded
        ' separately. The header's load result is not consulted, so the state checks below run on
        ' whatever LoadFromDB left in the object.
        strSQL = "SELECT * FROM WMSOutPreItem WHERE OutPreMainID=" & lngOutPreMainID
        objOutPreItemRes = G_objService.DB_ExecSelectSQL(strSQL)
        objOutPreMain.LoadFromDB(lngOutPreMainID)
        '确认拣货前判断（配完）
        If objOutPreMain.PreConfirmFlag = 1 Then
            m_strErrorMsg = "该订单已发货确认，不能确认拣货！"
            bRet = False
            Return bRet
        End If
        If objOutPreMain.OutPreMainStatus = 10 Then
            m_strErrorMsg = "该订单为已完成状态，不能确认拣货！"
            bRet = False
            Return bRet
        End If
        If objOutPreMain.PickingFlag = 1 Then
            m_strErrorMsg = "该订单为已确认拣货！"
            bRet = False
            Return bRet
        End If
        If objOutPreItemRes.EOF() Then
            m_strErrorMsg = "该订单没有货物不能确认拣货！"
            bRet = False
            Return bRet
        End If
        Do While objOutPreItemRes.EOF = False
            dblOutPrePackageQty = G_objService.SB_MyTrim(objOutPreItemRes.Fields("OutPrePackageQty").Value)
            dblOutPreItemQty = G_objService.SB_MyTrim(objOutPreItemRes.Fields("OutPreItemQty").Value)
            dblReadyPkgQty = G_objService.SB_MyTrim(objOutPreItemRes.Fields("ReadyPkgQty").Value)
            dblReadyItemQty = G_objService.SB_MyTrim(objOutPreItemRes.Fields("ReadyItemQty").Value)
            strOutPreItemCargoNo = G_objService.SB_MyTrim(objOutPreItemRes.Fields("OutPreItemCargoNo").Value)
            ' Allocated and ordered quantities must match exactly, and under- and over-allocation
            ' get different messages. Package quantities are read but never compared.
            If dblOutPreItemQty > dblReadyItemQty Then
                m_strErrorMsg = "此订单还没有完全配完货，不能确认拣货！"
                bRet = False
                Return bRet
            End If
            If dblOutPreItemQty < dblReadyItemQty Then
                m_strErrorMsg = "配货数大于订单数，请修改后确认拣货！"
                bRet = False
                Return bRet
            End If

            If strOutPreItemCargoNo = "" Then
                m_strErrorMsg = "货物名为空不能出库！"
                bRet = False
                Return bRet
            End If
            ' The barcode count is the number of WMSInItemDtl rows tied to this item, and it must
            ' either equal the ordered quantity or be zero. For 5 ordered, 0 or 5 barcodes pass
            ' and 3 fails.
            Dim objBarCodeRes As Recordset = G_objService.DB_ExecSelectSQL("Select count(*)  from WMSInItemDtl Where  WMSInItemDtl.OutPreItemID='" & G_objService.SB_MyTrim(objOutPreItemRes.Fields("OutPreItemID").Value) & "'")
            If objBarCodeRes.EOF = False Then
                If objBarCodeRes.Fields(0).Value <> dblOutPreItemQty And objBarCodeRes.Fields(0).Value <> 0 Then
                    m_strErrorMsg = "货物明细PCS与条形码个数不一致,请新增或者删除条形码"
                    bRet = False
                    Return bRet
                End If
            End If
            objOutPreItemRes.MoveNext()
        Loop
        '更新拣货表单状态
        objOutPreMain.PickingFlag = 1
        ' The picker recorded is the value returned by LG_GetParaStr(101).
        objOutPreMain.PickingDate = Now()
        objOutPreMain.PickingPerson = G_objService.LG_GetParaStr(101)
        ' The log entry with code 1305 is written only after the save succeeds; if SaveToDB fails,
        ' the function returns False and nothing is logged.
        If objOutPreMain.SaveToDB = True Then
            G_objService.DB_ExecUpdateSQL(GetAccLogSQL(objOutPreMain.OutPreMainID, 1305, "确认拣货 N->Y   ", "", "", "", "", 0, 0, "", ""))
            bRet = True
        End If
        Return bRet
    End Function
    '取消拣货
    Private Function CancelPicking(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        ' Reverses Picking for the order in parameter 1. Unlike Picking, it blocks only on
        ' completed status (10) or a flag that is already 0; if LoadFromDB returns False, all work
        ' is skipped and that False is returned.
        Dim lngOutPreMainID As Integer = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        Dim objOutPreMain As New WMSOutPreMain()
        Dim bRet As Boolean
        objOutPreMain.SetService(G_objService)
        bRet = objOutPreMain.LoadFromDB(lngOutPreMainID)
        If bRet = True Then
            If objOutPreMain.OutPreMainStatus = 10 Then
                m_strErrorMsg = "该订单为已完成状态，不能取消确认拣货！"
                bRet = False
                Return bRet
            ElseIf objOutPreMain.PickingFlag = 0 Then
                m_strErrorMsg = "该订单为已取消确认拣货！"
                bRet = False
                Return bRet
            End If
            '更新拣货表单状态
            objOutPreMain.PickingFlag = 0
            ' The picking date is reset to 1900-01-01 and the person is cleared, the same empty
            ' state CancelPreConfirm uses for its own fields.
            objOutPreMain.PickingDate = CDate("1900-01-01")
            objOutPreMain.PickingPerson = ""
            If objOutPreMain.SaveToDB = True Then
                G_objService.DB_ExecUpdateSQL(GetAccLogSQL(objOutPreMain.OutPreMainID, 1305, "取消确认拣货 Y->N   ", "", "", "", "", 0, 0, "", ""))
                bRet = True
            Else
                bRet = False
            End If
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Marks an order as dispatch-confirmed. It requires picking to be confirmed first and rejects
    ''' completed orders and orders that are already confirmed. On success it stamps the current
    ''' time and the LG_GetParaStr(101) value, then logs code 1305 only if the save succeeded.
    ''' </summary>
    Private Function PreConfirm(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim lngOutPreMainID As Integer = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        Dim objOutPreMain As WMSOutPreMain
        Dim bRet As Boolean = False
        If lngOutPreMainID <= 0 Then
            bRet = False
            Return bRet
        End If

        objOutPreMain = New WMSOutPreMain()
        objOutPreMain.SetService(G_objService)
        objOutPreMain.LoadFromDB(lngOutPreMainID)
        '确认发货前判断
        If objOutPreMain.PickingFlag = 0 Then
            m_strErrorMsg = "该订单为没有确认拣货，不能发货确认！"
            bRet = False
            Return bRet
        End If
        If objOutPreMain.OutPreMainStatus = 10 Then
            m_strErrorMsg = "该订单为已完成状态，不能发货确认！"
            bRet = False
            Return bRet
        End If
        If objOutPreMain.PreConfirmFlag = 1 Then
            m_strErrorMsg = "该订单为已发货确认！"
            bRet = False
            Return bRet
        End If

        '更新发货确认为已发货
        objOutPreMain.PreConfirmFlag = 1
        objOutPreMain.PreConfirmDate = Now()
        objOutPreMain.PreConfirmPersonNo = G_objService.LG_GetParaStr(101)
        If objOutPreMain.SaveToDB = True Then
            G_objService.DB_ExecUpdateSQL(GetAccLogSQL(objOutPreMain.OutPreMainID, 1305, "发货确认 N->Y   ", "", "", "", "", 0, 0, "", ""))
            bRet = True
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Reverses PreConfirm with the same shape as CancelPicking. A failed load returns False, and
    ''' completed status or an already-cleared flag sets a message. Otherwise the flag, date
    ''' (1900-01-01) and person are cleared, and the change is logged after a successful save.
    ''' </summary>
    Private Function CancelPreConfirm(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim lngOutPreMainID As Integer = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        Dim objOutPreMain As New WMSOutPreMain()
        Dim bRet As Boolean
        objOutPreMain.SetService(G_objService)
        bRet = objOutPreMain.LoadFromDB(lngOutPreMainID)
        If bRet = True Then
            If objOutPreMain.OutPreMainStatus = 10 Then
                m_strErrorMsg = "该订单为已完成状态，不能取消发货确认！"
                bRet = False
                Return bRet
            ElseIf objOutPreMain.PreConfirmFlag = 0 Then
                m_strErrorMsg = "该订单为已取消发货确认！"
                bRet = False
                Return bRet
            End If
            '更新发货确认为已取消发货
            objOutPreMain.PreConfirmFlag = 0
            objOutPreMain.PreConfirmDate = CDate("1900-01-01")
            objOutPreMain.PreConfirmPersonNo = ""
            If objOutPreMain.SaveToDB = True Then
                G_objService.DB_ExecUpdateSQL(GetAccLogSQL(objOutPreMain.OutPreMainID, 1305, "取消发货确认 Y->N   ", "", "", "", "", 0, 0, "", ""))
                bRet = True
            Else
                bRet = False
            End If
        End If
        Return bRet
    End Function
#End Region

#Region "New"

    ''' <summary>
    ''' Deletes every pallet whose InMainID equals parameter 1, with one WMSPallet.Delete call per
    ''' row. bRet is overwritten on each pass, so the result reflects only the last delete while
    ''' m_strErrorMsg keeps the latest failure. With no matching pallets it returns False.
    ''' </summary>
    Private Function DeletePallet(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim bRet As Boolean = False
        Dim strBufferInMainID As Integer = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        Dim objBufferPallet As New WMSPallet
        Dim objBufferPalletRes As ADODB.Recordset
        Dim strSQl As String

        objBufferPallet.SetService(G_objService)
        strSQl = "Select PalletID from WMSPallet where InMainID=" & strBufferInMainID & ""
        objBufferPalletRes = G_objService.DB_ExecSelectSQL(strSQl)
        Do While objBufferPalletRes.EOF = False
            bRet = objBufferPallet.Delete(G_objService.SB_MyVal(objBufferPalletRes.Fields("PalletID").Value))
            If bRet = True Then
                bRet = True
            Else
                bRet = False
                m_strErrorMsg = objBufferPallet.ErrorMessage
            End If
            objBufferPalletRes.MoveNext()
        Loop
        Return bRet
    End Function

    ''' <summary>
    ''' Removes all allocation detail rows for the outbound item in parameter 1 through
    ''' WMSOutPreItemDtl.Delete, then deletes that item's WMSPlaneLocation rows. As in DeletePallet,
    ''' the result is the outcome of the last delete, and it is False when there were no detail
    ''' rows.
    ''' </summary>
    Private Function CancelAut(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim bRet As Boolean = False
        Dim lngOutPreItemID As Integer = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        Dim objOutPreItemDtl As New WMSOutPreItemDtl
        Dim objOutPreItemDtlRes As ADODB.Recordset
        Dim strSql As String

        objOutPreItemDtl.SetService(G_objService)
        strSql = "Select OutPreItemDtlID from WMSOutPreItemDtl where OutPreItemID=" & lngOutPreItemID & ""
        objOutPreItemDtlRes = G_objService.DB_ExecSelectSQL(strSql)
        Do While objOutPreItemDtlRes.EOF = False
            bRet = objOutPreItemDtl.Delete(G_objService.SB_MyVal(objOutPreItemDtlRes.Fields("OutPreItemDtlID").Value))
            If bRet = True Then
                bRet = True
            Else
                bRet = False
                m_strErrorMsg = objOutPreItemDtl.ErrorMessage
            End If
            objOutPreItemDtlRes.MoveNext()
        Loop
        ' This delete runs whatever the outcome of the detail deletes above.
        G_objService.DB_ExecSelectSQL("delete  WMSPlaneLocation where OutPreItemID in (" & lngOutPreItemID & ") ")
        Return bRet
    End Function

    ''' <summary>
    ''' The body is empty, so the function always returns False.
    ''' </summary>
    Private Function CalInventory(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean


    End Function

    '移除入仓单
    Private Function RemoveInMain(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        ' Detaches each inbound receipt in the comma-separated list (parameter 1) by setting
        ' OrderBillID and HBillID to -1 in WMSInMain, WMSInItem, SvcOrderFee and the linked
        ' SvcAccount rows. It then runs the quantity recalculation for the bill pair the receipt
        ' had before.
        Dim strParam As String
        Dim i As Integer
        Dim objInRes As ADODB.Recordset
        Dim strSQL As String
        Dim objItemRes As Recordset

        strParam = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))

        If strParam = "" Then
            Exit Function
        End If

        Dim lngLocationCount As Integer

        lngLocationCount = G_objService.SB_SeperateGetCount(strParam, ",")
        For i = 1 To lngLocationCount
            Dim lngInMainID As Long = CLng(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strParam, i, ",")))

            ' The receipt's current OrderBillID and HBillID are read before the update, so the
            ' recalculation afterwards targets the pair it was detached from.
            objInRes = G_objService.DB_ExecSelectSQL("Select OrderBillID,HBillID from WMSInMain Where InMainID=" & lngInMainID)
            If objInRes.EOF = False Then
                objItemRes = G_objService.DB_ExecSelectSQL("Select * from WMSOutItem Where InMainID=" & lngInMainID)
                ' Any WMSOutItem row for the receipt stops the whole call with False. Receipts
                ' earlier in the list have already been detached and stay that way.
                If objItemRes.EOF = False Then
                    m_strErrorMsg = "已有货物出仓，不能移除！"
                    Return False
                End If
                ' The statements are joined and sent as one batch. SvcAccount rows are found
                ' through SvcOrderFee entries that have a positive AccountID and an Out5ID equal
                ' to the receipt.
                strSQL = "Update WMSInMain Set OrderBillID=-1,HBillID=-1 Where InMainID=" & lngInMainID & vbCrLf
                strSQL = strSQL & "Update SvcAccount Set OrderBillID=-1,HBillID=-1 Where AccountID in (Select AccountID From SvcOrderFee Where AccountID>0 And Out5ID=" & lngInMainID & ")" & vbCrLf
                strSQL = strSQL & "Update SvcOrderFee Set OrderBillID=-1,HBillID=-1 Where Out5ID=" & lngInMainID & vbCrLf
                strSQL = strSQL & "Update WMSInItem Set OrderBillID=-1,HBillID=-1 Where InMainID=" & lngInMainID & vbCrLf
                ' The old shipping bill's SvcOrderQuantity row, found through
                ' SvcHBill.OrderSubQtyID, is zeroed before AW_CaculateSubQty is run for the old
                ' pair.
                strSQL = strSQL & "Update SvcOrderQuantity Set QuantityCount=0,WeightCount=0,VolumnCount=0 where OrderQuantityID=(Select OrderSubQtyID from SvcHBill where HBillID=" & G_objService.SB_MyVal(objInRes.Fields("HBillID").Value) & ")"
                G_objService.DB_ExecUpdateSQL(strSQL)
                G_objService.DB_ExecSelectSQL("exec AW_CaculateSubQty " & objInRes.Fields("OrderBillID").Value & ", " & objInRes.Fields("HBillID").Value)
            End If
        Next
        ' IDs with no WMSInMain row are skipped, so the function returns True unless a receipt
        ' already has outbound items.
        Return True
    End Function

    '导单
    Private Function MakeInMainOBL(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean

        ' Links each receipt in the list (parameter 2) to the OrderBillID in parameter 1 and the
        ' HBillID in parameter 3. Both IDs are written to the same four tables that RemoveInMain
        ' clears, and AW_CaculateSubQty runs for the new pair after each receipt.
        Dim i As Integer
        Dim objInRes As ADODB.Recordset
        Dim obj As ADODB.Recordset
        Dim strSQL As String
        Dim lngOrderBillId As Integer
        Dim lngHBillId As Integer

        lngOrderBillId = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))

        Dim strParam As String
        strParam = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 2))
        lngHBillId = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 3))

        ' Only the receipt list is checked for emptiness; the bill IDs are written exactly as
        ' SB_MyVal returns them.
        If strParam = "" Then
            Exit Function
        End If

        Dim lngLocationCount As Integer

        lngLocationCount = G_objService.SB_SeperateGetCount(strParam, ",")
        For i = 1 To lngLocationCount
            Dim lngInMainID As Long = CLng(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strParam, i, ",")))

            ' Unlike RemoveInMain, there is no outbound-item check. The previous bill pair is read
            ' but not recalculated here; only the target pair is.
            objInRes = G_objService.DB_ExecSelectSQL("Select OrderBillID,HBillID from WMSInMain Where InMainID=" & lngInMainID)
            If objInRes.EOF = False Then
                strSQL = "Update WMSInMain Set OrderBillID=" & lngOrderBillId & ",HBillID=" & lngHBillId & " Where InMainID=" & lngInMainID & vbCrLf
                strSQL = strSQL & "Update SvcAccount Set OrderBillID=" & lngOrderBillId & ",HBillID=" & lngHBillId & " Where AccountID in (Select AccountID From SvcOrderFee Where AccountID>0 And Out5ID=" & lngInMainID & ")" & vbCrLf
                strSQL = strSQL & "Update SvcOrderFee Set OrderBillID=" & lngOrderBillId & ",HBillID=" & lngHBillId & " Where Out5ID=" & lngInMainID & vbCrLf
                strSQL = strSQL & "Update WMSInItem Set OrderBillID=" & lngOrderBillId & ",HBillID=" & lngHBillId & " Where InMainID=" & lngInMainID
                G_objService.DB_ExecUpdateSQL(strSQL)
                G_objService.DB_ExecSelectSQL("exec AW_CaculateSubQty " & lngOrderBillId & ", " & lngHBillId)
            End If
        Next
        ' Returns True whenever the list is non-empty, including when none of the listed receipts
        ' exists.
        Return True
    End Function
#End Region

End Class
