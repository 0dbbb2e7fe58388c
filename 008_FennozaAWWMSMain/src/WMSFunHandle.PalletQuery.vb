' Handles scanner requests for pallets, inbound items and B2C express orders, reading barcodes,
' scan count and attributes from a SysHandleRecv and writing the reply into a SysHandleSend. The
' query handlers check the first barcode, look it up with SQL where needed, and return a web page
' URL with the found ID and code. The split and pre-plan handlers change inbound records through
' WMSInItem, WMSInPreItem and WMSInItemDtl objects. The B2C handlers treat ScanCount as the
' ExpressID of an order, counting scanned units and then recording weight. Every handler shares
' G_objService for database access and helpers, and reports failures through SubMakeRetData with a
' message.
Imports CalvoBex.AWSysPubFun
Imports Fennoza.AWWeiXin
Imports Fennoza.AWWeiXin.WXPub
Imports CalvoBex

Partial Public Class WMSFunHandle
    Inherits SysBaseCargo

    ''' <summary>
    ''' Builds a link to the pallet record page filtered by the first barcode as Match4No without
    ''' any database check, so any non-empty scan gives IsOK True with ReturnID -1 and an empty
    ''' RetCode; the barcode goes into the query string unencoded.
    ''' </summary>
    Private Function HandleQryPalletByPltMatch4No(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

        If oDataRecv.BarCode1Array.Length > 0 Then

            Dim strUID As String = oDataRecv.MakeGetAttPara("UID")

            oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_PalletRec.aspx?Match4No=" & oDataRecv.BarCode1Array(0) & "&UID=" & strUID

            oDataRet.ReturnID = -1
            oDataRet.RetCode = ""
            oDataRet.ErrorMessage = "OK!"
            oDataRet.IsOK = True

        Else
            Call SubMakeRetData(oDataRet, False, "PO号不能为空！")
        End If

    End Function

    ''' <summary>
    ''' Works like the Match4No handler, but the customer value is Base64-encoded with
    ''' SB_Base64Encode before it is put in the query string, while the UID stays as read from the
    ''' attributes.
    ''' </summary>
    Private Function HandleQryPalletByPltCustomerNo(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

        If oDataRecv.BarCode1Array.Length > 0 Then

            Dim strUID As String = oDataRecv.MakeGetAttPara("UID")

            oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_PalletRec.aspx?CustomerNo=" & G_objService.SB_Base64Encode(oDataRecv.BarCode1Array(0)) & "&UID=" & strUID

            oDataRet.ReturnID = -1
            oDataRet.RetCode = ""
            oDataRet.ErrorMessage = "OK!"
            oDataRet.IsOK = True

        Else
            Call SubMakeRetData(oDataRet, False, "存货方不能为空！")
        End If

    End Function

    Private Function HandleQryOutPalletByBoxBC(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

        If oDataRecv.BarCode1Array.Length > 0 Then

            ' Only the first 12 characters of the scan are compared: a scan of "ABCDEFGHIJKL99"
            ' searches for "ABCDEFGHIJKL". Quotes are doubled after truncation, so the SQL literal
            ' stays closed. When several rows match, only the first row of the recordset is used.
            Dim rsTemp = G_objService.DB_ExecSelectSQL("Select * From WMSOutPallet Where OutPalletBoxBarCode='" & Replace(Left(oDataRecv.BarCode1Array(0), 12), "'", "''") & "'")

            If Not rsTemp.EOF Then
                ' The out-pallet ID is used both as ReturnID and as MainKey in the page URL, and
                ' RetCode takes the stored barcode rather than the scanned one.
                Dim lPalletID As Integer = G_objService.SB_MyVal(rsTemp.Fields("OutPalletID").Value)

                Dim strUID As String = oDataRecv.MakeGetAttPara("UID")

                oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_OutPalletRec.aspx?MainKey=" & lPalletID & "&UID=" & strUID

                oDataRet.ReturnID = lPalletID
                oDataRet.RetCode = G_objService.SB_MyTrim(rsTemp.Fields("OutPalletBoxBarCode").Value)
                oDataRet.ErrorMessage = "OK!"
                oDataRet.IsOK = True

            Else
                ' The message repeats the full scanned value, not the 12-character prefix that was
                ' searched.
                Call SubMakeRetData(oDataRet, False, "为找条形码为" & oDataRecv.BarCode1Array(0) & "的外托盘信息")

            End If
        Else
            Call SubMakeRetData(oDataRet, False, "托盘条码不能为空！")

        End If

    End Function

    ''' <summary>
    ''' Resolves a location barcode to its LocationNo and opens the pallet list for that location.
    ''' Unlike the other lookups, this handler sets no ReturnID, and RetCode carries the location
    ''' number.
    ''' </summary>
    Private Function HandleQryPalletByLocation(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        If oDataRecv.BarCode1Array.Length > 0 Then

            Dim rsTemp = G_objService.DB_ExecSelectSQL("Select LocationNo From MTLocation Where BarCode='" & Replace(oDataRecv.BarCode1Array(0), "'", "''") & "'")

            If Not rsTemp.EOF Then
                Dim strLocationNo As String = G_objService.SB_MyTrim(rsTemp.Fields("LocationNo").Value)

                Dim strUID As String = oDataRecv.MakeGetAttPara("UID")

                oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_PalletList.aspx?LocationNo=" & strLocationNo & "&UID=" & strUID

                oDataRet.RetCode = strLocationNo
                oDataRet.ErrorMessage = "OK!"
                oDataRet.IsOK = True
            Else
                Call SubMakeRetData(oDataRet, False, "为找条形码为" & oDataRecv.BarCode1Array(0) & "的库位")

            End If
        Else
            Call SubMakeRetData(oDataRet, False, "库位条码不能为空！")

        End If

    End Function


    ''' <summary>
    ''' lType 0 opens HD_WMS_PalletRec, and any other value opens HD_WMS_PalletRecCombine. The join
    ''' to WMSInMain means a pallet is found only when its inbound main exists, and only while the
    ''' pallet's OverFlag is 0.
    ''' </summary>
    Private Function HandleQryPallet(ByVal lType As Integer, ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

        If oDataRecv.BarCode1Array.Length > 0 Then

            Dim rsTemp = G_objService.DB_ExecSelectSQL("Select PalletID,PalletBarCode,WMSInMain.ConfirmFlag From WMSPallet,WMSInMain Where WMSPallet.InMainID=WMSInMain.InMainID And WMSPallet.OverFlag=0 And PalletBarCode='" & Replace(oDataRecv.BarCode1Array(0), "'", "''") & "'")

            If Not rsTemp.EOF Then


                ' Only pallets whose inbound main has ConfirmFlag of 1 or more go on. This is the
                ' reverse of HandleSplitInItem, which refuses items whose main is already
                ' confirmed.
                If G_objService.SB_MyVal(rsTemp.Fields("ConfirmFlag").Value) < 1 Then
                    Call SubMakeRetData(oDataRet, False, "入库未完成，不可操作！")
                    Return False
                End If

                Dim lPalletID As Integer = G_objService.SB_MyVal(rsTemp.Fields("PalletID").Value)

                Dim strUID As String = oDataRecv.MakeGetAttPara("UID")

                If lType = 0 Then
                    oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_PalletRec.aspx?MainKey=" & lPalletID & "&UID=" & strUID
                Else
                    oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_PalletRecCombine.aspx?MainKey=" & lPalletID & "&UID=" & strUID
                End If

                oDataRet.ReturnID = lPalletID
                oDataRet.RetCode = G_objService.SB_MyTrim(rsTemp.Fields("PalletBarCode").Value)
                oDataRet.ErrorMessage = "OK!"
                oDataRet.IsOK = True


            Else
                Call SubMakeRetData(oDataRet, False, "为找条形码为" & oDataRecv.BarCode1Array(0) & "的托盘信息")

            End If
        Else
            Call SubMakeRetData(oDataRet, False, "托盘条码不能为空！")
            Return False
        End If


    End Function

    ''' <summary>
    ''' Splits ScanCount units off an inbound item with goods state ScanClass. It checks the request
    ''' values, then checks the item's main and unpalletised quantity in the database, then hands
    ''' the work to WMSInItem.MakeInItemSeperate.
    ''' </summary>
    Public Function HandleSplitInItem(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

        Dim lInItemID As Integer
        Dim cScanCount As Decimal
        Dim iScanClass As Integer
        Dim allOBJs(10) As String
        Dim retArray(10) As String
        Dim Index As Integer
        For Index = 0 To retArray.GetLength(0) - 1
            allOBJs(Index) = ""
            retArray(Index) = ""
        Next
        Dim strLastBarCode As String = ""
        Dim objInItem As WMSInItem
        Dim strSQL As String
        Dim rsTemp As ADODB.Recordset

        cScanCount = G_objService.SB_MyVal(oDataRecv.ScanCount)

        If cScanCount <= 0 Then
            Call SubMakeRetData(oDataRet, False, "拆分件数不能为空！")
            Return False
        End If

        iScanClass = G_objService.SB_MyVal(oDataRecv.ScanClass)

        ' ScanClass 0 is accepted, and only negative values are rejected.
        If iScanClass < 0 Then
            Call SubMakeRetData(oDataRet, False, "货物状态不能为空！")
            Return False
        End If

        lInItemID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InItemID"))
        If lInItemID < 1 Then
            Call SubMakeRetData(oDataRet, False, "InItemID不能为空！")
            Return False
        End If

        ' UnPltQty is the item quantity minus what Fun_WMSQtyInItemPallet returns for that item.
        ' For example, InItemQty 100 with 60 palletised gives 40, so a split of 50 is refused and
        ' a split of 40 passes.
        strSQL = "Select WMSInMain.ConfirmFlag,(InItemQty-dbo.Fun_WMSQtyInItemPallet(WMSInItem.InItemID)) AS UnPltQty From WMSInItem ,WMSInMain " & _
            " Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInItem.InItemID=" & lInItemID


        rsTemp = G_objService.DB_ExecSelectSQL(strSQL)
        ' When no row matches the InItemID, both checks are skipped and the split is still
        ' attempted.
        If Not rsTemp.EOF Then
            If G_objService.SB_MyVal(rsTemp.Fields("ConfirmFlag").Value) > 0 Then
                Call SubMakeRetData(oDataRet, False, "已入库完成，不可操作！")
                Return False
            End If

            If cScanCount > G_objService.SB_MyVal(rsTemp.Fields("UnPltQty").Value) Then
                Call SubMakeRetData(oDataRet, False, "拆分件数不能大于未装托数量！")
                Return False
            End If

        End If

        objInItem = New WMSInItem
        objInItem.SetService(G_objService)

        ' Passes the new object's own cargo, code and style properties and a fixed date of
        ' 1900-01-01. A result above 0 counts as success; any other result returns
        ' objInItem.ErrorMessage as the failure text.
        If objInItem.MakeInItemSeperate(0, lInItemID, cScanCount, objInItem.InItemCargoNo, objInItem.InItemCodeNo, objInItem.InItemStyleNo, iScanClass, "1900-01-01") > 0 Then

            Call SubMakeRetData(oDataRet, True, "", "拆分货物成功！")
            Return True
        Else
            Call SubMakeRetData(oDataRet, False, "" & objInItem.ErrorMessage & "")
            Return False
        End If

    End Function

#Region "20180224物流扩展功能处理函数 START"

    ''' <summary>
    ''' Adds a scanned quantity for one material to an inbound pre-plan. BarCode1 selects the plan,
    ''' BarCode2 selects the material, and ScanCount is the quantity. A plan already linked to an
    ''' InMainID above 0 is refused. The plan item is found or created, a detail row is saved, and
    ''' an HTML summary of plan and booked quantities is returned.
    ''' </summary>
    Public Function HandleMakeInPreMatCheck(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        Dim Index As Integer
        Dim allOBJs(10) As String
        Dim retArray(10) As String
        ' Both arrays have 11 slots, indexes 0 to 10, and are cleared so that SubGetHTMLRet
        ' receives empty strings in every unused slot.
        For Index = 0 To retArray.GetLength(0) - 1
            allOBJs(Index) = ""
            retArray(Index) = ""
        Next
        Dim strLastBarCode As String = ""
        Dim objInItemDtl As WMSInItemDtl
        Dim objMaterial As MTMaterial
        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String
        Dim objPreItem As WMSInPreItem
        Dim lInQty As Integer
        Dim objPreItem1 As WMSInPreItem

        If oDataRecv.BarCode1Array.Length < 1 Then
            Call SubMakeRetData(oDataRet, False, "入库计划条码不能为空!")
            Return False
        End If
    
        If oDataRecv.BarCode2Array.Length < 1 Then
            Call SubMakeRetData(oDataRet, False, "商品条码不能为空!")
            Return False
        End If

        Dim lInPreMainID As Integer = -1
        Dim strMaterialNo As String = ""
        Dim lInPreItemID As Integer = -1

        objMaterial = New MTMaterial
        objMaterial.SetService(G_objService)

        strSQL = "Select InPreMainID,WMSInPreMain.InMainID From WMSInPreMain Where WMSInPreMain.InPreBarCode='" & Replace(oDataRecv.BarCode1Array(0), "'", "''") & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rsTemp.EOF Then
            lInPreMainID = G_objService.SB_MyVal(rsTemp.Fields("InPreMainID").Value)

            If G_objService.SB_MyVal(rsTemp.Fields("InMainID").Value) > 0 Then
                Call SubMakeRetData(oDataRet, False, "此入库计划已经实际入库，不可操作!")
                Return False

            End If
        Else
            Call SubMakeRetData(oDataRet, False, "未找到条码为" & oDataRecv.BarCode1Array(0) & "的入库计划!")
            Return False
        End If

        ' Only materials with ValidFlag=1 match. The material is then loaded so its name, style
        ' and code can fill a new plan item.
        strSQL = "Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialBarCode='" & Replace(oDataRecv.BarCode2Array(0), "'", "''") & "'"

        rsTemp = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rsTemp.EOF Then
            strMaterialNo = G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo").Value)
            objMaterial.LoadFromDB(strMaterialNo)
        Else
            Call SubMakeRetData(oDataRet, False, "未找到条码为" & oDataRecv.BarCode2Array(0) & "的商品信息!")
            Return False

        End If

        ' Reuses an existing plan item for this material in the plan. If there is none, it creates
        ' one with status 1, copies name, style and code from the material, and takes the new ID
        ' from InPreItemID after SaveToDB.
        strSQL = "Select InPreItemID From WMSInPreItem Where InPreMainID=" & lInPreMainID & " And InPreItemCargoNo='" & strMaterialNo & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rsTemp.EOF Then
            lInPreItemID = G_objService.SB_MyVal(rsTemp.Fields("InPreItemID").Value)
        Else
            objPreItem = New WMSInPreItem
            objPreItem.SetService(G_objService)
            objPreItem.InPreMainID = lInPreMainID
            objPreItem.InPreItemCargoNo = strMaterialNo
            objPreItem.InPreItemCargoName = objMaterial.MaterialNameC
            objPreItem.InPreItemStyleNo = objMaterial.CargoStyleNo
            objPreItem.InPreItemCodeNo = objMaterial.CargoCodeNo
            objPreItem.InPreItemStatus = 1
            objPreItem.SaveToDB()
            lInPreItemID = objPreItem.InPreItemID

        End If

        objInItemDtl = New WMSInItemDtl
        objInItemDtl.SetService(G_objService)

        objInItemDtl.InPreItemID = lInPreItemID
        objInItemDtl.DtlBarCode = ""
        objInItemDtl.DtlMKDate = Now()
        ' ScanCount is assigned directly as the detail quantity, with an empty DtlBarCode and the
        ' current time for both dates.
        objInItemDtl.DtlQty = oDataRecv.ScanCount
        objInItemDtl.MakingDate = Now()

        If objInItemDtl.SaveToDB Then

            objPreItem1 = New WMSInPreItem
            objPreItem1.SetService(G_objService)
            objPreItem1.LoadFromDB(lInPreItemID)

            lInQty = 0
            ' The sum includes the detail just saved. For example, with InPreItemQty 10, earlier
            ' details of 3 and a scan of 2, lInQty is 5 and the remaining line shows 5.
            rsTemp = G_objService.DB_ExecSelectSQL("Select Sum(DtlQty) As BarCodeQty From WMSInItemDtl Where InPreItemID=" & lInPreItemID)
            If Not rsTemp.EOF Then
                lInQty = G_objService.SB_MyVal(rsTemp.Fields("BarCodeQty").Value)
            End If
            allOBJs(0) = "货物名称: " & objPreItem1.InPreItemCargoName
            allOBJs(1) = "货物型号: " & objPreItem1.InPreItemStyleNo
            allOBJs(2) = "物料代码: " & objPreItem1.InPreItemCodeNo
            allOBJs(3) = "应入库数: " & objPreItem1.InPreItemQty
            allOBJs(4) = "已入库数: " & lInQty
            ' In VB, minus binds more tightly than &, so the difference is calculated before it is
            ' joined to the label.
            allOBJs(5) = "未入库数: " & objPreItem1.InPreItemQty - lInQty

            ' Six summary lines fill allOBJs. On success retArray stays empty, and on failure its
            ' first slot carries the detail object's error text.
            Call SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strLastBarCode, allOBJs, retArray), "", -1)
            Return True

        Else
            retArray(0) = objInItemDtl.ErrorMessage

            Call SubMakeRetData(oDataRet, False, "生成InItemDtl错误!", "", SubGetHTMLRet(strLastBarCode, allOBJs, retArray), "", -1)
            Return False

        End If

    End Function


    Public Function HandleMakeInItemDtlIn(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

    End Function

    Public Function HandleMakeInItemDtlOut(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

    End Function

#End Region

#Region "20180526"
    ''' <summary>
    ''' Counts one scanned unit of a material against a B2C order whose ExpressID arrives in
    ''' ScanCount. When the order's remaining quantity reaches zero, the express status is updated
    ''' and a log entry is written.
    ''' </summary>
    Public Function HandleB2CScanMaterial(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        Dim Index As Integer
        Dim allOBJs(10) As String
        Dim retArray(10) As String
        For Index = 0 To retArray.GetLength(0) - 1
            allOBJs(Index) = ""
            retArray(Index) = ""
        Next
        Dim strLastBarCode As String = ""
        Dim strSQL As String
        Dim rsTemp As ADODB.Recordset
        Dim strMaterial As String
        Dim iOld As Integer
        Dim iNew As Integer
        Dim strUpdate As String

        '订单和物流单必须至少一个有数据
        If oDataRecv.BarCode1.Length < 1 And oDataRecv.BarCode3.Length < 1 Then
            Call SubMakeRetData(oDataRet, False, "快递单条码和订单条码不能同时为空!")
            Return False
        End If

        If oDataRecv.BarCode2Array.Length < 1 Then
            Call SubMakeRetData(oDataRet, False, "商品条码不能为空!")
            Return False
        End If

        '判断订单条码是否有数据
        If G_objService.SB_MyVal(oDataRecv.ScanCount) < 1 Then
            Call SubMakeRetData(oDataRet, False, "订单条码没有匹配成功!")
            Return False
        End If

        '根据条码匹配快递物流数据
        strSQL = "Select MaterialNo From MTMaterial Where MTMaterial.MaterialBarCode='" & Replace(oDataRecv.BarCode2Array(0), "'", "''") & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rsTemp.EOF Then
            strMaterial = G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo").Value)
            ' The material number and the ExpressID must both match. If several rows match, only
            ' the first row is counted.
            strSQL = "Select OutPreItemID,OutPreItemQty,OutPreItemOutQty from WMSOutPreItem Where OutPreItemCargoNo='" & strMaterial & "' And WMSOutPreItem.ExpressID =" & G_objService.SB_MyVal(oDataRecv.ScanCount)
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL)
            If Not rsTemp.EOF Then
                ' Remaining equals ordered minus already out. For example, Qty 3 and OutQty 2 give
                ' 1, so the scan raises OutQty to 3, and a further scan of the same item gives 0
                ' and is refused.
                iOld = G_objService.SB_MyVal(rsTemp.Fields("OutPreItemQty").Value) - G_objService.SB_MyVal(rsTemp.Fields("OutPreItemOutQty").Value)
                If iOld > 0 Then
                    strSQL = "Update WMSOutPreItem Set OutPreItemOutQty=OutPreItemOutQty+1 Where WMSOutPreItem.OutPreItemID =" & rsTemp.Fields("OutPreItemID").Value
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then

                    End If
                Else
                    Call SubMakeRetData(oDataRet, False, "订单下此商品都已扫描，请检查!")
                    Return False
                End If
                iNew = 0
                ' After the increment, the remaining quantity is summed over all items of the
                ' order. A result of 0 means every item has been fully scanned.
                strSQL = "Select SUM(OutPreItemQty-OutPreItemOutQty) from WMSOutPreItem Where WMSOutPreItem.ExpressID =" & G_objService.SB_MyVal(oDataRecv.ScanCount)
                rsTemp = G_objService.DB_ExecSelectSQL(strSQL)
                If Not rsTemp.EOF Then
                    iNew = G_objService.SB_MyVal(rsTemp.Fields(0).Value)
                End If
                If iNew = 0 Then
                    '表示订单所有商品都已扫描完成
                    Call SubMakeRetData(oDataRet, True, "订单已成功验货完成!")
                    ' The OK parameter of 1 is added only on the scan that completes the order.
                    ' Ordinary successful scans reply with the plain message alone.
                    Call oDataRet.AddRetPara("OK", 1)
                    ' The status is 15 unless system value 21233 is positive, in which case it is
                    ' 25.
                    Dim iStatus As Integer = 15
                    If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21233)) > 0 Then
                        iStatus = 25
                    End If
                    strUpdate = "Update B2CExpress Set B2CStatus=" & iStatus & " Where B2CExpress.ExpressID=" & G_objService.SB_MyVal(oDataRecv.ScanCount)
                    G_objService.DB_ExecUpdateSQL(strUpdate)
                    '写订单日志
                    Call G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "所有商品扫描验货成功!", CInt(G_objService.SB_MyVal(oDataRecv.ScanCount)))

                Else
                    Call SubMakeRetData(oDataRet, True, "货物扫描成功!")

                End If

            Else
                Call SubMakeRetData(oDataRet, False, "订单不包括此商品，请检查!")
                Return False
            End If

        Else
            Call SubMakeRetData(oDataRet, False, "商品条码未找到对应的商品!")
            Return False
        End If

    End Function
    ''' <summary>
    ''' Records the weight of a B2C order. BarCode1 must be non-empty, but the order itself is
    ''' identified by ScanCount as the ExpressID. Status is set to 20, or to 25 when system value
    ''' 21234 is positive, together with the weight from ScanWT.
    ''' </summary>
    Public Function HandleB2CScanWeight(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

        Dim Index As Integer
        Dim allOBJs(10) As String
        Dim retArray(10) As String
        For Index = 0 To retArray.GetLength(0) - 1
            allOBJs(Index) = ""
            retArray(Index) = ""
        Next
        Dim strLastBarCode As String = ""
        Dim strSQL As String
        Dim rsTemp As ADODB.Recordset
        Dim lExpressID As Integer
        Dim iStatus As Integer
        Dim strAdd As String

        If oDataRecv.BarCode1.Length < 1 Then
            Call SubMakeRetData(oDataRet, False, "快递单条码不能为空!")
            Return False
        End If

        lExpressID = G_objService.SB_MyVal(oDataRecv.ScanCount)
        If lExpressID < 1 Then
            Call SubMakeRetData(oDataRet, False, "订单条码没有匹配成功!")
            Return False
        End If

        strSQL = "Select B2CStatus,B2CStockWt From B2CExpress Where B2CExpress.ExpressID =" & lExpressID
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rsTemp.EOF Then
            iStatus = 20
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21234)) > 0 Then
                iStatus = 25
            End If
            strAdd = ""
            ' CartLocateCode is changed only when exactly one BarCode2 value is sent. Zero values,
            ' or two or more, leave it unchanged.
            If oDataRecv.BarCode2Array.Length = 1 Then
                strAdd = ",CartLocateCode='" & Replace(oDataRecv.BarCode2Array(0), "'", "''") & "'"
            End If
            strSQL = "Update B2CExpress Set B2CStatus=" & iStatus & ",B2CStockWt=" & G_objService.SB_MyVal(oDataRecv.ScanWT) & strAdd & " Where ExpressID=" & lExpressID
            G_objService.DB_ExecUpdateSQL(strSQL)
            ' Script 98004 runs after the update and receives the express ID and the new status.
            Call SubExecScript(G_objService, 98004, lExpressID, iStatus)
            '写订单日志
            Call G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "订单称重成功，重量为" & oDataRecv.ScanWT & "KG!", lExpressID)
            Call SubMakeRetData(oDataRet, True, "订单称重成功!")

        Else
            Call SubMakeRetData(oDataRet, False, "未找到对应的订单!")
            Return False
        End If

    End Function

#End Region

End Class
