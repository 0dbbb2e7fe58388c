' Serves handheld scanner requests for warehouse work. HandlePrcMain reads the request's ScanType
' and routes it to one handler. Each handler checks the scanned barcodes and parameters, loads and
' updates warehouse records through G_objService, and fills the reply with SubMakeRetData.
' SetService must succeed first, because every handler reads G_objService for database access and
' value parsing. The handlers shown here register a batch number on an inbound item, record
' shortage, breakage and weight loss on it, and create pallets for it at a scanned location. Each
' successful reply carries an HTML summary that SubGetHTMLRet builds from two eleven-slot string
' arrays.
Imports CalvoBex
Imports CalvoBex.Basic
Imports SysPrtTemplet
Imports SysPrtTemplet.SysHandle
Imports RenveTor.CpyOrder
Partial Public Class WMSFunHandle
    Inherits SysBaseCargo 'CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Holds the last error text and is exposed read-only through ErrorMessage. HandleMakePallet
    ''' clears it, passes it to the pallet barcode checks, and sends it back in the reply when those
    ''' checks fail.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' Accepts the service only when its database is connected. Otherwise it returns False and
    ''' leaves G_objService as it was, so callers should check the result before dispatching any
    ''' request.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Returns the chosen handler's result. Some codes share a handler: 109 and 110 both call
    ''' HandleMakeInPreMatCheck. Codes 140 and 144 both call HandleQryPallet, with mode 0 for a
    ''' single pallet and mode 1 for the multi-pallet detail list.
    ''' </summary>
    Public Function HandlePrcMain(oDataRecv As SysHandleRecv, oDataRet As SysHandleSend) As Boolean
        Select Case oDataRecv.ScanType
            Case 100 '查询出入库产品信息
                Return HandleQryInMain(oDataRecv, oDataRet)
            Case 80  '入库完成头表
                Return HandleMakeToInMain(oDataRecv, oDataRet)
            Case 81  '入库图片
                Return HandleMakeScanPhoto(oDataRecv, oDataRet)
            Case 101 '生成托盘
                Return HandleMakePallet(oDataRecv, oDataRet)

            Case 102 '查询托盘条码
                Return HandleMakePalletBarCode(oDataRecv, oDataRet)

            Case 103 '拆分
                Return HandleSplitInItem(oDataRecv, oDataRet)

            Case 104 '上架
                Return HandleShelve(oDataRecv, oDataRet)
            Case 105
                Return HandleOPScanMatBarCode(oDataRecv, oDataRet)
            Case 106 '货损处理 
                Return HandleInItemLoss(oDataRecv, oDataRet)
            Case 107 '查询电子入库单,关联生成入库单
                Return HandleQryOBLIn(oDataRecv, oDataRet)
            Case 108 '按出库指令生成入库物料
                Return HandleMakeOBLInMatCheck(oDataRecv, oDataRet)
            Case 109 '生成退货入库物料
                Return HandleMakeInPreMatCheck(oDataRecv, oDataRet)
            Case 110 '生成退货入库物料
                Return HandleMakeInPreMatCheck(oDataRecv, oDataRet)
            Case 111 'InItem 的Match1No
                Return HandleInItemMatch1No(oDataRecv, oDataRet)
            Case 115  '自编码的【查询托盘条码】
                Return HandleMakePalletBarCodeExist(oDataRecv, oDataRet)
            Case 120 '查询出库主表
                Return HandleQryOutPreMain(oDataRecv, oDataRet)
            Case 85 '生成出库
                Return HandleMakeToOutMain(oDataRecv, oDataRet)
            Case 86 ' 出库完成头表
                Return HandleMakeScanPhotoOut(oDataRecv, oDataRet)

            Case 121 '按箱号筛选覆盖原出库物料列
                Return HandleOPAllocPlane(oDataRecv, oDataRet)
            Case 122 '出库容器类型检查
                Return HandleOPChkPallet(oDataRecv, oDataRet)
            Case 123 '根据出库箱形码生成出库托盘
                Return HandleOPMakeOutPallet(oDataRecv, oDataRet)
            Case 124  '通过输入库位或托盘条码生成出库托盘
                Return HandleOPMakeFromPallet(oDataRecv, oDataRet)
            Case 125  '直接出库包装托盘
                Return HandleOPMakeOutPltShelve(oDataRecv, oDataRet)
            Case 126  '出库复查
                Return HandleOPMakeOutPltCheck(oDataRecv, oDataRet)

            Case 127 '出库配载
                Return HandleOPAllocPalletCon(oDataRecv, oDataRet)
            Case 128 '出库配货
                Return HandleOPAllocInItemDtl(oDataRecv, oDataRet)
            Case 129 '出库扫描
                Return HandleOPAllocPalletDtlCon(oDataRecv, oDataRet)
            Case 130 ' 盘点
                Return HandleQryInvent(oDataRecv, oDataRet)
            Case 131 ' 盘点
                Return HandleInventPallet(oDataRecv, oDataRet)
            Case 132 ' 盘点明细
                Return HandleInventPalletDtl(oDataRecv, oDataRet)
            Case 133 '盘点
                Return HandleInventByInItemDtl(oDataRecv, oDataRet)
            Case 8020 '生成新托盘的检查
                Return HandleOPCheckNewPalletBarCode(oDataRecv, oDataRet)
            Case 8021 '原托盘的检查
                Return HandleOPCheckPalletBarCode(oDataRecv, oDataRet)
            Case 8022 '原托盘内物料交换
                Return HandleOPMakePalletExChange(oDataRecv, oDataRet)
            Case 140 'OPQryPallet 查询单托盘
                Return HandleQryPallet(0, oDataRecv, oDataRet)
            Case 141 'OPCheckPltMove 原托盘转新托盘单Ｂox
                Return HandleOPMovePallet(oDataRecv, oDataRet)
            Case 142 'OPMovePalletDtl 扫描物料移动托盘
                Return HandleOPMovePalletDtl(oDataRecv, oDataRet)
            Case 143 'OPMovePltMulti 单托盘合并多个托盘
                Return HandleOPMovePltMulti(oDataRecv, oDataRet)
            Case 144 'OPQryPalletDb 多托盘详细物料列表
                Return HandleQryPallet(1, oDataRecv, oDataRet)
            Case 145 'OPPalletDtlCon 多托盘详细物料合并
                Return HandleOPPalletDtlCombine(oDataRecv, oDataRet)
            Case 146 'OPPalletMi6 多托盘合并
                Return HandleOPPalletCombine(oDataRecv, oDataRet)
            Case 147  '移库
                Return HandleOpMoveItemDtl(oDataRecv, oDataRet)
            Case 150  '【新】移库单托盘建立
                Return HandleQryPalletByLocation(oDataRecv, oDataRet)
            Case 151  '【新】移库通过原托盘条码查询托盘
                Return HandleQryPalletByPltBC(oDataRecv, oDataRet)
            Case 152  '【新】移库通过货物型号查询托盘
                Return HandleQryPalletByPltStyleNo(oDataRecv, oDataRet)
            Case 153  '【新】移库通过Match4No查询托盘
                Return HandleQryPalletByPltMatch4No(oDataRecv, oDataRet)
            Case 154  '【新】移库通过客户编号查询托盘
                Return HandleQryPalletByPltCustomerNo(oDataRecv, oDataRet)
            Case 157 '移库--出库单箱号生成托盘
                Return HandleQryOutPalletByBoxBC(oDataRecv, oDataRet)
            Case 500 '入库预落高柜
                Return HandleMakeInItemDtlIn(oDataRecv, oDataRet)
            Case 501 '入库预落高柜
                Return HandleMakeInItemDtlOut(oDataRecv, oDataRet)
            Case 511  '出库面单检定
            Case 8000
                Return HandleB2CScanMaterial(oDataRecv, oDataRet)
            Case 8001
            Case 8005
                Return HandleB2CScanWeight(oDataRecv, oDataRet)
            Case 8006
                Return HandleB2CScanOut(oDataRecv, oDataRet)
            Case 8007
                Return HandleB2CScanPallet(oDataRecv, oDataRet)
            Case 8010
                Return HandleB2CScanQty(oDataRecv, oDataRet)
            Case Else
                ' The error text includes the received ScanType, so the handheld shows which
                ' operation code was not recognised.
                SubMakeRetData(oDataRet, False, "未找到操作类型为" & oDataRecv.ScanType & "的手持机操作!")
                Return False
        End Select

        Return False
    End Function
    ''' <summary>
    ''' Stores the first scanned BarCode1 value as the inbound item's batch number (InItemMatch1No)
    ''' and ignores any further scanned values. The item is loaded by the InItemID attribute,
    ''' changed and saved. A load or save failure replies with the item's own ErrorMessage.
    ''' </summary>
    Public Function HandleInItemMatch1No(oDataRecv As SysHandle.SysHandleRecv, oDataRet As SysHandleSend) As Boolean
        Dim sngArray(10) As String
        Dim strArray(10) As String
        Dim i As Integer
        Dim strHtml As String = ""
        ' Dim (10) gives eleven slots, numbered 0 to 10. Each slot is set to an empty string so
        ' that unused rows passed to SubGetHTMLRet are not Nothing.
        For i = 0 To strArray.GetLength(0) - 1
            sngArray(i) = ""
            strArray(i) = ""
        Next
        Dim lngInItemID As Integer
        lngInItemID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InItemID"))
        ' Any InItemID below 1 is rejected before the database is touched.
        If lngInItemID < 1 Then
            SubMakeRetData(oDataRet, False, "InItemID不能为空!")
            Return False
        End If
        If oDataRecv.BarCode1Array.Length <= 0 Then
            SubMakeRetData(oDataRet, False, "批号不能为空!")
            Return False
        End If
        Dim bllSaveFlag As Boolean = False
        Dim objInItem As WMSInItem
        objInItem = New WMSInItem
        objInItem.SetService(G_objService)
        bllSaveFlag = objInItem.LoadFromDB(lngInItemID)
        ' The batch number is set only when the load succeeded. A failed load falls through to the
        ' error branch with bllSaveFlag still False.
        If bllSaveFlag = True Then
            objInItem.InItemMatch1No = oDataRecv.BarCode1Array(0).ToString
            bllSaveFlag = objInItem.SaveToDB
        End If
        If bllSaveFlag = True Then
            sngArray(0) = "批号登记成功！"
            sngArray(1) = "货物名称: " & objInItem.InItemCargoName
            sngArray(2) = "批 号: " & objInItem.InItemMatch1No
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strHtml, sngArray, strArray))
            Return True
        Else
            SubMakeRetData(oDataRet, False, objInItem.ErrorMessage)
            Return False
        End If
    End Function
    ''' <summary>
    ''' Records shortage, breakage and weight loss on one inbound item, checks them against the
    ''' item's package counts, appends a text summary to its note, and saves it. The reply lists the
    ''' stored values.
    ''' </summary>
    Public Function HandleInItemLoss(oDataRecv As SysHandle.SysHandleRecv, oDataRet As SysHandleSend) As Boolean
        Dim sngArray(10) As String
        Dim strArray(10) As String
        Dim i As Integer
        Dim strHtml As String = ""
        For i = 0 To strArray.GetLength(0) - 1
            sngArray(i) = ""
            strArray(i) = ""
        Next
        Dim lngInItemID As Integer
        Dim decInItemQty As Decimal '少箱件数
        Dim decInItemBrokenQty As Decimal '破损件数
        Dim decInItemActualLossQty As Decimal '损耗重量
        Dim bllSaveFlag As Boolean
        Dim objInItem As WMSInItem
        Dim strPackageNo As String
        Dim strTempSQL As String
        Dim rsTemp As ADODB.Recordset
        lngInItemID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InItemID"))
        If lngInItemID < 1 Then
            SubMakeRetData(oDataRet, False, "InItemID不能为空!")
            Return False
        End If
        decInItemQty = 0
        decInItemBrokenQty = 0
        decInItemActualLossQty = 0
        strPackageNo = ""
        ' BarCode1 carries the loss weight and BarCode2 the broken package count. Each is optional
        ' and stays 0 when not scanned, but a non-numeric value stops the request.
        If oDataRecv.BarCode1Array.Length > 0 Then
            If IsNumeric(oDataRecv.BarCode1Array(0).Trim) = True Then
                decInItemActualLossQty = G_objService.SB_MyVal(oDataRecv.BarCode1Array(0).Trim())
            Else
                SubMakeRetData(oDataRet, False, "损耗重量格式错误，请重输!")
                Return False
            End If
        End If
        If oDataRecv.BarCode2Array.Length > 0 Then
            If IsNumeric(oDataRecv.BarCode2Array(0).Trim) = True Then
                decInItemBrokenQty = G_objService.SB_MyVal(oDataRecv.BarCode2Array(0).Trim())
            Else
                SubMakeRetData(oDataRet, False, "破损件数格式错误，请重输!")
                Return False
            End If
        End If
        ' ScanCount carries the short package count. Negative values are rejected, and zero means
        ' no packages are short.
        If G_objService.SB_MyVal(oDataRecv.ScanCount) >= 0 Then
            decInItemQty = G_objService.SB_MyVal(oDataRecv.ScanCount)
        Else
            SubMakeRetData(oDataRet, False, "少件数格式错误，请重输!")
            Return False
        End If

        objInItem = New WMSInItem
        objInItem.SetService(G_objService)
        bllSaveFlag = objInItem.LoadFromDB(lngInItemID)
        If bllSaveFlag = True Then
            ' These fields are set on the loaded item before the range checks below. When a check
            ' fails, the method returns without calling SaveToDB, so the stored record is left
            ' unchanged.
            objInItem.InItemLossQty = decInItemQty
            ' Short weight is short packages times quantity per package; for example, 3 short at
            ' 20 per package gives 60.
            objInItem.InItemLossWt = objInItem.InItemLossQty * objInItem.InQtyPerPackage
            objInItem.InItemBrokenQty = decInItemBrokenQty
            ' The guard prevents division by zero; with a zero per-package quantity,
            ' InItemActualLossQty keeps its loaded value. Otherwise the loss is rounded up to
            ' whole packages: a loss of 25 at 10 per package gives 3.
            If objInItem.InQtyPerPackage > 0 Then
                objInItem.InItemActualLossQty = Math.Ceiling(decInItemActualLossQty / objInItem.InQtyPerPackage)
            End If
            objInItem.InItemActualLossWt = decInItemActualLossQty
            If decInItemBrokenQty > objInItem.InPackageQty Then
                SubMakeRetData(oDataRet, False, "破损件数不能大于入库件数!")
                Return False
            End If
            If decInItemQty > objInItem.InPackageQty Then
                SubMakeRetData(oDataRet, False, "少件数不能大于入库件数!")
                Return False
            End If
            ' Loss weight may not exceed the weight of the broken packages. For example, 2 broken
            ' at 10 per package allows at most 20, so a loss of 25 is refused.
            If decInItemActualLossQty > (decInItemBrokenQty * objInItem.InQtyPerPackage) Then
                SubMakeRetData(oDataRet, False, "损耗重量不能大于破损重量!")
                Return False
            End If
            '包装为可选 解开货损不需要必须附属包装
            If oDataRecv.BarCode3Array.Length > 0 Then
                ' The optional BarCode3 value is a package remember code. It is looked up in
                ' MTPackage to get the PackageNo stored on the item, with single quotes doubled so
                ' the value stays inside the SQL string literal.
                strPackageNo = oDataRecv.BarCode3Array(0).Trim
                strTempSQL = "Select PackageNo From  MTPackage Where RemberCode='" & strPackageNo.Replace("'", "''") & "'"
                rsTemp = G_objService.DB_ExecSelectSQL(strTempSQL, False)
                If rsTemp.EOF = False Then
                    objInItem.PackageNo = G_objService.SB_MyTrim(rsTemp.Fields("PackageNo").Value)
                Else
                    SubMakeRetData(oDataRet, False, "包装类型错误,未找到此包装类型!")
                    Return False
                End If
            End If
            ' Appends a summary of the non-zero amounts to the note, separated by ";" from any
            ' existing note text. Each part ends in a comma.
            If objInItem.InItemLossQty > 0 Or objInItem.InItemBrokenQty > 0 Or objInItem.InItemActualLossWt > 0 Then
                If objInItem.InItemNote.Length > 0 Then
                    objInItem.InItemNote = objInItem.InItemNote & ";"
                End If
                If objInItem.InItemLossQty > 0 Then
                    objInItem.InItemNote = objInItem.InItemNote & "少" & objInItem.InItemLossQty & "件,"
                End If
                If objInItem.InItemBrokenQty > 0 Then
                    objInItem.InItemNote = objInItem.InItemNote & "破" & objInItem.InItemBrokenQty & "件,"
                End If
                If objInItem.InItemActualLossWt > 0 Then
                    objInItem.InItemNote = objInItem.InItemNote & "损耗" & objInItem.InItemActualLossWt & "公斤,"
                End If
                ' The condition above ensures at least one part was added, so a trailing comma
                ' exists. Removing the last comma leaves, for example, "old;少2件,破1件".
                objInItem.InItemNote = objInItem.InItemNote.Remove(objInItem.InItemNote.LastIndexOf(","), 1)
            End If
            ' Unless IgnoreFlag is set, InItemQty is rebuilt from InItemQtyVirtual1 rather than
            ' reduced from its current value. For example, 100 with a short weight of 60 and a
            ' loss of 5 gives 35. InPackageQty, by contrast, is reduced from its current value by
            ' the short count.
            If oDataRecv.IgnoreFlag <= 0 Then
                If objInItem.InItemQtyVirtual1 > 0 Then
                    objInItem.InItemQty = objInItem.InItemQtyVirtual1 - objInItem.InItemLossWt - objInItem.InItemActualLossWt
                    objInItem.InPackageQty = objInItem.InPackageQty - objInItem.InItemLossQty
                End If
            End If
            bllSaveFlag = objInItem.SaveToDB
        End If
        ' The reply shows the values as stored on the item after the save, not the raw scanned
        ' input.
        If bllSaveFlag = True Then
            sngArray(0) = "货损记录成功！"
            sngArray(1) = "货物名称: " & objInItem.InItemCargoName
            sngArray(2) = "批 号: " & objInItem.InItemMatch1No
            sngArray(3) = "损耗重量: " & objInItem.InItemActualLossWt
            sngArray(4) = "破损件数: " & objInItem.InItemBrokenQty
            sngArray(5) = "少件数: " & objInItem.InItemLossQty
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strHtml, sngArray, strArray))
            Return True
        Else
            SubMakeRetData(oDataRet, False, objInItem.ErrorMessage)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Creates one pallet for each scanned BarCode1 value for the inbound item, each holding
    ''' ScanCount pieces, at the location scanned in BarCode2. Checks run in this order: both
    ''' barcodes present, each barcode valid, no duplicates in the scan, positive count, valid
    ''' InItemID, then pallet uniqueness or an existing pallet when mixing, then quantity against
    ''' both the order and what is already palletised.
    ''' </summary>
    Private Function HandleMakePallet(oDataRecv As SysHandle.SysHandleRecv, oDataRet As SysHandleSend) As Boolean
        Dim sngArray(10) As String
        Dim strArray(10) As String
        Dim i As Integer
        Dim strHtml As String = ""
        For i = 0 To strArray.GetLength(0) - 1
            sngArray(i) = ""
            strArray(i) = ""
        Next

        If oDataRecv.BarCode1Array.Length < 1 Or oDataRecv.BarCode2Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "托盘条码和库位条码不能为空!")
            Return False
        End If

        Dim strTmp As String

        Dim strPalletBarCode As String, strLocationNo As String
        Dim lngInItemID As Integer, lngPalletID As Integer
        Dim decNeedCount As Decimal
        Dim blnMakeFlag As Boolean
        Dim i1, i2 As Integer
        Dim decScannerCount As Decimal

        strTmp = ""


        ' A BarCode3 value is a bundle number passed to MakePallet. It is allowed only when a
        ' single pallet barcode is scanned.
        If oDataRecv.BarCode3Array.Length > 0 Then
            If oDataRecv.BarCode1Array.Length > 1 Then
                SubMakeRetData(oDataRet, False, "扫描捆号托盘条码只能一个!")
                Return False
            End If
            strTmp = Trim(oDataRecv.BarCode3Array(0))
        End If

        Dim rs As ADODB.Recordset
        strErrorMsg = ""
        ' All barcodes are checked before any pallet is made, so one bad barcode rejects the whole
        ' scan.
        For i1 = 0 To oDataRecv.BarCode1Array.Length - 1
            strPalletBarCode = oDataRecv.BarCode1Array(i1)
            If modWMSCheck.SubIsPalletBarCode(G_objService, strPalletBarCode, strErrorMsg) = False Then
                SubMakeRetData(oDataRet, False, strErrorMsg)
                Return False
            End If
        Next
        ' Each entry is compared only with the entries after it. For example, the scan A,B,A fails
        ' at i1=0, i2=2.
        For i1 = 0 To oDataRecv.BarCode1Array.Length - 1
            strPalletBarCode = oDataRecv.BarCode1Array(i1)
            For i2 = i1 + 1 To oDataRecv.BarCode1Array.Length - 1
                If strPalletBarCode = oDataRecv.BarCode1Array(i2) Then
                    SubMakeRetData(oDataRet, False, "扫描的条码内部有重复!")
                    Return False
                End If
            Next
        Next

        decScannerCount = G_objService.SB_MyVal(oDataRecv.ScanCount)

        ' The per-pallet count must be positive, because it becomes each pallet's PalletInCount
        ' and is multiplied by the pallet count in the quantity checks.
        If decScannerCount <= 0 Then
            SubMakeRetData(oDataRet, False, "件数不能为空!")
            Return False
        End If

        lngInItemID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InItemID"))
        If lngInItemID < 1 Then
            SubMakeRetData(oDataRet, False, "InItemID不能为空!")
            Return False
        End If
        lngPalletID = -1
        ' With IgnoreFlag set, the scan adds to an existing pallet: its PalletID is looked up and
        ' passed to MakePallet. Otherwise lngPalletID stays -1 and the barcodes must pass
        ' SubCheckPalletBarCodeUnique; a failure reply uses strErrorMsg.
        If oDataRecv.IgnoreFlag > 0 Then
            '混托理货,扫描一个已有的Pallet
            If oDataRecv.BarCode1Array.Length > 1 Then
                SubMakeRetData(oDataRet, False, "混托只能一个托盘条码!")
                Return False
            End If
            rs = G_objService.DB_ExecSelectSQL("Select PalletID From WMSPallet Where PalletBarCode='" & oDataRecv.BarCode1Array(0).Replace("'", "''") & "'", False)
            If rs.EOF = False Then
                lngPalletID = G_objService.SB_MyVal(rs.Fields("PalletID").Value)
            Else
                SubMakeRetData(oDataRet, False, "混托未找到已有的托盘!")
                Return False
            End If
        Else
            If SubCheckPalletBarCodeUnique(oDataRecv.BarCode1Array) = False Then
                SubMakeRetData(oDataRet, False, strErrorMsg)
                Return False
            End If
        End If

        Dim objInItem As WMSInItem
        objInItem = New WMSInItem
        objInItem.SetService(G_objService)
        blnMakeFlag = objInItem.LoadFromDB(lngInItemID)
        If blnMakeFlag = False Then
            SubMakeRetData(oDataRet, False, "InItem装载错误!")
            Return False
        End If
        ' decNeedCount is the number of pallets. The first check compares the total against the
        ' ordered quantity, so 3 pallets of 50 against an order of 120 fails.
        decNeedCount = oDataRecv.BarCode1Array.Length
        If decNeedCount > 0 Then
            If decScannerCount * decNeedCount > objInItem.InItemQty Then
                SubMakeRetData(oDataRet, False, "托盘扫描总入库量不能超过订单入库量!")
                Return False
            End If
        End If

        Dim decMakePltQty As Decimal = 0
        Dim sqlTemp As String
        ' Sums the quantity already on pallets for this item. The join to WMSPallet means only
        ' detail rows whose pallet still exists are counted.
        sqlTemp = "Select SUM(PalletInCount) AS MakePltQty From WMSPalletDtl,WMSPallet Where WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSPalletDtl.InItemID=" & lngInItemID

        rs = G_objService.DB_ExecSelectSQL(sqlTemp, False)
        If rs.EOF = False Then
            decMakePltQty = CDec(G_objService.SB_MyVal(rs.Fields("MakePltQty").Value))
        End If

        ' The scan count times the number of pallets is compared with what is not yet on any
        ' pallet. For example 200 ordered with 120 already palletised allows at most 80.
        If decScannerCount * decNeedCount > (objInItem.InItemQty - decMakePltQty) Then
            SubMakeRetData(oDataRet, False, "件数错误,不能超过" & (objInItem.InItemQty - decMakePltQty) & "!")
            Return False
        End If

        Dim objLocation As MTLocation
        strLocationNo = ""

        objLocation = New MTLocation
        objLocation.SetService(G_objService)
        ' The location is looked up by its upper-cased barcode. An unknown location is not an
        ' error; it leaves strLocationNo empty for MakePallet.
        If oDataRecv.BarCode2Array.Length > 0 Then
            If objLocation.LoadFromDBByBarCode(oDataRecv.BarCode2Array(0).ToUpper) = True Then
                strLocationNo = objLocation.LocationNo
            End If
        End If

        Dim objPallet As WMSPallet
        objPallet = New WMSPallet
        objPallet.SetService(G_objService)
        blnMakeFlag = False
        Dim i5 As Integer
        i5 = 0
        ' Each barcode is made into a pallet separately. Failures are collected in strArray(0)
        ' while the loop continues, so the result is True if at least one pallet was made.
        For i2 = 0 To oDataRecv.BarCode1Array.Length - 1
            strPalletBarCode = oDataRecv.BarCode1Array(i2)
            If objPallet.MakePallet(lngPalletID, lngInItemID, strPalletBarCode, decScannerCount, 1, strLocationNo, 0, oDataRecv.UID, "", 0, strTmp) = True Then
                i5 = i5 + 1
                blnMakeFlag = True
            Else
                strArray(0) = strArray(0) & "条码" & strPalletBarCode & "没有生成成功!" & objPallet.ErrorMessage
            End If
        Next i2
        If blnMakeFlag = True Then

            Dim decExistQty As Integer
            decExistQty = 0
            ' Re-reads the palletised total after creation, this time over all detail rows for the
            ' item, for the reply's done and remaining figures. For example, 200 ordered with 150
            ' on pallets shows 50 remaining.
            rs = G_objService.DB_ExecSelectSQL("Select Isnull(Sum(PalletInCount),0) As PalletQty From WMSPalletDtl Where InItemID=" & lngInItemID, False)
            If rs.EOF = False Then
                decExistQty = G_objService.SB_MyVal(rs.Fields("PalletQty").Value)
            End If

            Dim objMaterial As MTMaterial
            objMaterial = New MTMaterial
            objMaterial.SetService(G_objService)
            ' The material is loaded only to show its barcode in the reply, and its load result is
            ' not checked.
            objMaterial.LoadFromDB(objInItem.InItemCargoNo)

            sngArray(0) = "扫托盘数: " & i5
            sngArray(1) = "货物名称: " & objInItem.InItemCargoName
            sngArray(2) = "商品条码: " & objMaterial.MaterialBarCode
            sngArray(3) = "货物型号: " & objInItem.InItemStyleNo
            sngArray(4) = "物料代码: " & objInItem.InItemCodeNo
            sngArray(5) = "应入库数: " & objInItem.InItemQty
            sngArray(6) = "已入库数: " & decExistQty
            sngArray(7) = "未入库数: " & (objInItem.InItemQty - decExistQty)
            sngArray(8) = "已冻结数: " & objInItem.InItemFreezePCS
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strHtml, sngArray, strArray))
            Return True
        Else
            ' When no pallet was made, the reply still carries the HTML with the failures for each
            ' barcode gathered in strArray(0).
            SubMakeRetData(oDataRet, False, "生成托盘错误!", "", SubGetHTMLRet(strHtml, sngArray, strArray))
            Return False
        End If
    End Function
End Class
