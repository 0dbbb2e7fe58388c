' Carries out warehouse operations requested by handheld scanners and fills in the reply the
' scanner shows. HandlePrcMain picks a handler from the request's ScanType. Each handler checks
' the scanned barcode arrays, ScanCount and named attribute parameters, reads and writes the
' database through G_objService, and reports through SubMakeRetData, often with an HTML table that
' SubGetHTMLRet builds from two eleven-slot message arrays. Lookup handlers change no data and
' instead reply with a page URL for the record they find. The class-level strErrorMsg is shared:
' helpers such as SubCheckPalletBarCodeUnique write it and the calling handler then sends it back,
' so its text only means something right after such a call.
Imports ADODB
Imports Fennoza.CalvoBex
Imports Fennoza.SysPrtTemplet


''' <summary>
''' Every handler works through G_objService, so SetService must have returned True before requests
''' are dispatched. Apart from strErrorMsg, the class keeps no state between requests; each handler
''' builds its own WMS objects and message arrays.
''' </summary>
Public Class WMSFunHandle
    Inherits SysBaseCargo
    ''' <summary>
    ''' Last error text, shared across calls and readable through ErrorMessage. HandleMakePalletJC,
    ''' HandleOPAllocInItemDtl, HandleOPAllocPalletDtlCon, HandleInventPallet and
    ''' HandleInventPalletDtl declare a local array with this same name, which hides the field
    ''' inside those methods, so they never change it.
    ''' </summary>
    Private strErrorMsg As String = ""
#Region "对象及通用接口"
    ''' <summary>
    ''' Accepts the service only when DB_IsConnect reports a live connection. On False, whatever
    ''' G_objService held before stays in place, so the caller has to check the result before
    ''' sending requests.
    ''' </summary>
    Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the current strErrorMsg text, which comes from whichever helper or handler wrote it
    ''' last. Not every handler resets it, so read it right after the failing call it belongs to.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

#End Region
    '基础数据操作主函数--------------------------------------------------------
#Region "手持机接口函数"
    ''' <summary>
    ''' Routes one scanner request by ScanType to its handler and returns that handler's result.
    ''' Some codes share a handler: 109 and 110 both run HandleMakeInPreMatCheck, and 140 and 144
    ''' both run HandleQryPallet, with 0 or 1 choosing which pallet page the reply links to.
    ''' </summary>
    Public Function HandlePrcMain(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        Select Case (oDataRecv.ScanType)
            Case 100 '入库计划
                Return HandleQryInMain(oDataRecv, oDataRet)
            Case 101 '托盘装托 整托入库（通过入库单）
                Return HandleMakePallet(oDataRecv, oDataRet)
            Case 102
                Return HandleMakePalletBarCode(oDataRecv, oDataRet)
            Case 103 '拆分入库计划明细
                Return HandleSplitInItem(oDataRecv, oDataRet)
            Case 104 '上架
                Return HandleShelve(oDataRecv, oDataRet)
            Case 105 '逐件入库
                Return HandleOPScanMatBarCode(oDataRecv, oDataRet)
            Case 107
                Return HandleQryOBLIn(oDataRecv, oDataRet)
            Case 108
                Return HandleMakeOBLInMatCheck(oDataRecv, oDataRet)
            Case 109
                Return HandleMakeInPreMatCheck(oDataRecv, oDataRet)
            Case 110 ''入库整托
                Return HandleMakeInPreMatCheck(oDataRecv, oDataRet)
            Case 111
                Return HandleMakeBoxIn(oDataRecv, oDataRet)
            Case 120 '配货
                Return HandleQryOutPreMain(oDataRecv, oDataRet)
            Case 121
                Return HandleOPAllocPlane(oDataRecv, oDataRet)
            Case 122 '验货
                Return HandleOPChkPallet(oDataRecv, oDataRet)
            Case 123
                Return HandleOPMakeOutPallet(oDataRecv, oDataRet)
            Case 124
                Return HandleOPMakeFromPallet(oDataRecv, oDataRet)
            Case 125
                Return HandleOPMakeOutPltShelve(oDataRecv, oDataRet)
            Case 126
                Return HandleOPMakeOutPltCheck(oDataRecv, oDataRet)
            Case 127 '出库装箱配货
                Return HandleOPAllocPalletCon(oDataRecv, oDataRet)
            Case 128
                Return HandleOPAllocInItemDtl(oDataRecv, oDataRet)
            Case 129 '托盘整托出库装箱配货
                Return HandleOPAllocPalletDtlCon(oDataRecv, oDataRet)
            Case 130 '盘点
                Return HandleQryInvent(oDataRecv, oDataRet)  '根据盘点Barcode查找盘点单
            Case 131 '托盘方式进行盘点
                Return HandleInventPallet(oDataRecv, oDataRet)
            Case 132
                Return HandleInventPalletDtl(oDataRecv, oDataRet)
            Case 133 '逐件盘点（通过入库明细进行盘点）
                Return HandleInventByInItemDtl(oDataRecv, oDataRet)
            Case 140 '查找托盘
                Return HandleQryPallet(0, oDataRecv, oDataRet)
            Case 141 '托盘移位
                Return HandleOPMovePallet(oDataRecv, oDataRet)
            Case 142 '托盘移位
                Return HandleOPMovePalletDtl(oDataRecv, oDataRet)
            Case 144
                Return HandleQryPallet(1, oDataRecv, oDataRet)
            Case 145 '拆托合并
                Return HandleOPPalletDtlCombine(oDataRecv, oDataRet)
            Case 146 '整托合并
                Return HandleOPPalletCombine(oDataRecv, oDataRet)
            Case 147
                Return HandleOpMoveItemDtl(oDataRecv, oDataRet)
            Case 150 '根据库位查找托盘
                Return HandleQryPalletByLocation(oDataRecv, oDataRet)
            Case 151 '根据托盘条码扫描信息
                Return HandleQryPalletByPltBC(oDataRecv, oDataRet)
            Case 157 '根据箱子条码查询托盘信息
                Return HandleQryOutPalletByBoxBC(oDataRecv, oDataRet)
            Case 500
                Return HandleMakeInItemDtlIn(oDataRecv, oDataRet)
            Case 501
                Return HandleMakeInItemDtlOut(oDataRecv, oDataRet)
            Case 511
            Case 8000
                Return HandleB2CScanMaterial(oDataRecv, oDataRet)  '商品验货 
            Case 8001 '货物入库
            Case 8005 '快速称重
                Return HandleB2CScanWeight(oDataRecv, oDataRet)  '商品称重
            Case 8006
                Return HandleB2CScanOut(oDataRecv, oDataRet)
            Case 8007 '快递单装托
                Return HandleB2CScanPallet(oDataRecv, oDataRet)  '快递单装托
            Case 8010
                Return HandleB2CScanQty(oDataRecv, oDataRet)
            Case Else
                ' A ScanType with no case gets a failure reply that names the code, so the scanner
                ' shows a message even for an operation this class does not know.
                SubMakeRetData(oDataRet, False, "未找到操作类型为" & (oDataRecv.ScanType) & "的手持机操作!", "", "", "", -1)
                Return False
        End Select
    End Function

    '托盘装托 入库通过入库计划直接装托重写
    Private Function HandleMakePallet(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Makes one new pallet for each scanned pallet barcode, each holding ScanCount pieces of
        ' the inbound item given by the InItemID attribute. When IgnoreFlag is set, it adds to one
        ' existing pallet instead. All checks (format, repeats within the scan, count, item and
        ' remaining quantity) run before anything is written, so a rejected request leaves the
        ' database untouched. Once writing starts, a barcode that fails only adds text to
        ' strErrMsg(0), and the request counts as a success if at least one pallet was made.
        Dim i, nScan, lInItemID, lPltID, lPltMainID As Integer
        Dim decCount, decDtlPCS As Decimal
        Dim bOK As Boolean
        Dim strMatName, strOPMsg(10), strErrMsg(10), strOrderNo, strBarCode As String
        Dim oInItem As WMSInItem, oPallet As WMSPallet, rsTemp As Recordset
        strOrderNo = ""
        Dim j As Integer = 0
        ' The arrays are declared with upper bound 10, so they have eleven slots, and this loop
        ' blanks all of them. This matters because SubGetHTMLRet reads every slot's Length, and a
        ' String slot that was never assigned is Nothing.
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next

        '检查数量
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
            Return False
        End If
        ' Cleared before the field is handed to SubIsPalletBarCode and
        ' SubCheckPalletBarCodeUnique, whose text is what the reply shows when they fail.
        strErrorMsg = ""
        '检查托盘编码是否符合格式
        For i = 0 To oDataRecv.BarCode1Array.Length - 1
            strBarCode = (oDataRecv.BarCode1Array(i))
            ' Every barcode must pass the format check before any database lookup. The first
            ' barcode that fails ends the request, with strErrorMsg, the field passed to the
            ' check, as the message.
            If (Not SubIsPalletBarCode(G_objService, strBarCode, strErrorMsg)) Then
                SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
                Return False
            End If
        Next
        '检查分析托盘编码是否重复
        For i = 0 To oDataRecv.BarCode1Array.Length - 1
            strBarCode = (oDataRecv.BarCode1Array(i))
            For nScan = i + 1 To oDataRecv.BarCode1Array.Length - 1
                If (strBarCode = oDataRecv.BarCode1Array(nScan)) Then
                    SubMakeRetData(oDataRet, False, "扫描的条码内部有重复!", "", "", "", -1)
                    Return False
                End If
            Next
        Next
        ' ScanCount is the number of pieces per pallet. It is held as a Decimal, so anything below
        ' 1 is rejected, including 0 and 0.5.
        decCount = G_objService.SB_MyVal(oDataRecv.ScanCount)
        If (decCount < 1) Then
            SubMakeRetData(oDataRet, False, "件数不能为空!", "", "", "", -1)
            Return False
        End If

        ' InItemID comes in as a named attribute rather than a barcode. Values below 1 are
        ' rejected before any pallet work starts.
        lInItemID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InItemID"))
        If (lInItemID < 1) Then
            SubMakeRetData(oDataRet, False, "InItemID不能为空!", "", "", "", -1)
            Return False
        End If

        ' A value of -1 here tells MakePallet to create new pallets. The mixed-pallet branch
        ' replaces it with the id of the pallet that already exists.
        lPltMainID = -1
        ' IgnoreFlag above 0 selects the mixed-pallet path: exactly one barcode, and it must
        ' already exist in WMSPallet. Otherwise every scanned barcode must be new.
        If (oDataRecv.IgnoreFlag > 0) Then
            '混拖操作
            If (oDataRecv.BarCode1Array.Length > 1) Then
                SubMakeRetData(oDataRet, False, "混托只能一个托盘条码!", "", "", "", -1)
                Return False
            End If
            ' SubSQLStr doubles any single quote in the scanned text before it is placed between
            ' the quotes of the SQL literal.
            rsTemp = G_objService.DB_ExecSelectSQL("Select PalletID From WMSPallet Where PalletBarCode='" & SubSQLStr(oDataRecv.BarCode1Array(0)) & "'", False)
            If (Not rsTemp.EOF) Then
                lPltMainID = G_objService.SB_MyVal(rsTemp.Fields("PalletID").Value)
            Else
                SubMakeRetData(oDataRet, False, "混托未找到已有的托盘!", "", "", "", -1)
                Return False
            End If
        Else
            ' For a normal load, none of the scanned barcodes may already exist in WMSPallet.
            ' SubCheckPalletBarCodeUnique writes the clashing barcodes into strErrorMsg, which
            ' becomes the reply.
            If (Not SubCheckPalletBarCodeUnique(oDataRecv.BarCode1Array)) Then
                SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
                Return False
            End If
        End If

        ' The item is loaded for its planned quantity, InItemQty, and for the name, style and code
        ' lines of the success report.
        oInItem = New WMSInItem
        oInItem.SetService(G_objService)
        If (Not oInItem.LoadFromDB(lInItemID)) Then
            SubMakeRetData(oDataRet, False, "InItem装载错误!", "", "", "", -1)
            Return False
        End If
        decDtlPCS = 0
        Dim strClauseSQL As String
        ' Counts the pieces already on pallets for this item. The join with WMSPallet means only
        ' details whose pallet row still exists are counted.
        strClauseSQL = "Select SUM(PalletInCount) AS MakePltQty From WMSPalletDtl,WMSPallet Where WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSPalletDtl.InItemID=" & lInItemID
        rsTemp = G_objService.DB_ExecSelectSQL(strClauseSQL, False)
        If Not (rsTemp.EOF) Then
            decDtlPCS = G_objService.SB_MyVal(rsTemp.Fields("MakePltQty").Value)
        End If
        ' The limit is compared against ScanCount times the number of barcodes, because the
        ' loop below creates one pallet of ScanCount pieces for every scanned barcode.
        If (decCount * oDataRecv.BarCode1Array.Length > (oInItem.InItemQty - decDtlPCS)) Then
            ' For example, with InItemQty 100 and 60 already on pallets, ScanCount 15 with three
            ' barcodes asks for 45, which is more than the 40 left, so the reply names 40 as the
            ' limit.
            SubMakeRetData(oDataRet, False, "件数错误,不能超过" & CStr(oInItem.InItemQty - decDtlPCS) & "!", "", "", "", -1)
            Return False
        End If
        ' One WMSPallet object is reused for every barcode. The empty sixth MakePallet argument is
        ' the position where HandleMakePalletJC passes a location number, so pallets made here get
        ' no location.
        oPallet = New WMSPallet
        oPallet.SetService(G_objService)
        bOK = False
        nScan = 0
        ' A barcode that fails does not stop the loop, and pallets already made for earlier
        ' barcodes stay. nScan counts only the barcodes that succeeded.
        For i = 0 To oDataRecv.BarCode1Array.Length - 1
            strBarCode = (oDataRecv.BarCode1Array(i))
            If (oPallet.MakePallet(lPltMainID, lInItemID, strBarCode, decCount, 1, "", 0)) Then
                nScan = nScan + 1
                bOK = True
            Else
                strErrMsg(0) = strErrMsg(0) & "条码" & strBarCode & "没有生成成功!" & oPallet.ErrorMessage
            End If
        Next

        ' One pallet made is enough for a success reply. Barcodes that failed still show in red
        ' through strErrMsg(0).
        If (bOK) Then
            Dim nGet As Integer
            nGet = 0
            ' Counts again after the new pallets are written, so the report includes them. Isnull
            ' turns an item with no details into 0. Unlike the limit check above, this sum does
            ' not join WMSPallet.
            rsTemp = G_objService.DB_ExecSelectSQL("Select Isnull(Sum(PalletInCount),0) As PalletQty From WMSPalletDtl Where InItemID=" & lInItemID, False)
            If Not (rsTemp.EOF) Then
                nGet = G_objService.SB_MyVal(rsTemp.Fields("PalletQty").Value)
            End If
            ' The material is loaded only for the commodity barcode line in the report.
            Dim oMat As New MTMaterial
            oMat.SetService(G_objService)
            oMat.LoadFromDB(oInItem.InItemCargoNo)

            strOPMsg(0) = "扫托盘数: " & nScan
            strOPMsg(1) = "货物名称: " & oInItem.InItemCargoName
            strOPMsg(2) = "商品条码: " & oMat.MaterialBarCode
            strOPMsg(3) = "货物型号: " & oInItem.InItemStyleNo
            strOPMsg(4) = "物料代码: " & oInItem.InItemCodeNo
            strOPMsg(5) = "应入库数: " & oInItem.InItemQty
            strOPMsg(6) = "已入库数: " & nGet
            ' Unplaced pieces are the plan minus the new count. For example, a plan of 100 with 75
            ' now on pallets shows 25.
            strOPMsg(7) = "未入库数: " & (oInItem.InItemQty - nGet)
            strOPMsg(8) = "已冻结数: " & oInItem.InItemFreezePCS
            ' The HTML goes into RetNote, the fifth SubMakeRetData argument. strOrderNo is passed
            ' as the header, but SubGetHTMLRet never reads that parameter.
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
            Return True
        Else
            ' The failure reply still carries the HTML, so the scanner sees every barcode's error
            ' line from strErrMsg(0).
            SubMakeRetData(oDataRet, False, "生成托盘错误!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Makes a single pallet with no barcode, placed directly at the scanned location, after
    ''' checking that the scanned goods barcode matches the material of the InItemID item.
    ''' BarCode2Array is the location and BarCode1Array the goods. No case in HandlePrcMain calls
    ''' this method.
    ''' </summary>
    Public Function HandleMakePalletJC(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        Dim i, lInItemID, lPltID As Integer
        Dim decCount As Decimal
        Dim bOK As Boolean
        ' The local array strErrorMsg(10) hides the class field inside this method, so every use
        ' of that name below refers to the array.
        Dim strMatName, strOPMsg(10), strErrorMsg(10), strOrderNo, strBarCode As String
        Dim oLocation As MTLocation, oPallet As WMSPallet, rsTemp As ADODB.Recordset
        Dim strTemp As String

        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrorMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrorMsg(i) = ""
        Next

        '检查数量
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "库位条码不能为空!", "", "", "", -1)
            Return False
        End If

        decCount = G_objService.SB_MyVal(oDataRecv.ScanCount)
        If (decCount < 1) Then
            SubMakeRetData(oDataRet, False, "件数不能为空!", "", "", "", -1)
            Return False
        End If
        lInItemID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InItemID"))
        If (lInItemID < 1) Then
            SubMakeRetData(oDataRet, False, "InItemID不能为空!", "", "", "", -1)
            Return False
        End If

        '检查货物的条码是否正确
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "货物条码不能为空!", "", "", "", -1)
            Return False
        Else
            strBarCode = oDataRecv.BarCode1Array(0)
            ' Joins the inbound item to MTMaterial through InItemCargoNo to fetch the barcode this
            ' item's material is expected to have.
            rsTemp = G_objService.DB_ExecSelectSQL("Select MaterialBarCode From WMSInItem,MTMaterial Where WMSInItem.InItemCargoNo=MTMaterial.MaterialNo And WMSInItem.InItemID=" & lInItemID, False)
            If (Not rsTemp.EOF) Then
                ' The stored barcode is trimmed before the exact comparison and the scanned one is
                ' not, so a scan with surrounding spaces does not match.
                If Not (G_objService.SB_MyTrim(rsTemp.Fields("MaterialBarCode").Value) = strBarCode) Then
                    SubMakeRetData(oDataRet, False, "商品条码不匹配，请检查!", "", "", "", -1)
                    Return False
                End If
            Else
                SubMakeRetData(oDataRet, False, "未找到对应的货物信息!", "", "", "", -1)
                Return False
            End If
        End If

        oLocation = New MTLocation
        oLocation.SetService(G_objService)
        oPallet = New WMSPallet
        oPallet.SetService(G_objService)
        strBarCode = oDataRecv.BarCode2Array(0)
        ' An unknown location barcode ends the request before any pallet is written.
        If (oLocation.LoadFromDBByBarCode(strBarCode)) Then
            ' Passing -1 and an empty barcode makes one new pallet holding ScanCount pieces at the
            ' scanned location. Unlike HandleMakePallet, no comparison with the remaining planned
            ' quantity is made before this call.
            If (oPallet.MakePallet(-1, lInItemID, "", decCount, 1, oLocation.LocationNo, 0)) Then
                Dim oInItem As WMSInItem
                oInItem = New WMSInItem
                oInItem.SetService(G_objService)
                ' If the item cannot be loaded, the pallet still stands and the reply is still a
                ' success, just without the item lines.
                If (oInItem.LoadFromDB(lInItemID)) Then
                    Dim nGet As Integer
                    nGet = 0
                    rsTemp = G_objService.DB_ExecSelectSQL("Select Sum(PalletInCount) As PalletQty From WMSPalletDtl Where InItemID=" & lInItemID, False)
                    If Not (rsTemp.EOF) Then
                        nGet = G_objService.SB_MyVal(rsTemp.Fields("PalletQty").Value)
                    End If
                    ' Slot 0 is left empty and SubGetHTMLRet skips empty slots, so the report
                    ' starts with the cargo name.
                    strOPMsg(1) = "货物名称: " & oInItem.InItemCargoName
                    strOPMsg(2) = "货物型号: " & oInItem.InItemStyleNo
                    strOPMsg(3) = "物料代码: " & oInItem.InItemCodeNo
                    strOPMsg(4) = "应入库数: " & oInItem.InItemQty
                    strOPMsg(5) = "已入库数: " & nGet
                    strOPMsg(6) = "未入库数: " & (oInItem.InItemQty - nGet)
                    strOPMsg(7) = "已冻结数: " & oInItem.InItemFreezePCS
                End If
                SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrorMsg), "", -1)
                Return True
            Else
                ' On this failure path the reply is filled in, but the method carries on to the
                ' final Return bOK, which still holds its default False.
                strErrorMsg(0) = (strErrorMsg(0) & "库位条码" & strBarCode & "没有上架成功!" & oPallet.ErrorMessage)
                SubMakeRetData(oDataRet, False, "生成托盘错误!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrorMsg), "", -1)
            End If
        Else
            SubMakeRetData(oDataRet, False, "库位条码错误!", "", "", "", -1)
            Return False
        End If
        Return bOK
    End Function

    ''' <summary>
    ''' Loads one pallet, given by the single barcode in BarCode2Array, with the serial-number
    ''' barcodes in BarCode1Array. Each serial counts as ScanCount pieces. With IgnoreFlag set, the
    ''' pallet must already exist; otherwise it must be new. Every serial is checked against details
    ''' not yet sent out before WMSPallet.MakePalletBarCode writes anything.
    ''' </summary>
    Public Function HandleMakePalletBarCode(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        Dim i, lInItemID, lPltID, nScan As Integer
        Dim decCount, decDtlPCS As Decimal
        Dim bOK As Boolean
        Dim strMatName, strOPMsg(10), strErrMsg(10), strOrderNo, strBarCode As String
        Dim oInItem As WMSInItem, oPallet As WMSPallet, rsTemp As Recordset
        Dim strTemp As String
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next

        '检查数量
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length > 1) Then
            SubMakeRetData(oDataRet, False, "托盘条码只能一个!", "", "", "", -1)
            Return False
        End If
        ' Reset before the field is handed to SubIsPalletBarCode, so the reply on a format failure
        ' cannot show text left by an earlier request.
        strErrorMsg = ""
        '检查托盘编码是否符合格式
        strBarCode = oDataRecv.BarCode2Array(0)
        If (Not SubIsPalletBarCode(G_objService, strBarCode, strErrorMsg)) Then
            SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
            Return False
        End If

        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "序列号条码不能为空!", "", "", "", -1)
            Return False
        End If
        decCount = G_objService.SB_MyVal(oDataRecv.ScanCount)
        ' Unlike HandleMakePallet, a missing or non-positive count is not rejected but becomes 1,
        ' so by default each serial barcode is one piece.
        If (decCount <= 0) Then decCount = 1
        lInItemID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InItemID"))
        If (lInItemID < 1) Then
            SubMakeRetData(oDataRet, False, "InItemID不能为空!", "", "", "", -1)
            Return False
        End If

        ' -1 asks for a new pallet. In the mixed branch it becomes the id of the pallet found by
        ' barcode.
        lPltID = -1
        If (oDataRecv.IgnoreFlag > 0) Then
            rsTemp = G_objService.DB_ExecSelectSQL("Select PalletID From WMSPallet Where PalletBarCode='" & SubSQLStr(strBarCode) & "'", False)
            If (Not rsTemp.EOF) Then
                lPltID = G_objService.SB_MyVal(rsTemp.Fields("PalletID").Value)
            Else
                SubMakeRetData(oDataRet, False, "混托未找到已有的托盘!", "", "", "", -1)
                Return False
            End If
        Else
            If (Not SubCheckPalletBarCodeUnique(oDataRecv.BarCode2Array)) Then
                SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
                Return False
            End If
        End If

        oInItem = New WMSInItem
        oInItem.SetService(G_objService)
        If (Not oInItem.LoadFromDB(lInItemID)) Then
            SubMakeRetData(oDataRet, False, "InItem装载错误!", "", "", "", -1)
            Return False
        End If
        decDtlPCS = 0
        strTemp = "Select SUM(PalletInCount) AS MakePltQty From WMSPalletDtl,WMSPallet Where WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSPalletDtl.InItemID=" & lInItemID
        rsTemp = G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not (rsTemp.EOF) Then
            decDtlPCS = G_objService.SB_MyVal(rsTemp.Fields("MakePltQty").Value)
        End If
        If (decCount * oDataRecv.BarCode1Array.Length > (oInItem.InItemQty - decDtlPCS)) Then
            ' For example, InItemQty 50 with 44 already on pallets leaves 6. ScanCount 2 with four
            ' serials needs 8 and is rejected, and the message names 6 / 2 = 3 serials as the
            ' limit. With 7 left, the same division would show 3.5.
            SubMakeRetData(oDataRet, False, "序列号条码数错误,不能超过" & CStr((oInItem.InItemQty - decDtlPCS) / decCount) & "!", "", "", "", -1)
            Return False
        End If
        '检查条码 是否已经有了新建的Dtl
        For i = 0 To oDataRecv.BarCode1Array.Length - 1
            ' Only details whose OutItemID is below 1 count as clashes, so a serial already sent
            ' out may be used again. The first clash ends the request. Repeats within the scan
            ' itself are not compared here.
            strTemp = "Select ItemDtlID From WMSInItemDtl Where OutItemID<1 And (DtlBarCode='" & SubSQLStr(oDataRecv.BarCode1Array(i)) & "')"
            rsTemp = G_objService.DB_ExecSelectSQL(strTemp, False)
            If (Not rsTemp.EOF) Then
                SubMakeRetData(oDataRet, False, "序列号条码" & oDataRecv.BarCode1Array(i) & "重复,不可操作!", "", "", "", -1)
                Return False
            End If
        Next
        oPallet = New WMSPallet
        oPallet.SetService(G_objService)
        ' The serial list and per-serial count go to WMSPallet.MakePalletBarCode in one call,
        ' which makes or extends the pallet and its details.
        If (oPallet.MakePalletBarCode(lPltID, lInItemID, oDataRecv.BarCode2, oDataRecv.BarCode1Array, decCount)) Then
            Dim nGet As Integer
            nGet = 0
            rsTemp = G_objService.DB_ExecSelectSQL("Select Sum(PalletInCount) As PalletQty From WMSPalletDtl Where InItemID=" & lInItemID, False)
            If Not (rsTemp.EOF) Then
                nGet = G_objService.SB_MyVal(rsTemp.Fields("PalletQty").Value)
            End If
            strOPMsg(0) = "货物名称: " & oInItem.InItemCargoName
            strOPMsg(1) = "货物型号: " & oInItem.InItemStyleNo
            strOPMsg(2) = "物料代码: " & oInItem.InItemCodeNo
            strOPMsg(3) = "应入库数: " & oInItem.InItemQty
            strOPMsg(4) = "已入库数: " & nGet
            strOPMsg(5) = "未入库数: " & (oInItem.InItemQty - nGet)
            strOPMsg(6) = "已冻结数: " & oInItem.InItemFreezePCS
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        Else
            ' The pallet object's own error text is shown in red below the general failure
            ' message.
            strErrMsg(0) = oPallet.ErrorMessage
            SubMakeRetData(oDataRet, False, "生成托盘错误!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
            Return False
        End If
        Return bOK
    End Function

    '移库
    Public Function HandleOPMovePallet(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Moves each scanned pallet or box barcode in BarCode1Array to the single location in
        ' BarCode2Array, one pallet at a time. Each barcode gets its own success or error line,
        ' and the request succeeds if any pallet moved.
        Dim i As Integer
        Dim bOK As Boolean
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strBarCode As String

        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next

        ' The target location must be exactly one barcode; zero or several are both rejected
        ' before anything is looked up.
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "目标库位不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length > 1) Then
            SubMakeRetData(oDataRet, False, "目标库位只能一个!", "", "", "", -1)
            Return False
        End If

        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "请扫描需要移位的托盘或箱子条码!", "", "", "", -1)
            Return False
        End If

        bOK = False
        Dim oLocation As MTLocation, oPallet As WMSPallet
        oLocation = New MTLocation()
        oLocation.SetService(G_objService)
        ' Resolves the location first, so an unknown location rejects the whole request before any
        ' pallet lookup.
        strBarCode = oDataRecv.BarCode2Array(0)
        If (oLocation.LoadFromDBByBarCode(strBarCode)) Then
            oPallet = New WMSPallet
            oPallet.SetService(G_objService)
            Dim lPltID As Integer
            For i = 0 To oDataRecv.BarCode1Array.Length - 1
                ' Unlike HandleShelve, which passes no extra condition, this lookup is given an
                ' OverFlag=0 clause, so only pallets with OverFlag 0 can be moved.
                lPltID = SubCvtPalletBarCodeToID(G_objService, oDataRecv.BarCode1Array(i), " And WMSPallet.OverFlag=0", strErrorMsg)
                If (lPltID > 0) Then
                    ' The empty third argument is the position where HandleOPPalletCombine passes
                    ' the destination pallet's barcode, so here each pallet keeps its own barcode
                    ' and only its location changes.
                    If (oPallet.MakeMovePallet(lPltID, oLocation.LocationNo, "", "手持机上进行移位")) Then
                        strOPMsg(0) = strOPMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "移位成功!" & "<BR>"
                        bOK = True
                    Else
                        strErrMsg(0) = strErrMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "移位错误!" & oPallet.ErrorMessage & "<BR>"
                    End If
                Else
                    strErrMsg(0) = strErrMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "未找到对应托盘信息!" & "<BR>"
                End If
            Next
            ' bOK starts False and any single move turns it True, so one success among several
            ' failures still gives a success reply.
            If bOK Then
                ' The target location is put in the error array, so SubGetHTMLRet shows it in red
                ' above the success lines.
                strErrMsg(1) = "目标库位: " & oLocation.LocationNo
                SubMakeRetData(oDataRet, bOK, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
                Return True
            Else
                SubMakeRetData(oDataRet, bOK, "移位操作失败!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
                Return False
            End If
        Else
            ' When the location barcode is unknown, the location object's own error text becomes
            ' the reply message.
            SubMakeRetData(oDataRet, False, oLocation.ErrorMessage, "", "", "", -1)
            Return False
        End If
    End Function


    '整托 合并
    Public Function HandleOPPalletCombine(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Merges a whole source pallet into a target pallet. The source is moved to the target's
        ' location and given the target's barcode in a single MakeMovePallet call. Source and
        ' target must each be exactly one barcode, and both must resolve through the OverFlag=0
        ' lookup.
        Dim i, lPltID, lPltID2 As Integer
        Dim bOK As Boolean
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strBarCode As String
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "来源托盘码不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode1Array.Length > 1) Then
            SubMakeRetData(oDataRet, False, "来源托盘码只能一个!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "目标托盘码不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length > 1) Then
            SubMakeRetData(oDataRet, False, "目标托盘码只能一个!", "", "", "", -1)
            Return False
        End If
        bOK = False
        ' A source that does not resolve, for example one with a non-zero OverFlag, is reported
        ' with strErrorMsg, the field handed to the lookup.
        lPltID = SubCvtPalletBarCodeToID(G_objService, oDataRecv.BarCode1Array(0), " And WMSPallet.OverFlag=0", strErrorMsg)
        If (lPltID < 1) Then
            SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
            Return False
        End If
        lPltID2 = SubCvtPalletBarCodeToID(G_objService, oDataRecv.BarCode2Array(0), " And WMSPallet.OverFlag=0", strErrorMsg)
        If (lPltID2 < 1) Then
            SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
            Return False
        End If
        ' The target pallet is loaded only for its LocationNo and PalletBarCode, which become the
        ' destination of the move.
        Dim ptNew, ptOld As WMSPallet
        ptNew = New WMSPallet
        ptNew.SetService(G_objService)
        ptNew.LoadFromDB(lPltID2)
        ptOld = New WMSPallet
        ptOld.SetService(G_objService)
        ' Combining is done as a move: the source pallet takes the target's location and barcode,
        ' with the fixed note text recorded by MakeMovePallet.
        If (ptOld.MakeMovePallet(lPltID, ptNew.LocationNo, ptNew.PalletBarCode, "手持机上进行整托合并")) Then
            strOPMsg(0) = strOPMsg(0) & "托盘" & oDataRecv.BarCode1Array(0) & "整托合并成功!" & "<BR>"
            bOK = True
        Else
            strErrMsg(0) = strErrMsg(0) & "条码" & oDataRecv.BarCode1Array(0) & "整托合并错误!" & ptOld.ErrorMessage & "<BR>"
        End If
        If (bOK) Then
            ' Target location and pallet go into error slots 1 and 2, so they appear in red above
            ' the success line.
            strErrMsg(1) = "目标库位" & ptNew.LocationNo
            strErrMsg(2) = "目标托盘" & ptNew.PalletBarCode
            SubMakeRetData(oDataRet, bOK, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
            Return True
        Else
            SubMakeRetData(oDataRet, bOK, "移位操作失败!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
            Return False
        End If
    End Function
    '--------------------------------------------------------------------------
    Public Function HandleOPMovePalletDtl(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Splits ScanCount pieces off one pallet detail, given by the PalletDtlID attribute on the
        ' PalletID pallet, onto a pallet barcode that must not exist yet, placed at the single
        ' scanned location. WMSPallet.MakeMovePalletDtl does the split; this method only checks
        ' its inputs and builds the reply.
        Dim i, lPltID, lPltDtlID, lPltID2 As Integer
        Dim decQty As Decimal
        Dim bOK As Boolean
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strBarCode As String
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "目标库位不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length > 1) Then
            SubMakeRetData(oDataRet, False, "目标库位只能一个!", "", "", "", -1)
            Return False
        End If
        ' BarCode1Array(0) is the barcode of the new pallet that will receive the split pieces.
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "请扫描移位后新的托盘或箱子条码!", "", "", "", -1)
            Return False
        End If

        ' The check is reversed compared with the other handlers: finding the barcode means it is
        ' already in use, so any positive id rejects the request.
        lPltID2 = SubCvtPalletBarCodeToID(G_objService, oDataRecv.BarCode1Array(0), "", strErrorMsg)
        If (lPltID2 > 0) Then
            SubMakeRetData(oDataRet, False, "托盘条码已经存在，不可操作!", "", "", "", -1)
            Return False
        End If
        lPltDtlID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("PalletDtlID"))
        If (lPltDtlID <= 0) Then
            SubMakeRetData(oDataRet, False, "PalletDtlID不能为空！", "", "", "", -1)
            Return False
        End If
        lPltID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("PalletID"))
        If (lPltID <= 0) Then
            SubMakeRetData(oDataRet, False, "PalletID不能为空！", "", "", "", -1)
            Return False
        End If

        ' The pieces to split come from ScanCount and go on to MakeMovePalletDtl without a range
        ' check here.
        decQty = G_objService.SB_MyVal(oDataRecv.ScanCount)
        '移拆托合并出来的明细
        bOK = True
        Dim oLocation As MTLocation, oPallet As WMSPallet
        oLocation = New MTLocation()
        oLocation.SetService(G_objService)
        strBarCode = oDataRecv.BarCode2Array(0)
        Dim strUID As String
        ' The scanning user's UID is written into the move note, so each split records who made
        ' it.
        strUID = oDataRecv.UID
        If (oLocation.LoadFromDBByBarCode(strBarCode)) Then
            oPallet = New WMSPallet
            oPallet.SetService(G_objService)
            ' The source pallet is loaded so MakeMovePalletDtl runs on it and its barcode can
            ' appear in the reply lines.
            If (oPallet.LoadFromDB(lPltID)) Then
                If (oPallet.MakeMovePalletDtl(lPltDtlID, decQty, oLocation.LocationNo, oDataRecv.BarCode1Array(0), "手持机移位(User:" & strUID & ")", True)) Then
                    strOPMsg(0) = strOPMsg(0) & "条码" & oPallet.PalletBarCode & "移位成功!" & "<BR>"
                Else
                    strErrMsg(0) = strErrMsg(0) & "条码" & oPallet.PalletBarCode & "移位错误!" & oPallet.ErrorMessage & "<BR>"
                    bOK = False
                End If
            Else
                strErrMsg(0) = strErrMsg(0) & "条码" & oPallet.PalletBarCode & "未找到对应托盘信息!" & "<BR>"
                bOK = False
            End If
            ' The success reply lists the target location and the moved quantity under the success
            ' line.
            If (bOK) Then
                strOPMsg(1) = "目标库位： " & oLocation.LocationNo & "<br/>"
                strOPMsg(2) = "移位数量：" & decQty & "<br>"
                SubMakeRetData(oDataRet, bOK, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
                Return True
            Else
                SubMakeRetData(oDataRet, bOK, "移位操作失败!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
                Return False
            End If
        Else
            ' An unknown location barcode gives the location object's error text as the reply.
            SubMakeRetData(oDataRet, False, oLocation.ErrorMessage, "", "", "", -1)
            Return False
        End If

    End Function

    '拆托 合并
    Public Function HandleOPPalletDtlCombine(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Moves ScanCount pieces of one pallet detail, given by the PalletDtlID attribute, onto an
        ' existing target pallet, taking over the target's location and barcode. The target lookup
        ' passes no OverFlag clause, unlike HandleOPPalletCombine, so any existing pallet can
        ' receive the pieces.
        Dim i, lPltID, lPltID2, lPltDtlID, lPltDtlID2 As Integer
        Dim decQty As Decimal
        Dim bOK As Boolean
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strBarCode As String
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "目标托盘码不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode1Array.Length > 1) Then
            SubMakeRetData(oDataRet, False, "目标托盘码只能一个!", "", "", "", -1)
            Return False
        End If


        ' A target barcode that does not resolve is reported with strErrorMsg, the field handed to
        ' the lookup.
        lPltID2 = SubCvtPalletBarCodeToID(G_objService, oDataRecv.BarCode1Array(0), "", strErrorMsg)
        If (lPltID2 < 1) Then
            SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
            Return False
        End If
        Dim pt As WMSPallet
        pt = New WMSPallet
        pt.SetService(G_objService)
        ' The target is loaded only for LocationNo and PalletBarCode, which become the destination
        ' of the detail move.
        pt.LoadFromDB(lPltID2)
        lPltDtlID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("PalletDtlID"))
        If (lPltDtlID <= 0) Then
            SubMakeRetData(oDataRet, False, "PalletDtlID不能为空！", "", "", "", -1)
            Return False
        End If

        decQty = G_objService.SB_MyVal(oDataRecv.ScanCount)

        '移拆托合并出来的明细
        bOK = True
        Dim strUID As String
        strUID = oDataRecv.UID
        Dim oPallet As WMSPallet
        oPallet = New WMSPallet
        oPallet.SetService(G_objService)
        ' The same call HandleOPMovePalletDtl makes, but aimed at the loaded target's location and
        ' barcode instead of a new barcode.
        If (oPallet.MakeMovePalletDtl(lPltDtlID, decQty, pt.LocationNo, pt.PalletBarCode, "手持机移位(User:" & strUID & ")", True)) Then
            ' The success text is written into the class field and sent as the reply's
            ' ErrorMessage while IsOK is True, so it also stays readable through ErrorMessage
            ' afterwards.
            strErrorMsg = "拆托合并成功!<BR>"
            SubMakeRetData(oDataRet, True, strErrorMsg, "", "", "", -1)
        Else
            ' On failure the details go into the normal-style array, so the scanner shows them
            ' without red highlighting, and strErrMsg stays empty.
            strOPMsg(0) = "拆托合并错误!" & oPallet.ErrorMessage & "<BR>"
            strOPMsg(1) = "目标库位： " & pt.LocationNo & "<br/>"
            strOPMsg(2) = "目标托盘： " & pt.PalletBarCode & "<br/>"
            strOPMsg(3) = "移位数量：" & decQty & "<br>"
            bOK = False
            SubMakeRetData(oDataRet, bOK, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        End If
        Return bOK
    End Function

    '按序列号 移位
    Public Function HandleOpMoveItemDtl(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Moves serial-number details to a location and pallet. BarCode1Array holds the serials,
        ' BarCode2Array the single location and BarCode3Array the pallet. Every scanned serial
        ' must match a detail whose OutItemID is below 1; then their ItemDtlIDs go to
        ' WMSPallet.MakeMoveInItemDtl in one comma-separated list.
        Dim i As Integer
        Dim bOK As Boolean
        Dim strOPMsg(10), strErrMsg(10), strMoveSQL, strUID, strOrderNo, strDtlIDS As String
        Dim rsTemp As ADODB.Recordset, oLocation As MTLocation, oPallet As WMSPallet
        Dim lToPltID As Integer

        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "请扫描序列号条码!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "目标库位不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length > 1) Then
            SubMakeRetData(oDataRet, False, "目标库位只能一个!", "", "", "", -1)
            Return False
        End If

        ' The location is resolved before the pallet barcode is checked, so an unknown location is
        ' reported even when the pallet barcode is also missing.
        oLocation = New MTLocation()
        oLocation.SetService(G_objService)
        If Not (oLocation.LoadFromDBByBarCode(oDataRecv.BarCode2Array(0))) Then
            SubMakeRetData(oDataRet, False, "库位" & oDataRecv.BarCode2Array(0) & "未找到!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode3Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "请扫描托盘条码!", "", "", "", -1)
            Return False
        End If
        strDtlIDS = ""
        ' Builds an OR list. Scanning A and B gives " Or DtlBarCode='A' Or DtlBarCode='B'", and
        ' dropping the first three characters removes the leading " Or", leaving " DtlBarCode='A'
        ' Or DtlBarCode='B'" to wrap as " And (...)".
        For i = 0 To oDataRecv.BarCode1Array.Length - 1
            strDtlIDS = strDtlIDS & " Or DtlBarCode='" & SubSQLStr(oDataRecv.BarCode1Array(i)) & "'"
        Next
        If (strDtlIDS.Length > 0) Then
            strDtlIDS = " And (" & Microsoft.VisualBasic.Right(strDtlIDS, strDtlIDS.Length - 3) & ")"
        End If
        ' Only details whose OutItemID is below 1 are selected, so serials already sent out are
        ' not found and end up counted as missing.
        strMoveSQL = "Select ItemDtlID,DtlBarCode,OutPreItemDtlID,OutItemID,PalletDtlID,DtlQty From WMSInItemDtl Where OutItemID<1"
        strMoveSQL = G_objService.SB_AddSQLString(strMoveSQL, strDtlIDS)
        ' Sorted by PalletDtlID, so the id list passed on is grouped by the pallet detail each
        ' serial sits in.
        strMoveSQL = strMoveSQL & "  Order By PalletDtlID"
        rsTemp = New ADODB.Recordset
        ' A static ADO cursor is used because it reports RecordCount; a forward-only cursor would
        ' give -1 and break the count check below.
        G_objService.DB_GetRecordSet(rsTemp, strMoveSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        If (rsTemp.EOF) Then
            strErrorMsg = "未找打对应序列号条码!"
            SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
            Return False
        End If

        ' Every scanned serial must have exactly one match. For example, scanning S1 twice returns
        ' one row against a scan length of 2 and is rejected, as is a scan where one serial is
        ' unknown.
        If (rsTemp.RecordCount <> oDataRecv.BarCode1Array.Length) Then
            SubMakeRetData(oDataRet, False, "条码数量不一致，请检查!", "", "", "", -1)
            Return False
        End If

        strMoveSQL = ""
        ' Joins the ItemDtlIDs into "12,15,20" form; the trailing comma is cut off below.
        While Not rsTemp.EOF
            strMoveSQL = strMoveSQL & G_objService.SB_MyVal(rsTemp.Fields("ItemDtlID").Value) & ","
            rsTemp.MoveNext()
        End While
        If (strMoveSQL.Length > 0) Then
            strMoveSQL = Microsoft.VisualBasic.Left(strMoveSQL, strMoveSQL.Length - 1)
        End If

        oPallet = New WMSPallet
        oPallet.SetService(G_objService)
        ' One call moves every listed detail to the location and onto the pallet in
        ' BarCode3Array(0), with a fixed note text.
        If (oPallet.MakeMoveInItemDtl(strMoveSQL, oLocation.LocationNo, oDataRecv.BarCode3Array(0), "条码移位")) Then
            strOPMsg(1) = "目标库位： " & oLocation.LocationNo & "<br/>"
            strOPMsg(2) = "移位数量：" & oDataRecv.BarCode1Array.Length & "<br>"
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
            bOK = True
        Else
            SubMakeRetData(oDataRet, False, "条码移位错误!" & oPallet.ErrorMessage, "", "", "", -1)
            Return False
        End If
        Return bOK
    End Function
    ''' <summary>
    ''' Puts each scanned pallet barcode in BarCode1Array onto the single location in BarCode2Array.
    ''' Each success or failure gets its own line, and a summary describes the last pallet handled.
    ''' The request succeeds if any pallet was shelved.
    ''' </summary>
    Public Function HandleShelve(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        Dim i, nGet As Integer
        Dim bScan As Boolean, bExist As Boolean
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strBarCode As String
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "库位条码不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length > 1) Then
            SubMakeRetData(oDataRet, False, "库位条码只能一个!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "请扫描需要上架的托盘或箱子条码!", "", "", "", -1)
            Return False
        End If
        bScan = False
        Dim oLocation As MTLocation, oPallet As WMSPallet
        oLocation = New MTLocation()
        oLocation.SetService(G_objService)
        nGet = 0
        strBarCode = oDataRecv.BarCode2Array(0)
        ' An unknown location rejects the request before any pallet is looked up, with the
        ' location object's own error text.
        If (oLocation.LoadFromDBByBarCode(strBarCode)) Then
            oPallet = New WMSPallet()
            oPallet.SetService(G_objService)
            Dim lPltID As Integer
            lPltID = -1
            ' lPltID keeps the value from the last iteration, so the summary afterwards describes
            ' the last scanned barcode, whether or not it was shelved.
            For i = 0 To oDataRecv.BarCode1Array.Length - 1
                ' Unlike HandleOPMovePallet, no OverFlag clause is passed, so any pallet that
                ' resolves can be shelved.
                lPltID = SubCvtPalletBarCodeToID(G_objService, oDataRecv.BarCode1Array(i), "", strErrorMsg)
                If (lPltID > 0) Then
                    If (oPallet.MakeShelve(lPltID, oLocation.LocationNo)) Then
                        ' Success lines go into slot 4 so they show after the four summary lines
                        ' in slots 0 to 3.
                        strOPMsg(4) = strOPMsg(4) & "托盘条码" & oDataRecv.BarCode1Array(i) & "上架成功!" & "<BR>"
                        nGet = nGet + 1
                        bScan = True
                    Else
                        strErrMsg(0) = strErrMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "上架错误!" & oPallet.ErrorMessage & "<BR>"
                    End If
                Else
                    strErrMsg(0) = strErrMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "未找到对应托盘信息!" & "<BR>"
                End If
            Next
            ' CheckTotal is called with whatever id the loop left, including a non-positive one
            ' when the last barcode did not resolve.
            oPallet.CheckTotal(lPltID)
            If (lPltID > 0) And oPallet.LoadFromDB(lPltID) Then
                strOPMsg(0) = "上架库位: " & oPallet.LocationNo
                strOPMsg(1) = "货物名称: " & oPallet.PalletCargoNames
                strOPMsg(2) = "托盘数量: " & nGet
                ' Assumes every shelved pallet holds as many pieces as the last one. For example,
                ' three pallets with PalletPcsQty 20 show "20  *3 = 60".
                strOPMsg(3) = "货物数量: " & oPallet.PalletPcsQty & "  *" & nGet & " = " & (oPallet.PalletPcsQty * nGet)
            End If
            If (bScan) Then
                SubMakeRetData(oDataRet, bScan, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
                Return True
            Else
                ' With no pallet shelved the reply fails, but the HTML still lists each barcode's
                ' error.
                SubMakeRetData(oDataRet, bScan, "上架操作失败!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
                Return False
            End If
        Else
            SubMakeRetData(oDataRet, False, oLocation.ErrorMessage, "", "", "", -1)
            Return False
        End If
    End Function


    '平面库配货（根据InPalletDtl）
    Public Function HandleOPAllocInItemDtl(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Allocates serial-number details to the outbound plan item given by the OutPreItemID
        ' attribute. Each serial must match a detail whose OutItemID is below 1 and which has no
        ' OutPreItemDtlID above 0. The matching ItemDtlIDs go to
        ' WMSOutPreItem.MakeItemAllocateInItemDtl in one list, so the first bad serial rejects the
        ' request before anything is allocated.
        Dim i, lOutPreItemID As Integer
        Dim decCount As Decimal
        Dim strOPMsg(10), strErrorMsg(10), strSQLClause, strOrderNo, strBarCode, strDtlIDS As String
        Dim oOutPreItem As WMSOutPreItem
        Dim rsTemp As ADODB.Recordset
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrorMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrorMsg(i) = ""
        Next
        lOutPreItemID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreItemID"))
        If (lOutPreItemID < 1) Then
            SubMakeRetData(oDataRet, False, "OutPreItemID不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "序列号条码不能为空!", "", "", "", -1)
            Return False
        End If
        strSQLClause = ""
        strDtlIDS = ""
        ' One query per serial, each stopping the request at the first serial that is missing or
        ' already allocated. A serial scanned twice passes both checks, and its id appears twice
        ' in the list.
        For i = 0 To oDataRecv.BarCode1Array.Length - 1
            strSQLClause = "Select ItemDtlID,OutPreItemDtlID From WMSInItemDtl Where OutItemID<1 And (DtlBarCode='" & SubSQLStr(oDataRecv.BarCode1Array(i)) & "')"
            rsTemp = G_objService.DB_ExecSelectSQL(strSQLClause, False)
            If (rsTemp.EOF) Then
                SubMakeRetData(oDataRet, False, "序列号条码" & oDataRecv.BarCode1Array(i) & "未找到,不可操作!", "", "", "", -1)
                Return False
            Else
                ' A positive OutPreItemDtlID means the detail is already allocated, so it cannot
                ' be allocated again.
                If (G_objService.SB_MyVal(rsTemp.Fields("OutPreItemDtlID").Value) > 0) Then
                    SubMakeRetData(oDataRet, False, "序列号条码" & oDataRecv.BarCode1Array(i) & "已配货,不可操作!", "", "", "", -1)
                    Return False
                Else
                    strDtlIDS = strDtlIDS & G_objService.SB_MyTrim(rsTemp.Fields("ItemDtlID").Value) & ","
                End If
            End If
        Next
        ' Removes the trailing comma, turning "5,9," into "5,9" for the list argument.
        If (strDtlIDS.Length > 0) Then
            strDtlIDS = Microsoft.VisualBasic.Left(strDtlIDS, strDtlIDS.Length - 1)
        End If

        oOutPreItem = New WMSOutPreItem
        oOutPreItem.SetService(G_objService)
        ' The outbound plan item object does the allocation. Its own ErrorMessage is sent back on
        ' failure.
        If (oOutPreItem.MakeItemAllocateInItemDtl(lOutPreItemID, strDtlIDS)) Then
            SubMakeRetData(oDataRet, True, "序列号条码配货成功!", "", "", "", -1)
            Return True
        Else
            SubMakeRetData(oDataRet, False, oOutPreItem.ErrorMessage, "", "", "", -1)
            Return False
        End If
    End Function
    ''' <summary>
    ''' Allocates ScanCount pieces from one pallet detail, given by the PalletDtlID attribute, to
    ''' the outbound plan given by the OutPreMainID attribute, through
    ''' WMSOutPreMain.MakeAllocatePalletDtlCon. The pallet-based handler HandleOPAllocPalletCon
    ''' makes the same call once it has found a pallet's single detail.
    ''' </summary>
    Public Function HandleOPAllocPalletDtlCon(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        Dim i, lOutPreMainID, lPltDtlID As Integer
        Dim decCount As Decimal
        Dim bOK As Boolean
        Dim strOPMsg(10), strErrorMsg(10), strSQLClause, strOrderNo As String
        Dim oOutPreMain As WMSOutPreMain
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrorMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrorMsg(i) = ""
        Next

        ' The quantity is read but not range-checked here; it goes straight to
        ' MakeAllocatePalletDtlCon.
        decCount = G_objService.SB_MyVal(oDataRecv.ScanCount)
        lPltDtlID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("PalletDtlID"))
        If (lPltDtlID < 1) Then
            SubMakeRetData(oDataRet, False, "PalletDtlID不能为空!", "", "", "", -1)
            Return False
        End If
        lOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If (lOutPreMainID < 1) Then
            SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!", "", "", "", -1)
            Return False
        End If
        oOutPreMain = New WMSOutPreMain
        oOutPreMain.SetService(G_objService)
        If (oOutPreMain.MakeAllocatePalletDtlCon(lOutPreMainID, lPltDtlID, decCount, -1)) Then
            SubMakeRetData(oDataRet, True, "装箱配货成功!", "", "", "", -1)
            bOK = True
        Else
            ' The failure reply carries only a fixed message; the allocation object's ErrorMessage
            ' is not included.
            SubMakeRetData(oDataRet, False, "出库装箱配货失败!", "", "", "", -1)
        End If
        Return bOK
    End Function

    ''' <summary>
    ''' Overwrites all six reply fields on every call, so anything a handler put in oDataRet before,
    ''' such as URLShow, is replaced. bOK becomes IsOK, strErrMsg is the headline message and
    ''' strRetNote carries any HTML.
    ''' </summary>
    Private Sub SubMakeRetData(ByVal oDataRet As SysHandle.SysHandleSend, ByVal bOK As Boolean, ByVal strErrMsg As String, ByVal strRetCode As String, ByVal strRetNote As String, ByVal strURLShow As String, ByVal lRetID As Integer)
        oDataRet.IsOK = bOK
        oDataRet.ErrorMessage = strErrMsg
        oDataRet.RetCode = strRetCode
        oDataRet.RetNote = strRetNote
        oDataRet.ReturnID = lRetID
        oDataRet.URLShow = strURLShow
    End Sub
    ''' <summary>
    ''' Builds the HTML the scanner shows: a centred table with every non-empty error line first,
    ''' red and bold, then every non-empty normal line. strHeader is not used. Each message goes in
    ''' unescaped, so "&lt;BR&gt;" inside it starts a new line within the same cell.
    ''' </summary>
    Private Function SubGetHTMLRet(ByVal strHeader As String, ByVal oArrMsgNormal() As String, ByVal oArrMsgError() As String) As String
        Dim strRet As String
        Dim i As Integer

        strRet = "<html>"
        ' The page declares GB2312 encoding, the Chinese character set the messages are shown in.
        strRet = strRet & "<HEAD>" & "<META http-equiv='Content-Type' content='text/html; charset=GB2312'>" & "</HEAD>"
        strRet = strRet & "<table align=center border=0>"
        ' For example, errors {"", "L1"} and normal lines {"ok"} give two rows: L1 in red, then
        ' ok. Every slot must be a String rather than Nothing, because Length is read on each one.
        For i = 0 To oArrMsgError.GetLength(0) - 1
            If (oArrMsgError(i).Length > 0) Then
                strRet = strRet & "<tr>" & "<td style='color:red;font-weight:bold;'>" & oArrMsgError(i) & "</td>" & "</tr>"
            End If
        Next
        For i = 0 To oArrMsgNormal.GetLength(0) - 1
            If (oArrMsgNormal(i).Length > 0) Then
                strRet = strRet & "<tr>" & "<td>" & oArrMsgNormal(i) & "</td>" & "</tr>"
            End If
        Next
        strRet = strRet & "</table>"
        strRet = strRet & "</html>"
        SubGetHTMLRet = strRet
    End Function

    '单引号转义，用于拼接SQL字符串
    Private Function SubSQLStr(ByVal strValue As String) As String
        ' Doubles each single quote so a value can sit between quotes in SQL text. For example,
        ' A'B becomes A''B, and Nothing becomes an empty string.
        If strValue Is Nothing Then Return ""
        Return strValue.Replace("'", "''")
    End Function

    '将托盘条形码 转化过吧来 ，
    Private Function SubCvtPalletBarCodeToPalletDtlID(ByVal G_objService As SysServer, ByVal oOutPreItem As WMSOutPreItem, ByVal strPalletBarCode As String, ByVal strAttSQL As String) As ADODB.Recordset
        ' Returns the details on the pallet with the given barcode that match the outbound plan
        ' item's cargo, style and code numbers and belong to inbound items with ConfirmFlag 1. The
        ' inner joins to WMSInMain, MTLocation and MTMaterial leave out details whose inbound
        ' main, pallet location or material row is missing.
        Dim strSQL As String
        Dim rsTemp As ADODB.Recordset
        Dim strCargoNo As String
        rsTemp = New ADODB.Recordset
        ' An empty barcode sets the class error text and returns a new Recordset that has never
        ' been opened.
        If (strPalletBarCode.Length = 0) Then
            strErrorMsg = "托盘条码不能为空!"
            Return rsTemp
        End If
        strSQL = "Select PalletDtlID,PalletInCount,AllocateQty,WMSPalletDtl.InItemID,WMSPallet.LocationNo"
        strSQL = strSQL & " From WMSPalletDtl,WMSInItem,WMSInMain,WMSPallet,MTLocation,MTMaterial Where  WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID"
        strSQL = strSQL & " And WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSPallet.LocationNo=MTLocation.LocationNo And WMSInItem.InItemCargoNo=MTMaterial.MaterialNo"
        strSQL = strSQL & " And WMSInItem.ConfirmFlag=1"

        strSQL = strSQL & " And WMSInItem.InItemCargoNo='" & oOutPreItem.OutPreItemCargoNo & "'"
        strSQL = strSQL & " And WMSInItem.InItemStyleNo='" & oOutPreItem.OutPreItemStyleNo & "'"
        strSQL = strSQL & " And WMSInItem.InItemCodeNo='" & oOutPreItem.OutPreItemCodeNo & "'"

        strSQL = strSQL & " And (WMSPallet.PalletBarCode='" & SubSQLStr(strPalletBarCode) & "') "
        ' strAttSQL is appended as it is, so it must start with its own " And" to extend the WHERE
        ' clause.
        strSQL = strSQL & strAttSQL
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        Return rsTemp
    End Function
    '将货物条形码转化为货物编码
    Private Function SubCvtMatBarCodeToCargoNo(ByVal G_objService As SysServer, ByVal strMatBarCode As String, ByRef strMaterialName As String) As String
        ' Looks up a material by its barcode. It returns the MaterialNo and, through
        ' strMaterialName, the MaterialNameC of the first matching row. When nothing matches, both
        ' the return value and the name are empty strings.
        Dim rsTemp As ADODB.Recordset
        rsTemp = G_objService.DB_ExecSelectSQL("Select MaterialNo,MaterialNameC From MTMaterial Where MaterialBarCode='" & SubSQLStr(strMatBarCode) & "'", False)
        If (rsTemp.EOF) Then
            strMaterialName = ""
            Return ""
        Else
            strMaterialName = G_objService.SB_MyTrim(rsTemp.Fields("MaterialNameC").Value)
            Return G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo").Value)
        End If
    End Function

    '通过入库明细进行盘点
    Public Function HandleInventByInItemDtl(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Stock-takes individual serial numbers against the InventoryID attribute. For each
        ' scanned serial, the first detail whose DtlBarCode starts with it is recorded through
        ' WMSInventory.MakeInventInItemDtl and stamped with the scanned location. The request
        ' stops at the first serial that fails, but serials already recorded stay recorded.
        Dim i, lInventoryID As Integer
        Dim decCount As Decimal
        Dim bOK As Boolean
        Dim strOPMsg(10), strErrMsg(10), strSQLClause, strOrderNo, strBarCode As String
        Dim oInvent As WMSInventory, oLocation As MTLocation
        Dim rsTemp As ADODB.Recordset
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "序列号条码不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "库位条码不能为空!", "", "", "", -1)
            Return False
        End If
        ' The stock-take comes from an attribute set by the page that started the scan.
        lInventoryID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InventoryID"))
        If (lInventoryID < 1) Then
            SubMakeRetData(oDataRet, False, "InventoryID不能为空!", "", "", "", -1)
            Return False
        End If

        oLocation = New MTLocation()
        oLocation.SetService(G_objService)

        oInvent = New WMSInventory
        oInvent.SetService(G_objService)

        Dim nGet, lInventoryItemDtlID As Integer
        nGet = 0
        strBarCode = oDataRecv.BarCode2Array(0)
        ' The location is resolved once, and every serial in this request is stamped with it.
        If (oLocation.LoadFromDBByBarCode(strBarCode)) Then
            For i = 0 To oDataRecv.BarCode1Array.Length - 1
                strSQLClause = oDataRecv.BarCode1Array(i)
                ' strSQLClause holds the serial and strBarCode is reused for SQL text. LIKE with a
                ' trailing % matches by prefix, so scanning AB12 can also match AB123, and the
                ' first row returned is the one used.
                strBarCode = "Select ItemDtlID from WMSInItemDtl Where DtlBarCode LIKE '" & SubSQLStr(strSQLClause) & "%'"
                rsTemp = G_objService.DB_ExecSelectSQL(strBarCode, False)
                If (Not rsTemp.EOF) Then
                    ' Returns the new stock-take detail id; a value below 1 is treated as failure.
                    lInventoryItemDtlID = oInvent.MakeInventInItemDtl(1, lInventoryID, -1, -1, G_objService.SB_MyVal(rsTemp.Fields("ItemDtlID").Value))
                    If (lInventoryItemDtlID > 0) Then
                        ' The found location is written straight to the stock-take detail, after
                        ' MakeInventInItemDtl has created that row.
                        strBarCode = "Update WMSInventoryItemDtl Set InItemDtlRealLoctionNo='" & oLocation.LocationNo & "' Where InventoryItemDtlID=" & lInventoryItemDtlID
                        G_objService.DB_ExecUpdateSQL(strBarCode, False)
                        strOPMsg(2) = strOPMsg(2) & "序列号条码" & strSQLClause & "盘点完成!" & "<BR>"
                        nGet = nGet + 1
                    Else
                        ' This method's local array is strErrMsg, so this line sets the class
                        ' field, which later reads through ErrorMessage can see.
                        strErrorMsg = "返回的盘点货物序列号ID值错误，请检查数据!"
                        SubMakeRetData(oDataRet, False, strErrorMsg, "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
                        Return False
                    End If
                Else
                    ' A serial that is not found is listed in the normal lines and also named in
                    ' the headline, and the request stops there.
                    strOPMsg(4) = strOPMsg(4) & "未找到条码为" & strSQLClause & "的序列号!" & "<BR>"
                    SubMakeRetData(oDataRet, False, "未找到条码为" & strSQLClause & "的序列号!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
                    Return False
                End If
            Next
            ' Shows the number of serials scanned next to the number recorded. Every earlier
            ' failure has already returned, so on success the two are equal.
            strOPMsg(0) = "序列号数: " & oDataRecv.BarCode1Array.Length
            strOPMsg(1) = "成功扫描: " & nGet
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
            Return True
        Else
            SubMakeRetData(oDataRet, False, oLocation.ErrorMessage, "", "", "", -1)
            Return False
        End If
    End Function


    '进行托盘盘点
    Public Function HandleInventPallet(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Stock-takes one pallet for the InventoryID attribute, at the single scanned location. A
        ' pallet whose query returns exactly one detail is counted directly: ScanCount is written
        ' as the real quantity on its existing stock-take detail. A pallet with several details is
        ' registered with MakeInventPallet, and the reply sends the scanner to a page where each
        ' detail is counted, with MixType=1 in the URL.
        Dim i, lInventoryID, lInventoryPalletID, lPltID, lMixType As Integer
        Dim bOK, bMixFlag As Boolean
        Dim decCount As Decimal
        Dim strOPMsg(10), strErrorMsg(10), strSQLClause, strOrderNo, strBarCode, strUID As String
        Dim oInventPallet As WMSInventoryPallet, oInventPalletDtl As WMSInventoryPalletDtl
        Dim oInvent As WMSInventory, oLocation As MTLocation, rsTemp, rsCheck As ADODB.Recordset
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrorMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrorMsg(i) = ""
        Next
        '序列号条码
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "库位条码不能为空!", "", "", "", -1)
            Return False
        End If
        decCount = G_objService.SB_MyVal(oDataRecv.ScanCount)
        lInventoryID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InventoryID"))
        If (lInventoryID < 1) Then
            SubMakeRetData(oDataRet, False, "InventoryID不能为空!", "", "", "", -1)
            Return False
        End If
        ' Here UID comes from the attribute parameters, while the move handlers read the UID
        ' property of the request.
        strUID = oDataRecv.MakeGetAttPara("UID")
        ' Returns one row per detail of a pallet that still has pieces in stock, meaning
        ' PalletPcsQty above the pallet's OutPcsQty. A barcode of a pallet that has been fully
        ' sent out therefore finds nothing.
        strSQLClause = "Select WMSPalletDtl.PalletID,PalletDtlID,PalletInCount,WMSPalletDtl.OutPcsQty From WMSPalletDtl,WMSPallet Where WMSPalletDtl.PalletID=WMSPallet.PalletID"
        strSQLClause = strSQLClause & " And (PalletPcsQty-WMSPallet.OutPcsQty)>0"
        strSQLClause = strSQLClause & " And PalletBarCode='" & SubSQLStr(oDataRecv.BarCode1Array(0)) & "'"
        rsTemp = New ADODB.Recordset
        ' A static cursor makes RecordCount reliable; the single-or-mixed decision below depends
        ' on it.
        G_objService.DB_GetRecordSet(rsTemp, strSQLClause, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        If (rsTemp.EOF) Then
            SubMakeRetData(oDataRet, False, "托盘条码错误或托盘已出库!", "", "", "", -1)
            Return False
        End If
        lPltID = G_objService.SB_MyVal(rsTemp.Fields("PalletID").Value)
        oLocation = New MTLocation()
        oLocation.SetService(G_objService)
        strBarCode = oDataRecv.BarCode2Array(0)
        If Not (oLocation.LoadFromDBByBarCode(strBarCode)) Then
            SubMakeRetData(oDataRet, False, "库位条码错误!", "", "", "", -1)
            Return False
        End If

        oInvent = New WMSInventory
        oInvent.SetService(G_objService)
        oInventPallet = New WMSInventoryPallet
        oInventPallet.SetService(G_objService)
        oInventPalletDtl = New WMSInventoryPalletDtl
        oInventPalletDtl.SetService(G_objService)
        ' Exactly one remaining detail counts as a single-product pallet. Only that path needs
        ' ScanCount, which is why the count is checked here and not earlier.
        If (rsTemp.RecordCount = 1) Then
            If (decCount < 1) Then
                SubMakeRetData(oDataRet, False, "数量不能为空!", "", "", "", -1)
                Return False
            End If
            ' The fourth argument is True on this single-detail path and False on the mixed path
            ' below; its result is not checked.
            oInvent.MakeInventPallet(1, lInventoryID, lPltID, True, False, oLocation.LocationNo)
            lMixType = 0
            ' Finds this stock-take's existing row for the pallet's one detail. If there is none,
            ' nothing is stamped, yet the reply still says OK.
            strSQLClause = "Select InventoryPalletDtlID from WMSInventoryPalletDtl Where InventoryID=" & lInventoryID & " And PalletDtlID=" & G_objService.SB_MyTrim(rsTemp.Fields("PalletDtlID").Value)
            rsCheck = G_objService.DB_ExecSelectSQL(strSQLClause, False)
            If Not (rsCheck.EOF) Then
                oInventPalletDtl.LoadFromDB(rsCheck.Fields("InventoryPalletDtlID").Value)
                oInventPalletDtl.CheckFlag = 1
                oInventPalletDtl.CheckDate = Now()
                ' Records the value of LG_GetParaStr(101) as the checking person, the same source
                ' the other check and pick handlers use for person numbers.
                oInventPalletDtl.CheckPerSonNo = G_objService.LG_GetParaStr(101)
                oInventPalletDtl.PltDtlRealQty = decCount
                oInventPalletDtl.PltDtlRealLoctionNo = oLocation.LocationNo
                oInventPalletDtl.SaveToDB()
            End If
            SubMakeRetData(oDataRet, True, "OK!", "", "", "", -1)
            Return True
        Else
            lMixType = 1
            ' For a pallet with several details, the same call is made with False as its fourth
            ' argument, and each detail is counted later on the page the reply links to.
            oInvent.MakeInventPallet(1, lInventoryID, lPltID, False, False, oLocation.LocationNo)
        End If
        If (lMixType = 1) Then
            ' Needs the stock-take pallet row that MakeInventPallet should have made. If it is
            ' missing, nothing is written to oDataRet and the method returns False.
            rsTemp = G_objService.DB_ExecSelectSQL("Select InventoryPalletID From WMSInventoryPallet Where InventoryID=" & lInventoryID & " And PalletID=" & lPltID, False)
            If Not (rsTemp.EOF) Then
                lInventoryPalletID = G_objService.SB_MyVal(rsTemp.Fields("InventoryPalletID").Value)
                ' The page URL carries the stock-take pallet id, the user and MixType, so the page
                ' knows which pallet to count and in which mode.
                oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_InventPallet.aspx?InventoryPalletID=" & lInventoryPalletID & "&UID=" & strUID & "&MixType=" & lMixType
                If (lMixType = 0) Then
                    '纯托
                    oDataRet.ErrorMessage = "OK!"
                    oDataRet.IsOK = True
                    Return True
                Else
                    oDataRet.ErrorMessage = "混托,请根据货物明细盘点!"
                    oDataRet.IsOK = True
                    Return False
                End If
            End If
        End If
        Return bOK
    End Function
    '逐件盘点 
    Public Function HandleInventPalletDtl(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Records the counted quantity for one pallet detail, given by the PalletDtlID attribute,
        ' in the InventoryID stock-take. MakeInventPalletDtl returns the stock-take detail row,
        ' which is then marked as checked with ScanCount as the real quantity. Its real location
        ' is copied from the parent stock-take pallet.
        Dim i, lInventoryID, lInventoryPalletDtlID, lPltDtlID As Integer
        Dim bOK As Boolean
        Dim decCount As Decimal
        Dim strOPMsg(10), strErrorMsg(10), strSQLClause, strOrderNo, strBarCode As String
        Dim oInventPalletDtl As WMSInventoryPalletDtl
        Dim oInvent As WMSInventory
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrorMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrorMsg(i) = ""
        Next

        decCount = G_objService.SB_MyVal(oDataRecv.ScanCount)
        If (decCount < 1) Then
            SubMakeRetData(oDataRet, False, "数量不能为空!", "", "", "", -1)
            Return False
        End If
        lInventoryID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InventoryID"))
        If (lInventoryID < 1) Then
            SubMakeRetData(oDataRet, False, "InventoryID不能为空!", "", "", "", -1)
            Return False
        End If
        lPltDtlID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("PalletDtlID"))
        If (lPltDtlID < 1) Then
            SubMakeRetData(oDataRet, False, "PalletDtlID不能为空!", "", "", "", -1)
            Return False
        End If

        oInvent = New WMSInventory
        oInvent.SetService(G_objService)
        ' A result below 1 means no stock-take detail row was made; the stock-take object's error
        ' text is then added to the reply.
        lInventoryPalletDtlID = oInvent.MakeInventPalletDtl(1, lInventoryID, lPltDtlID, False, "")
        If (lInventoryPalletDtlID < 1) Then
            SubMakeRetData(oDataRet, False, "MakeInventPalletDtl错误!" & oInvent.ErrorMessage, "", "", "", -1)
            Return False
        End If
        oInventPalletDtl = New WMSInventoryPalletDtl
        oInventPalletDtl.SetService(G_objService)
        oInventPalletDtl.LoadFromDB(lInventoryPalletDtlID)
        oInventPalletDtl.CheckFlag = 1
        oInventPalletDtl.CheckDate = Now()
        oInventPalletDtl.CheckPerSonNo = G_objService.LG_GetParaStr(101)
        oInventPalletDtl.PltDtlRealQty = decCount
        oInventPalletDtl.SaveToDB()
        ' Copies the parent pallet's PltRealLoctionNo into every detail of the same stock-take
        ' pallet, not only this one. It runs after SaveToDB, so the row just saved gets the
        ' location too.
        strSQLClause = "Update WMSInventoryPalletDtl Set PltDtlRealLoctionNo=PltRealLoctionNo From WMSInventoryPalletDtl,WMSInventoryPallet Where WMSInventoryPalletDtl.InventoryPalletID=WMSInventoryPallet.InventoryPalletID And WMSInventoryPallet.InventoryPalletID=" & oInventPalletDtl.InventoryPalletID
        G_objService.DB_ExecUpdateSQL(strSQLClause, False)

        '明细盘点
        SubMakeRetData(oDataRet, True, "托盘扫描成功!", "", "", "", -1)
        Return True
    End Function
    ' 入库

    Public Function HandleQryInMain(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Finds an inbound order by the first 12 characters of the scanned barcode, so trailing
        ' characters are ignored. For example, a 14-character scan matches on its first 12. Only
        ' an order with ConfirmFlag below 1 gets a reply with its page URL, its InMainID as
        ' ReturnID and its InMainCode as RetCode.
        If (oDataRecv.BarCode1Array.Length > 0) Then
            Dim strSQL As String
            Dim rsTemp As ADODB.Recordset
            strSQL = "Select InMainID,InMainCode,ConfirmFlag From WMSInMain Where InBarCode='" & SubSQLStr(Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12)) & "'"
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not (rsTemp.EOF) Then
                ' ConfirmFlag 1 or above means the order has already been received in full, and
                ' the scanner is told so.
                If (rsTemp.Fields("ConfirmFlag").Value < 1) Then
                    Dim lInMainID As Integer
                    Dim strUID, strUrl As String
                    lInMainID = G_objService.SB_MyVal(rsTemp.Fields("InMainID").Value)
                    strUID = oDataRecv.MakeGetAttPara("UID")
                    ' The page is opened under the scanning user's UID, taken from the attributes.
                    oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_InMainRec.aspx?MainKey=" & lInMainID.ToString & "&UID=" & strUID & ""
                    oDataRet.ReturnID = G_objService.SB_MyVal(rsTemp.Fields("InMainID").Value)
                    oDataRet.RetCode = G_objService.SB_MyTrim(rsTemp.Fields("InMainCode").Value)
                    oDataRet.ErrorMessage = "OK!"
                    oDataRet.IsOK = True
                Else
                    SubMakeRetData(oDataRet, False, "条形码为" & oDataRecv.BarCode1Array(0) & "入库单已入库完成!", "", "", "", -1)
                End If
            Else
                SubMakeRetData(oDataRet, False, "未找到条形码为" & oDataRecv.BarCode1Array(0) & "的入库计划!", "", "", "", -1)
            End If
        Else
            SubMakeRetData(oDataRet, False, "条码不能为空!", "", "", "", -1)
            oDataRet.IsOK = False
        End If
    End Function

    '查询出库计划单
    Private Function HandleQryOutPreMain(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Finds an outbound plan by the first 12 characters of the barcode and returns its page
        ' URL, id and code. There is no status check, unlike HandleQryInMain.
        If (oDataRecv.BarCode1Array.Length > 0) Then
            Dim strSQL As String
            Dim rsTemp As ADODB.Recordset
            strSQL = "Select OutPreMainID,OutPreMainCode From WMSOutPreMain Where " & _
                " OutPreBarCode='" & SubSQLStr(Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12)) & "'"
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not (rsTemp.EOF) Then
                Dim lOutPreMainID As Integer
                Dim strUID As String
                lOutPreMainID = G_objService.SB_MyVal(rsTemp.Fields("OutPreMainID").Value)
                strUID = oDataRecv.MakeGetAttPara("UID")
                oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_OutPreMainRec.aspx?MainKey=" & lOutPreMainID & "&UID=" & strUID
                oDataRet.ReturnID = lOutPreMainID
                oDataRet.RetCode = G_objService.SB_MyTrim(rsTemp.Fields("OutPreMainCode").Value)
                oDataRet.ErrorMessage = "OK!"
                oDataRet.IsOK = True
                Return True
            Else
                SubMakeRetData(oDataRet, False, "未找到条形码为" & oDataRecv.BarCode1Array(0) & "的出库计划", "", "", "", -1)
            End If
        Else
            SubMakeRetData(oDataRet, False, "条码不能为空!", "", "", "", -1)
            oDataRet.IsOK = False
        End If
    End Function

    ''' <summary>
    ''' Finds any pallet by the first 12 characters of its barcode and returns its page URL. Unlike
    ''' HandleQryPallet, there is no OverFlag filter and no check of the inbound order, so pallets
    ''' that have been finished or not yet received are found as well.
    ''' </summary>
    Private Function HandleQryPalletByPltBC(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        If (oDataRecv.BarCode1Array.Length > 0) Then
            Dim strSQL As String
            Dim rsTemp As ADODB.Recordset
            strSQL = "Select * From WMSPallet Where " & _
                "PalletBarCode='" & SubSQLStr(Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12)) & "'"
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not (rsTemp.EOF) Then
                Dim lPalletID As Integer
                Dim strUID As String
                lPalletID = G_objService.SB_MyVal(rsTemp.Fields("PalletID").Value)
                strUID = oDataRecv.MakeGetAttPara("UID")
                oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_PalletRec.aspx?MainKey=" & lPalletID & "&UID=" & strUID
                oDataRet.ReturnID = lPalletID
                oDataRet.RetCode = G_objService.SB_MyTrim(rsTemp.Fields("PalletBarCode").Value)
                oDataRet.ErrorMessage = "OK!"
                oDataRet.IsOK = True
            Else
                SubMakeRetData(oDataRet, False, "为找条形码为" & oDataRecv.BarCode1Array(0) & "的托盘信息", "", "", "", -1)
            End If
        Else
            SubMakeRetData(oDataRet, False, "托盘条码不能为空！", "", "", "", -1)
        End If
    End Function
    ''' <summary>
    ''' Finds an outbound box record in WMSOutPallet by the first 12 characters of its box barcode
    ''' and returns its page URL, OutPalletID and box barcode.
    ''' </summary>
    Private Function HandleQryOutPalletByBoxBC(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        If (oDataRecv.BarCode1Array.Length > 0) Then
            Dim strSQL As String
            Dim rsTemp As ADODB.Recordset
            strSQL = "Select * From WMSOutPallet Where " & _
                "OutPalletBoxBarCode='" & SubSQLStr(Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12)) & "'"
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not (rsTemp.EOF) Then
                Dim lPalletID As Integer
                Dim strUID As String
                lPalletID = G_objService.SB_MyVal(rsTemp.Fields("OutPalletID").Value)
                strUID = oDataRecv.MakeGetAttPara("UID")
                oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_OutPalletRec.aspx?MainKey=" & lPalletID & "&UID=" & strUID
                oDataRet.ReturnID = lPalletID
                oDataRet.RetCode = G_objService.SB_MyTrim(rsTemp.Fields("OutPalletBoxBarCode").Value)
                oDataRet.ErrorMessage = "OK!"
                oDataRet.IsOK = True
            Else
                SubMakeRetData(oDataRet, False, "为找条形码为" & oDataRecv.BarCode1Array(0) & "的外托盘信息", "", "", "", -1)
            End If
        Else
            SubMakeRetData(oDataRet, False, "托盘条码不能为空！", "", "", "", -1)
        End If
    End Function
    ''' <summary>
    ''' Finds a location by its full barcode, with no 12-character cut, and links to the list of
    ''' pallets at that location. Only RetCode carries the location number; ReturnID is not set.
    ''' </summary>
    Private Function HandleQryPalletByLocation(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        If (oDataRecv.BarCode1Array.Length > 0) Then
            Dim strSQL As String
            Dim rsTemp As ADODB.Recordset
            Dim strLocationNo, strUID As String
            strSQL = "Select LocationNo From MTLocation Where BarCode='" & SubSQLStr(oDataRecv.BarCode1Array(0)) & "'"
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not (rsTemp.EOF) Then
                strLocationNo = G_objService.SB_MyTrim(rsTemp.Fields("LocationNo").Value)
                strUID = oDataRecv.MakeGetAttPara("UID")
                oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_PalletList.aspx?LocationNo=" & strLocationNo & "&UID=" & strUID
                oDataRet.RetCode = strLocationNo
                oDataRet.ErrorMessage = "OK!"
                oDataRet.IsOK = True
            Else
                SubMakeRetData(oDataRet, False, "为找条形码为" & oDataRecv.BarCode1Array(0) & "的库位", "", "", "", -1)
            End If
        Else
            SubMakeRetData(oDataRet, False, "库位条码不能为空！", "", "", "", -1)
        End If
    End Function

    ''' <summary>
    ''' Finds a pallet with OverFlag 0 by the first 12 characters of its barcode. Its inbound order
    ''' must have ConfirmFlag 1 or above. lType 0 links to the pallet page (ScanType 140); any other
    ''' value links to the combine page (ScanType 144).
    ''' </summary>
    Private Function HandleQryPallet(ByVal lType As Integer, ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        If (oDataRecv.BarCode1Array.Length > 0) Then
            Dim strSQL As String
            Dim rsTemp As ADODB.Recordset
            ' The inner join with WMSInMain means a pallet without an inbound order row is
            ' reported as not found.
            strSQL = "Select PalletID,PalletBarCode,WMSInMain.ConfirmFlag From WMSPallet,WMSInMain Where WMSPallet.InMainID=WMSInMain.InMainID And " & _
                "WMSPallet.OverFlag=0 And PalletBarCode='" & SubSQLStr(Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12)) & "'"
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not (rsTemp.EOF) Then
                ' A pallet whose inbound order is not yet confirmed is rejected, even though it
                ' exists.
                If G_objService.SB_MyVal(rsTemp.Fields("ConfirmFlag").Value) < 1 Then
                    SubMakeRetData(oDataRet, False, "入库未完成，不可操作！", "", "", "", -1)
                    Return False
                End If
                Dim lPalletID As Integer
                Dim strUID As String
                lPalletID = G_objService.SB_MyVal(rsTemp.Fields("PalletID").Value)
                strUID = oDataRecv.MakeGetAttPara("UID")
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
                SubMakeRetData(oDataRet, False, "为找条形码为" & oDataRecv.BarCode1Array(0) & "的托盘信息", "", "", "", -1)
            End If
        Else
            SubMakeRetData(oDataRet, False, "托盘条码不能为空！", "", "", "", -1)
            Return False
        End If
    End Function

    '拆分入库计划
    Public Function HandleSplitInItem(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Splits ScanCount pieces off the inbound item given by the InItemID attribute into a
        ' separate item with the cargo status from ScanClass, through
        ' WMSInItem.MakeInItemSeperate. The split must not exceed the pieces not yet on pallets,
        ' and the inbound order must not be confirmed yet.
        Dim i, lInItemID, lCargoStatus As Integer
        Dim decCount As Decimal
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strSQL As String
        Dim oInItem As WMSInItem
        Dim rsTemp As ADODB.Recordset
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        decCount = G_objService.SB_MyVal(oDataRecv.ScanCount)
        If (decCount <= 0) Then
            SubMakeRetData(oDataRet, False, "拆分件数不能为空！", "", "", "", -1)
            Return False
        End If
        ' ScanClass carries the cargo status; 0 is allowed and only negative values are rejected.
        lCargoStatus = G_objService.SB_MyVal(oDataRecv.ScanClass)
        If (lCargoStatus < 0) Then
            SubMakeRetData(oDataRet, False, "货物状态不能为空！", "", "", "", -1)
            Return False
        End If
        lInItemID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InItemID"))
        If (lInItemID < 1) Then
            SubMakeRetData(oDataRet, False, "InItemID不能为空！", "", "", "", -1)
            Return False
        End If
        ' UnPltQty is the planned quantity minus what the database function Fun_WMSQtyInItemPallet
        ' returns for the item.
        strSQL = "Select WMSInMain.ConfirmFlag,(InItemQty-dbo.Fun_WMSQtyInItemPallet(WMSInItem.InItemID)) AS UnPltQty From WMSInItem ,WMSInMain  Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInItem.InItemID=" & lInItemID
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not (rsTemp.EOF) Then
            If (G_objService.SB_MyVal(rsTemp.Fields("ConfirmFlag").Value) > 0) Then
                SubMakeRetData(oDataRet, False, "已入库完成，不可操作！", "", "", "", -1)
                Return False
            End If
            ' For example, InItemQty 30 with 12 counted on pallets leaves 18, so a split of 20 is
            ' rejected and a split of 18 is allowed.
            If (decCount > G_objService.SB_MyVal(rsTemp.Fields("UnPltQty").Value)) Then
                SubMakeRetData(oDataRet, False, "拆分件数不能大于未装托数量！", "", "", "", -1)
                Return False
            End If
        End If
        oInItem = New WMSInItem
        oInItem.SetService(G_objService)
        If (oInItem.MakeInItemSeperate(0, lInItemID, decCount, oInItem.InItemCargoNo, oInItem.InItemCodeNo, oInItem.InItemStyleNo, lCargoStatus, "1900-01-01") > 0) Then
            ' Success text is passed in the RetCode position, so this reply carries its message in
            ' RetCode rather than in ErrorMessage.
            SubMakeRetData(oDataRet, True, "", "拆分货物成功！", "", "", -1)
            Return True
        End If
        SubMakeRetData(oDataRet, False, "" & oInItem.ErrorMessage & "", "", "", "", -1)
        Return False
    End Function

    '入库计划商品扫描
    Public Function HandleMakeInPreMatCheck(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Records one scanned goods line against an inbound pre-plan (ScanType 109 and 110).
        ' BarCode1Array(0) is the pre-plan and BarCode2Array(0) the goods. The plan must exist and
        ' must not have become an actual inbound order yet, and the goods must be a valid
        ' material. The matching plan line is found or created, then a WMSInItemDtl holding
        ' ScanCount pieces is added under it.
        Dim i, lInPreItemID, lInPreMainID, nGet As Integer
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strMaterialNo, strSQL As String
        Dim oItemDtl As WMSInItemDtl, oMat As MTMaterial, rsTemp As ADODB.Recordset
        Dim oNewPreItem, oInPreItem As WMSInPreItem
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "入库计划条码不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "商品条码不能为空!", "", "", "", -1)
            Return False
        End If
        lInPreMainID = -1
        strMaterialNo = ""
        lInPreItemID = -1
        oMat = New MTMaterial
        oMat.SetService(G_objService)
        strSQL = "Select InPreMainID,WMSInPreMain.InMainID From WMSInPreMain Where WMSInPreMain.InPreBarCode='" & SubSQLStr(oDataRecv.BarCode1Array(0)) & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not (rsTemp.EOF) Then
            lInPreMainID = G_objService.SB_MyVal(rsTemp.Fields("InPreMainID").Value)
            ' An InMainID above 0 means the plan already has an inbound order, so no more goods
            ' may be scanned against it.
            If (G_objService.SB_MyVal(rsTemp.Fields("InMainID").Value) > 0) Then
                SubMakeRetData(oDataRet, False, "此入库计划已经实际入库，不可操作!", "", "", "", -1)
                Return False
            End If
        Else
            SubMakeRetData(oDataRet, False, "未找到条码为" & oDataRecv.BarCode1Array(0) & "的入库计划!", "", "", "", -1)
            Return False
        End If
        ' Only materials with ValidFlag 1 count; a barcode of a disabled material is reported as
        ' not found.
        strSQL = "Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialBarCode='" & SubSQLStr(oDataRecv.BarCode2Array(0)) & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not (rsTemp.EOF) Then
            strMaterialNo = G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo").Value)
            oMat.LoadFromDB(strMaterialNo)
        Else
            SubMakeRetData(oDataRet, False, "未找到条码为" & oDataRecv.BarCode2Array(0) & "的商品信息!", "", "", "", -1)
            Return False
        End If
        ' Looks for an existing plan line for this material. If there is none, a line is created
        ' with the material's name, style and code and InPreItemStatus 1.
        strSQL = "Select InPreItemID From WMSInPreItem Where InPreMainID=" & lInPreMainID & " And InPreItemCargoNo='" & strMaterialNo & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not (rsTemp.EOF) Then
            lInPreItemID = G_objService.SB_MyVal(rsTemp.Fields("InPreItemID").Value)
        Else
            oNewPreItem = New WMSInPreItem
            oNewPreItem.SetService(G_objService)
            oNewPreItem.InPreMainID = lInPreMainID
            oNewPreItem.InPreItemCargoNo = strMaterialNo
            oNewPreItem.InPreItemCargoName = oMat.MaterialNameC
            oNewPreItem.InPreItemStyleNo = oMat.CargoStyleNo
            oNewPreItem.InPreItemCodeNo = oMat.CargoCodeNo
            oNewPreItem.InPreItemStatus = 1
            oNewPreItem.SaveToDB()
            lInPreItemID = oNewPreItem.InPreItemID
        End If
        ' The new detail is linked only to the plan line and has an empty DtlBarCode, so each scan
        ' adds a separate detail row.
        oItemDtl = New WMSInItemDtl
        oItemDtl.SetService(G_objService)
        oItemDtl.InPreItemID = lInPreItemID
        oItemDtl.DtlBarCode = ""
        oItemDtl.DtlMKDate = Now
        ' ScanCount is converted directly with CDec and is not range-checked here.
        oItemDtl.DtlQty = CDec(oDataRecv.ScanCount)
        oItemDtl.MakingDate = Now
        If (oItemDtl.SaveToDB()) Then
            oInPreItem = New WMSInPreItem
            oInPreItem.SetService(G_objService)
            oInPreItem.LoadFromDB(lInPreItemID)
            nGet = 0
            ' Totals every detail under the plan line, so the report's received figure includes
            ' this scan and all earlier ones.
            rsTemp = G_objService.DB_ExecSelectSQL("Select Sum(DtlQty) As BarCodeQty From WMSInItemDtl Where InPreItemID=" & lInPreItemID, False)
            If Not (rsTemp.EOF) Then
                nGet = G_objService.SB_MyVal(rsTemp.Fields("BarCodeQty").Value)
            End If
            strOPMsg(0) = "货物名称: " & oInPreItem.InPreItemCargoName
            strOPMsg(1) = "货物型号: " & oInPreItem.InPreItemStyleNo
            strOPMsg(2) = "物料代码: " & oInPreItem.InPreItemCodeNo
            strOPMsg(3) = "应入库数: " & oInPreItem.InPreItemQty
            strOPMsg(4) = "已入库数: " & nGet
            strOPMsg(5) = "未入库数: " & (oInPreItem.InPreItemQty - nGet)
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
            Return True
        End If
        strErrMsg(0) = oItemDtl.ErrorMessage
        SubMakeRetData(oDataRet, False, "生成InItemDtl错误!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        Return False
    End Function

    Public Function HandleMakeInItemDtlIn(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        Dim bOK As Boolean
        Return bOK
    End Function

    Public Function HandleMakeInItemDtlOut(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        Dim bOK As Boolean
        Return bOK
    End Function

    '快递单商品验货
    Public Function HandleB2CScanMaterial(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Checks one item of an express order (ScanType 8000). The order's ExpressID arrives in
        ' ScanCount, and each request adds 1 to OutPreItemOutQty of the plan line for the scanned
        ' material. When no quantity is left across the order, the order's B2CStatus is set to 15,
        ' or to 25 when system value 21233 is positive, and the completion is logged.
        Dim i, nQty, nStatus As Integer
        Dim bOK As Boolean
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strSQL, strMaterialNo As String
        Dim rsTemp As ADODB.Recordset
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        ' Either BarCode1 or BarCode3 must be non-empty. Neither is used after this check.
        If (oDataRecv.BarCode1.Length < 1) And (oDataRecv.BarCode3.Length < 1) Then
            SubMakeRetData(oDataRet, False, "快递单条码和订单条码不能同时为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "商品条码不能为空!", "", "", "", -1)
            Return False
        End If
        ' ScanCount carries the ExpressID here, not a quantity, so a value below 1 means no order
        ' was matched.
        If (G_objService.SB_MyVal(oDataRecv.ScanCount) < 1) Then
            SubMakeRetData(oDataRet, False, "订单条码没有匹配成功!", "", "", "", -1)
            Return False
        End If
        strSQL = "Select MaterialNo From MTMaterial Where MTMaterial.MaterialBarCode='" & SubSQLStr(oDataRecv.BarCode2Array(0)) & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not (rsTemp.EOF) Then
            strMaterialNo = G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo").Value)
            ' If the order has several plan lines for the same material, the first row returned is
            ' the one updated.
            strSQL = "Select OutPreItemID,OutPreItemQty,OutPreItemOutQty from WMSOutPreItem Where OutPreItemCargoNo='" & strMaterialNo & "' And WMSOutPreItem.ExpressID =" & G_objService.SB_MyVal(oDataRecv.ScanCount)
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not (rsTemp.EOF) Then
                ' The remaining quantity must be positive. For example, a line with OutPreItemQty
                ' 3 and OutPreItemOutQty 3 is rejected as already fully scanned.
                nQty = G_objService.SB_MyVal(rsTemp.Fields("OutPreItemQty").Value) - G_objService.SB_MyVal(rsTemp.Fields("OutPreItemOutQty").Value)
                If (nQty > 0) Then
                    ' The increment is done in SQL, so the database adds 1 to the value it
                    ' currently holds.
                    strSQL = "Update WMSOutPreItem Set OutPreItemOutQty=OutPreItemOutQty+1 Where WMSOutPreItem.OutPreItemID =" & rsTemp.Fields("OutPreItemID").Value
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                Else
                    SubMakeRetData(oDataRet, False, "订单下此商品都已扫描，请检查!", "", "", "", -1)
                    Return False
                End If
                nQty = 0
                ' Sums what is left across all lines of the order after this scan. For example,
                ' lines A (2 ordered, 1 scanned) and B (1 of 1) reach 0 when A is scanned again.
                strSQL = "Select SUM(OutPreItemQty-OutPreItemOutQty) from WMSOutPreItem Where WMSOutPreItem.ExpressID =" & G_objService.SB_MyVal(oDataRecv.ScanCount)
                rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
                If Not (rsTemp.EOF) Then
                    nQty = G_objService.SB_MyVal(rsTemp.Fields(0).Value)
                End If
                If (nQty = 0) Then
                    SubMakeRetData(oDataRet, True, "订单已成功验货完成!", "", "", "", -1)
                    ' The "OK" = 1 parameter tells the scanner the whole order is finished, as
                    ' opposed to a single item scanned.
                    oDataRet.AddRetPara("OK", 1)
                    nStatus = 15
                    ' The numeric system value decides which status a fully checked order gets, 15
                    ' or 25.
                    If (G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21233)) > 0) Then
                        nStatus = 25
                    End If
                    strSQL = "Update B2CExpress Set B2CStatus=" & nStatus & " Where B2CExpress.ExpressID=" & G_objService.SB_MyVal(oDataRecv.ScanCount)
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                    ' The order-level log entry is written only on completion, not for each item
                    ' scanned.
                    modSysLog.G_MakeLogB2C(G_objService, modSysLog.SysLogType.Log_B2C_Express, "所有商品扫描验货成功!", G_objService.SB_MyVal(oDataRecv.ScanCount), -1, -1)
                Else
                    SubMakeRetData(oDataRet, True, "货物扫描成功!", "", "", "", -1)
                End If
            Else
                SubMakeRetData(oDataRet, False, "订单不包括此商品，请检查!", "", "", "", -1)
                Return False
            End If
        Else
            SubMakeRetData(oDataRet, False, "商品条码未找到对应的商品!", "", "", "", -1)
            Return False
        End If
        Return bOK
    End Function

    '快递单称重
    Public Function HandleB2CScanWeight(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Records an express order's weight (ScanType 8005). ExpressID arrives in ScanCount and
        ' the weight in ScanWT. B2CStatus is set to 20, or to 25 when system value 21234 is
        ' positive; script 98004 is run and a log line written. HandleB2CScanOut only accepts
        ' status 20, so with that system value set, orders weighed here cannot pass through it.
        Dim i, lExpressID, nStatus As Integer
        Dim bOK As Boolean
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strSQL, strCartLocate As String
        Dim rsTemp As ADODB.Recordset
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        If (oDataRecv.BarCode1.Length < 1) Then
            SubMakeRetData(oDataRet, False, "快递单条码不能为空!", "", "", "", -1)
            Return False
        End If
        lExpressID = G_objService.SB_MyVal(oDataRecv.ScanCount)
        If (lExpressID < 1) Then
            SubMakeRetData(oDataRet, False, "订单条码没有匹配成功!", "", "", "", -1)
            Return False
        End If
        strSQL = "Select B2CStatus,B2CStockWt From B2CExpress Where B2CExpress.ExpressID =" & lExpressID
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not (rsTemp.EOF) Then
            nStatus = 20
            If (G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21234)) > 0) Then
                nStatus = 25
            End If
            strCartLocate = ""
            ' The cart location is written only when exactly one BarCode2 was scanned; otherwise
            ' the existing value stays.
            If (oDataRecv.BarCode2Array.Length = 1) Then
                strCartLocate = ",CartLocateCode='" & SubSQLStr(oDataRecv.BarCode2Array(0)) & "'"
            End If
            ' The weight is stored after SB_MyVal conversion, while the log line below uses the
            ' raw ScanWT text.
            strSQL = "Update B2CExpress Set B2CStatus=" & nStatus & ",B2CStockWt=" & G_objService.SB_MyVal(oDataRecv.ScanWT) & strCartLocate & " Where ExpressID=" & lExpressID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            ' Runs script 98004 with the express id and the new status.
            modScript.SubExecScript(G_objService, 98004, lExpressID, nStatus, -1)
            modSysLog.G_MakeLogB2C(G_objService, modSysLog.SysLogType.Log_B2C_Express, "订单称重成功，重量为" & oDataRecv.ScanWT & "KG!", lExpressID, -1, -1)
            SubMakeRetData(oDataRet, True, "订单称重成功!", "", "", "", -1)
        Else
            SubMakeRetData(oDataRet, False, "未找到对应的订单!", "", "", "", -1)
            Return False
        End If
        Return bOK
    End Function

    '按数量扫描出库
    Public Function HandleB2CScanQty(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Picks goods against the outbound plan given by the OutPreMainID attribute, by count
        ' (ScanType 8010). When ScanCount is 0, each scanned barcode is one piece and repeats are
        ' merged; otherwise exactly one barcode carries that count. Every row is checked before
        ' any plan line changes, then OutPreItemOutQty grows by the picked count. arrScan rows
        ' hold barcode, count, material, plan line id and remaining quantity.
        Dim arrScan(100, 4) As String
        Dim i, k, nCount, lOutPreItemID, lOutPreMainID, nRow As Integer
        Dim decCount, decTotal As Decimal
        Dim bFind As Boolean
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strBarCode, strSQL As String
        Dim oMat As MTMaterial, oOutPreItem As WMSOutPreItem
        Dim rsTemp As ADODB.Recordset
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        nCount = 0
        lOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If (lOutPreMainID < 1) Then
            SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "商品条码不能为空!", "", "", "", -1)
            Return False
        End If
        strBarCode = ""
        decCount = G_objService.SB_MyVal(oDataRecv.ScanCount)
        ' In count-per-scan mode, barcodes are upper-cased before merging. For example, A, a, B
        ' give rows A:2 and B:1. At most 101 different barcodes fit in arrScan.
        If (decCount = 0) Then
            For i = 0 To oDataRecv.BarCode1Array.Length - 1
                bFind = False
                strBarCode = oDataRecv.BarCode1Array(i).ToUpper()
                If (strBarCode.Length > 0) Then
                    For k = 0 To nCount - 1
                        If (arrScan(k, 0) = strBarCode) Then
                            bFind = True
                            Exit For
                        End If
                    Next
                    If Not bFind Then
                        arrScan(nCount, 0) = strBarCode
                        arrScan(nCount, 1) = 1
                        nCount = nCount + 1
                    Else
                        arrScan(k, 1) = G_objService.SB_MyVal(arrScan(k, 1)) + 1
                    End If
                End If
            Next
        Else
            ' In fixed-count mode, the single barcode is kept as scanned and not upper-cased.
            If (oDataRecv.BarCode1Array.Length <> 1) Then
                SubMakeRetData(oDataRet, False, "商品条码只能一种!", "", "", "", -1)
                Return False
            End If
            nCount = 1
            arrScan(0, 0) = oDataRecv.BarCode1Array(0)
            arrScan(0, 1) = decCount
        End If
        If (nCount < 1) Then
            SubMakeRetData(oDataRet, False, "扫描商品合计数量错误!", "", "", "", -1)
            Return False
        End If
        strSQL = ""
        ' For each distinct barcode, finds its material and the matching plan line of this
        ' outbound plan, storing -1 and 0 when there is no such line.
        For i = 0 To nCount - 1
            strBarCode = arrScan(i, 0)
            arrScan(i, 2) = SubCvtBarCodeToMaterialNo(G_objService, strBarCode)
            rsTemp = G_objService.DB_ExecSelectSQL("Select OutPreItemID,OutPreItemQty,OutPreItemOutQty From WMSOutPreItem Where OutPreMainID=" & lOutPreMainID & " And OutPreItemCargoNo='" & arrScan(i, 2) & "'", False)
            If (rsTemp.EOF) Then
                arrScan(i, 3) = -1
                arrScan(i, 4) = 0
            Else
                arrScan(i, 3) = G_objService.SB_MyVal(rsTemp.Fields("OutPreItemID").Value)
                arrScan(i, 4) = G_objService.SB_MyVal(rsTemp.Fields("OutPreItemQty").Value) - G_objService.SB_MyVal(rsTemp.Fields("OutPreItemOutQty").Value)
            End If
        Next
        strErrorMsg = ""
        ' Every problem with every barcode is collected first, so one reply lists them all. For
        ' example, an unknown barcode shows both the no-material and the no-line messages.
        For i = 0 To nCount - 1
            If (arrScan(i, 2).Length = 0) Then
                strErrorMsg = strErrorMsg & "条码" & arrScan(i, 0) & "未匹配到对应商品!<BR>"
            End If
            If (G_objService.SB_MyVal(arrScan(i, 3)) < 1) Then
                strErrorMsg = strErrorMsg & "条码" & arrScan(i, 0) & "未找到对应的出库商品!<BR>"
            End If
            ' For example, a line with 3 left rejects a scanned count of 4, and the message names
            ' both numbers.
            If (G_objService.SB_MyVal(arrScan(i, 1)) > G_objService.SB_MyVal(arrScan(i, 4))) Then
                strErrorMsg = strErrorMsg & "条码" & arrScan(i, 0) & "扫描数量" & G_objService.SB_MyVal(arrScan(i, 1)) & "不能大于出库数量" & G_objService.SB_MyVal(arrScan(i, 4)) & "!<BR>"
            End If
        Next
        If (strErrorMsg.Length > 0) Then
            strErrMsg(0) = strErrorMsg
            SubMakeRetData(oDataRet, False, "扫描商品错误!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
            Return False
        End If
        oMat = New MTMaterial
        oMat.SetService(G_objService)
        oOutPreItem = New WMSOutPreItem
        oOutPreItem.SetService(G_objService)
        lOutPreItemID = -1
        ' Count-per-scan mode updates each plan line in turn. The remaining figure in each message
        ' is read from the object just saved.
        If (decCount = 0) Then
            decTotal = 0
            For i = 0 To nCount - 1
                lOutPreItemID = G_objService.SB_MyVal(arrScan(i, 3))
                If (lOutPreItemID > 0) Then
                    oOutPreItem.LoadFromDB(lOutPreItemID)
                    oOutPreItem.OutPreItemOutQty = oOutPreItem.OutPreItemOutQty + G_objService.SB_MyVal(arrScan(i, 1))
                    oOutPreItem.SaveToDB()
                End If
                decTotal = decTotal + G_objService.SB_MyVal(arrScan(i, 1))
                strOPMsg(1) = strOPMsg(1) & "条码" & arrScan(i, 0) & "出库" & arrScan(i, 1) & "件，剩余" & (oOutPreItem.OutPreItemQty - oOutPreItem.OutPreItemOutQty) & "件<BR>"
            Next
        Else
            ' Fixed-count mode updates the single line and shows what was ordered, scanned and
            ' left.
            lOutPreItemID = G_objService.SB_MyVal(arrScan(0, 3))
            oOutPreItem.LoadFromDB(lOutPreItemID)
            oOutPreItem.OutPreItemOutQty = oOutPreItem.OutPreItemOutQty + G_objService.SB_MyVal(arrScan(0, 1))
            oOutPreItem.SaveToDB()
            strOPMsg(1) = "商品条码: " & oDataRecv.BarCode1Array(0)
            strOPMsg(2) = "应出数量: " & oOutPreItem.OutPreItemQty
            strOPMsg(3) = "本次扫描: " & oDataRecv.ScanCount
            strOPMsg(4) = "未出数量: " & (oOutPreItem.OutPreItemQty - oOutPreItem.OutPreItemOutQty)
            ' When this line is finished, the scanner is told whether the whole plan is done or
            ' which lines remain open.
            If ((oOutPreItem.OutPreItemQty - oOutPreItem.OutPreItemOutQty) = 0) Then
                nRow = 0
                ' The *= operator is SQL Server's old outer-join syntax, so a plan line with no
                ' material row is still listed, with an empty name.
                strSQL = "Select OutPreItemID,OutPreItemQty,OutPreItemOutQty,MaterialNameC,LableName From WMSOutPreItem,MTMaterial Where WMSOutPreItem.OutPreItemCargoNo*=MTMaterial.MaterialNo And (OutPreItemQty-OutPreItemOutQty)>0 And WMSOutPreItem.OutPreMainID=" & lOutPreMainID
                rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
                If (rsTemp.EOF) Then
                    strOPMsg(5) = "拣货结果: 此订单已经全部拣货完成!"
                Else
                    While Not rsTemp.EOF
                        ' Only the first five open lines are shown, in slots 5 to 9; nRow still
                        ' counts every row.
                        If (nRow < 5) Then
                            strOPMsg(5 + nRow) = "未拣货货物" & (nRow + 1) & ": " & G_objService.SB_MyTrim(rsTemp.Fields("MaterialNameC").Value) & " (" & G_objService.SB_MyTrim(G_objService.SB_MyVal(rsTemp.Fields("OutPreItemQty").Value) - G_objService.SB_MyVal(rsTemp.Fields("OutPreItemOutQty").Value)) & ") 品牌：" & G_objService.SB_MyTrim(rsTemp.Fields("LableName").Value)
                        End If
                        rsTemp.MoveNext()
                        nRow = nRow + 1
                    End While
                End If
            End If
        End If
        SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        Return True
    End Function

    '查询入库托单
    Private Function HandleQryOBLIn(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Finds an order bill whose SubOrderBillCode or MBarCode equals the first 12 characters of
        ' the scan. Only a bill with OverFlag below 1 gets its page URL, OrderBillID and DRCode.
        ' The result is the reply's IsOK.
        If (oDataRecv.BarCode1Array.Length > 0) Then
            Dim strSQL As String
            Dim rsTemp As ADODB.Recordset
            Dim lOrderBillID As Integer
            Dim strUID As String
            strSQL = "Select OrderBillID,DRCode,OverFlag From SvcOrderBill Where SubOrderBillCode='" & SubSQLStr(Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12)) & "' OR MBarCode='" & SubSQLStr(Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12)) & "'"
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not (rsTemp.EOF) Then
                If (rsTemp.Fields("OverFlag").Value < 1) Then
                    lOrderBillID = G_objService.SB_MyVal(rsTemp.Fields("OrderBillID").Value)
                    strUID = oDataRecv.MakeGetAttPara("UID")
                    oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_OBLInRec.aspx?MainKey=" & lOrderBillID.ToString & "&UID=" & strUID & ""
                    oDataRet.ReturnID = G_objService.SB_MyVal(rsTemp.Fields("OrderBillID").Value)
                    oDataRet.RetCode = G_objService.SB_MyTrim(rsTemp.Fields("DRCode").Value)
                    oDataRet.ErrorMessage = "OK!"
                    oDataRet.IsOK = True
                Else
                    SubMakeRetData(oDataRet, False, "条形码为" & oDataRecv.BarCode1Array(0) & "入库托单已完成!", "", "", "", -1)
                End If
            Else
                SubMakeRetData(oDataRet, False, "未找到条形码为" & oDataRecv.BarCode1Array(0) & "的入库托单!", "", "", "", -1)
            End If
        Else
            SubMakeRetData(oDataRet, False, "条码不能为空!", "", "", "", -1)
            oDataRet.IsOK = False
        End If
        Return oDataRet.IsOK
    End Function

    '入库托单商品扫描
    Public Function HandleMakeOBLInMatCheck(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Records scanned goods against the order bill given by the OrderBillID attribute.
        ' ReadyItemQty grows on the bill's plan line for each material, and a line is created for
        ' a material not yet on the bill. Counting follows the same two modes as HandleB2CScanQty.
        ' In count-per-scan mode only, ScanWT gives the package count and ScanVOL an expiry date
        ' in yyyymmdd form.
        Dim arrScan(100, 3) As String
        Dim dtExpiry As Date
        Dim i, k, lInPreItemID, nCount, lOrderBillID, nPkgQty As Integer
        Dim decCount, decTotal As Decimal
        Dim bFind As Boolean
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strBarCode As String
        Dim strDate, strDay, strMonth, strYear As String
        Dim oInPreItem As WMSInPreItem, oMat As MTMaterial
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        nCount = 0
        lOrderBillID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OrderBillID"))
        If (lOrderBillID < 1) Then
            SubMakeRetData(oDataRet, False, "OrderBillID不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "商品条码不能为空!", "", "", "", -1)
            Return False
        End If
        strBarCode = ""
        decCount = G_objService.SB_MyVal(oDataRecv.ScanCount)
        ' ScanCount 0 means each scanned barcode is one piece, with barcodes upper-cased and
        ' merged. A non-zero count allows only one barcode.
        If (decCount = 0) Then
            For i = 0 To oDataRecv.BarCode1Array.Length - 1
                bFind = False
                strBarCode = oDataRecv.BarCode1Array(i).ToUpper()
                If (strBarCode.Length > 0) Then
                    For k = 0 To nCount - 1
                        If (arrScan(k, 0) = strBarCode) Then
                            bFind = True
                            Exit For
                        End If
                    Next
                    If Not bFind Then
                        arrScan(nCount, 0) = strBarCode
                        arrScan(nCount, 1) = 1
                        nCount = nCount + 1
                    Else
                        arrScan(k, 1) = G_objService.SB_MyVal(arrScan(k, 1)) + 1
                    End If
                End If
            Next
        Else
            If (oDataRecv.BarCode1Array.Length <> 1) Then
                SubMakeRetData(oDataRet, False, "商品条码只能一种!", "", "", "", -1)
                Return False
            End If
            nCount = 1
            arrScan(0, 0) = oDataRecv.BarCode1Array(0)
            arrScan(0, 1) = decCount
        End If
        If (nCount < 1) Then
            SubMakeRetData(oDataRet, False, "扫描商品合计数量错误!", "", "", "", -1)
            Return False
        End If
        ' Plan line ids for the bill are looked up once per distinct material, and -1 marks a
        ' material that is not yet on the bill.
        For i = 0 To nCount - 1
            strBarCode = arrScan(i, 0)
            arrScan(i, 2) = SubCvtBarCodeToMaterialNo(G_objService, strBarCode)
            arrScan(i, 3) = SubCvtCargoNoToInPreItemID(G_objService, lOrderBillID, arrScan(i, 2))
        Next
        strErrorMsg = ""
        ' Only barcodes without a material are errors here. A material missing from the bill is
        ' not rejected; it gets a new plan line below.
        For i = 0 To nCount - 1
            If (arrScan(i, 2).Length = 0) Then
                strErrorMsg = strErrorMsg & "条码" & arrScan(i, 0) & "未匹配到对应商品!<BR>"
            End If
        Next
        If (strErrorMsg.Length > 0) Then
            strErrMsg(0) = strErrorMsg
            SubMakeRetData(oDataRet, False, "扫描商品错误!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
            Return False
        End If
        ' ScanWT is used as the package count, and 0 or a negative value becomes 1.
        nPkgQty = G_objService.SB_MyVal(oDataRecv.ScanWT)
        If (nPkgQty <= 0) Then nPkgQty = 1
        dtExpiry = CDate("1900-01-01")
        ' A ScanVOL of 1 or less means no expiry, so the default date set just above stays. A
        ' larger value must have eight characters and be numerically above 20000100, and it is cut
        ' into year (characters 0-3), month (4-5) and day (6-7).
        If (G_objService.SB_MyVal(oDataRecv.ScanVOL) > 1) Then
            If (oDataRecv.ScanVOL.Length = 8) And (G_objService.SB_MyVal(oDataRecv.ScanVOL) > 20000100) Then
                strDate = oDataRecv.ScanVOL
                strYear = strDate.Substring(0, 4)
                strMonth = strDate.Substring(4, 2)
                strDay = strDate.Substring(6, 2)
                strDate = strYear & "-" & strMonth & "-" & strDay
                dtExpiry = G_objService.DB_MyDate(strDate)
                ' A string that DB_MyDate cannot turn into a real date comes back below 1910-01-01
                ' and is rejected with the expected format.
                If (dtExpiry < CDate("1910-01-01")) Then
                    SubMakeRetData(oDataRet, False, "保质日期错误,格式yyyymmdd", "", "", "", -1)
                    Return False
                End If
            Else
                SubMakeRetData(oDataRet, False, "保质日期必须为8位,格式yyyymmdd", "", "", "", -1)
                Return False
            End If
        End If
        oMat = New MTMaterial
        oMat.SetService(G_objService)
        oInPreItem = New WMSInPreItem
        oInPreItem.SetService(G_objService)
        decTotal = 0
        lInPreItemID = -1
        ' One WMSInPreItem object is reused: it is loaded for existing lines and cleared for new
        ' ones.
        For i = 0 To nCount - 1
            lInPreItemID = G_objService.SB_MyVal(arrScan(i, 3))
            If (lInPreItemID > 0) Then
                oInPreItem.LoadFromDB(lInPreItemID)
                oInPreItem.ReadyItemQty = oInPreItem.ReadyItemQty + G_objService.SB_MyVal(arrScan(i, 1))
                ' Amount, package count and expiry change only in count-per-scan mode. The package
                ' count grows by nPkgQty once per distinct barcode, not per piece, so five pieces
                ' of A with ScanWT 2 add 2 packages and 5 pieces.
                If (decCount = 0) Then
                    ' When system value 21081 is positive, the amount is recalculated as unit
                    ' price times the new ReadyItemQty instead of the package count growing.
                    If (G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21081)) > 0) Then
                        oInPreItem.InPreItemAmount = oInPreItem.InPreItemPri * oInPreItem.ReadyItemQty
                    Else
                        oInPreItem.ReadyItemPkgQty = oInPreItem.ReadyItemPkgQty + nPkgQty
                    End If
                    oInPreItem.ExpiryDate = dtExpiry
                End If
                oInPreItem.SaveToDB()
            Else
                ' ClearData resets the reused object before a new line is filled.
                ' MakeDefFromMaterial fills defaults from the cargo number, then name, style and
                ' code are overwritten from the loaded material.
                oInPreItem.ClearData(False)
                oInPreItem.OrderBillID = lOrderBillID
                oInPreItem.InPreItemCargoNo = G_objService.SB_MyTrim(arrScan(i, 2))
                oInPreItem.MakeDefFromMaterial()
                oMat.LoadFromDB(oInPreItem.InPreItemCargoNo)
                oInPreItem.InPreItemCargoName = oMat.MaterialNameC
                oInPreItem.InPreItemStyleNo = oMat.CargoStyleNo
                oInPreItem.InPreItemCodeNo = oMat.CargoCodeNo
                oInPreItem.InPreItemType = 1
                oInPreItem.ReadyItemQty = G_objService.SB_MyVal(arrScan(i, 1))
                If (decCount = 0) Then
                    If (G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21081)) > 0) Then
                        oInPreItem.InPreItemAmount = oInPreItem.InPreItemPri * oInPreItem.ReadyItemQty
                    Else
                        oInPreItem.ReadyItemPkgQty = oInPreItem.ReadyItemPkgQty + nPkgQty
                    End If
                    oInPreItem.ExpiryDate = dtExpiry
                End If
                oInPreItem.SaveToDB()
            End If
            decTotal = decTotal + G_objService.SB_MyVal(arrScan(i, 1))
            strOPMsg(1) = strOPMsg(1) & "条码" & arrScan(i, 0) & "入库" & arrScan(i, 1) & "件<BR>"
        Next
        SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        Return True
    End Function

    '平面库配货
    Public Function HandleOPAllocPlane(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Allocates ScanCount pieces from one pallet to the plane-storage allocation lines
        ' (PreItemType 1) of the OutPreItemID plan item. A pallet detail qualifies when it has the
        ' same inbound item as the allocation line, the pallet sits at that line's PreLocationNo,
        ' and both still have quantity left. Rows are consumed in order, each giving as much as it
        ' has until the count is used up, and the allocation line's PreItemDtlQty is lowered by
        ' what it received.
        Dim bOK, bRet As Boolean
        Dim i, nAvail, lOutPreItemID, lPltID, nPlaneQty As Integer
        Dim nMaxAvi, lOutPreItemDtlID, lPltDtlID As Integer
        Dim decScanQty, decCount As Decimal
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strSQL As String
        Dim oOutPreItem As WMSOutPreItem, oOutPreItemDtl As WMSOutPreItemDtl
        Dim rsTemp As ADODB.Recordset
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
            Return False
        End If
        decCount = G_objService.SB_MyVal(oDataRecv.ScanCount)
        decScanQty = decCount
        If (decCount <= 0) Then
            SubMakeRetData(oDataRet, False, "配货数量不能为空!", "", "", "", -1)
            Return False
        End If
        lOutPreItemID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreItemID"))
        If (lOutPreItemID < 1) Then
            SubMakeRetData(oDataRet, False, "OutPreItemID不能为空!", "", "", "", -1)
            Return False
        End If
        ' The pallet is found by the first 12 characters of the scan.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From WMSPallet where  PalletBarCode='" & SubSQLStr(Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12)) & "' ", False)
        If (rsTemp.EOF) Then
            SubMakeRetData(oDataRet, False, "未找到条码为" & Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12) & "的托盘信息！", "", "", "", -1)
            Return False
        End If
        lPltID = G_objService.SB_MyVal(rsTemp.Fields("PalletID").Value)
        oOutPreItem = New WMSOutPreItem
        oOutPreItem.SetService(G_objService)
        oOutPreItemDtl = New WMSOutPreItemDtl
        oOutPreItemDtl.SetService(G_objService)
        strSQL = "Select WMSPalletDtl.*,WMSOutPreItemDtl.* From WMSPalletDtl,WMSPallet,WMSOutPreItemDtl Where"
        strSQL = strSQL & " WMSPalletDtl.PalletID = WMSPallet.PalletID"
        strSQL = strSQL & " And WMSPalletDtl.InItemID=WMSOutPreItemDtl.InItemID "
        strSQL = strSQL & " And WMSPallet.LocationNo=WMSOutPreItemDtl.PreLocationNo"
        strSQL = strSQL & " And WMSOutPreItemDtl.PreItemType=1"
        strSQL = strSQL & " And (WMSPalletDtl.PalletInCount-WMSPalletDtl.AllocateQty)>0"
        strSQL = strSQL & " And WMSOutPreItemDtl.PreItemDtlQty>0"
        strSQL = strSQL & " And WMSOutPreItemDtl.OutPreItemID=" & lOutPreItemID
        strSQL = strSQL & " And WMSPallet.PalletID=" & lPltID
        strSQL = strSQL & " Order By WMSOutPreItemDtl.OutPreItemDtlID,WMSOutPreItemDtl.InItemID "
        rsTemp = New ADODB.Recordset
        G_objService.DB_GetRecordSet(rsTemp, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        If (rsTemp.EOF) Then
            SubMakeRetData(oDataRet, False, "此托盘不符合配货规则，请检查!", "", "", "", -1)
            Return False
        End If
        ' Adds up what is free across all matching rows, so the scan may not ask for more than the
        ' pallet can give in total.
        nAvail = 0
        While Not rsTemp.EOF
            nAvail = nAvail + G_objService.SB_MyVal(rsTemp.Fields("PalletInCount").Value) - G_objService.SB_MyVal(rsTemp.Fields("AllocateQty").Value)
            rsTemp.MoveNext()
        End While
        If (decCount > nAvail) Then
            SubMakeRetData(oDataRet, False, "数量大于托盘可配件数(" & nAvail & ")", "", "", "", -1)
            Return False
        End If
        ' A static cursor allows MoveFirst after the summing pass.
        rsTemp.MoveFirst()
        ' Only the first row's allocation quantity limits the scan, so for example a first line of
        ' 5 rejects 6 even if later lines want more.
        nPlaneQty = G_objService.SB_MyVal(rsTemp.Fields("PreItemDtlQty").Value)
        If (decCount > nPlaneQty) Then
            SubMakeRetData(oDataRet, False, "数量不能超过平面库配货数!", "", "", "", -1)
            Return False
        End If
        bOK = True
        ' For example, ScanCount 10 against rows with 6 and 8 free: the first row gives 6, leaving
        ' 4; the second gives 4, leaving 0; any further rows are skipped.
        While Not rsTemp.EOF
            lOutPreItemDtlID = G_objService.SB_MyVal(rsTemp.Fields("OutPreItemDtlID").Value)
            lPltDtlID = G_objService.SB_MyVal(rsTemp.Fields("PalletDtlID").Value)
            nMaxAvi = G_objService.SB_MyVal(rsTemp.Fields("PalletInCount").Value) - G_objService.SB_MyVal(rsTemp.Fields("AllocateQty").Value)
            oOutPreItemDtl.LoadFromDB(lOutPreItemDtlID)
            If (decCount > 0) Then
                ' When a row has no more free than is still needed (equal included), all of it is
                ' taken; otherwise only what is still needed is taken and the count drops to 0.
                If (nMaxAvi <= decCount) Then
                    If (oOutPreItem.MakeItemAllocatePalletDtl(lOutPreItemID, lPltDtlID, nMaxAvi, lOutPreItemDtlID, -1, True)) Then
                        decCount = decCount - nMaxAvi
                        oOutPreItemDtl.PreItemDtlQty = oOutPreItemDtl.PreItemDtlQty - nMaxAvi
                        oOutPreItemDtl.SaveToDB()
                    Else
                        ' A failed allocation is logged with its ids and the loop goes on without
                        ' lowering the count, so later rows may take the rest.
                        strErrorMsg = strErrorMsg & oOutPreItem.ErrorMessage & "<BR>"
                        bOK = False
                        G_objService.Sys_WriteDebug("严重错误，平面库配货 HandleOPPlaneScan", oOutPreItem.ErrorMessage & "(OutPreItemID=" & lOutPreItemID & " OutPreItemDtlID=" & lOutPreItemDtlID & " PalletDtlID=" & lPltDtlID & " MaxAviQty=" & nMaxAvi & ")")
                    End If
                Else
                    If (oOutPreItem.MakeItemAllocatePalletDtl(lOutPreItemID, lPltDtlID, decCount, lOutPreItemDtlID, -1, True)) Then
                        oOutPreItemDtl.PreItemDtlQty = oOutPreItemDtl.PreItemDtlQty - decCount
                        oOutPreItemDtl.SaveToDB()
                        decCount = 0
                    Else
                        strErrorMsg = strErrorMsg & oOutPreItem.ErrorMessage & "<BR>"
                        bOK = False
                        G_objService.Sys_WriteDebug("严重错误，平面库配货 HandleOPPlaneScan", oOutPreItem.ErrorMessage & "(OutPreItemID=" & lOutPreItemID & " OutPreItemDtlID=" & lOutPreItemDtlID & " PalletDtlID=" & lPltDtlID & " MaxAviQty=" & nMaxAvi & ")")
                    End If
                End If
            End If
            rsTemp.MoveNext()
        End While
        If (bOK) Then
            strOPMsg(0) = strOPMsg(0) & "托盘条码" & Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12) & "配货成功!（PCS:" & decScanQty & ")<BR>"
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        Else
            strErrMsg(0) = strErrorMsg
            ' The failure reply carries only the headline; the collected allocation errors are
            ' logged but not sent as HTML.
            SubMakeRetData(oDataRet, False, "托盘条码" & Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12) & "配货错误!", "", "", "", -1)
        End If
        Return bRet
    End Function

    '出库装箱配货
    Public Function HandleOPAllocPalletCon(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Allocates pieces from a scanned pallet to the OutPreMainID outbound plan (ScanType 127).
        ' A pallet with one detail is allocated directly with ScanCount through
        ' MakeAllocatePalletDtlCon. A pallet with several details instead gets a reply linking to
        ' a page where one is chosen, and a pallet with none is rejected.
        Dim bOK, bRet As Boolean
        Dim i, lOutPreMainID, lPltDtlID, lPltID, nDtlCount As Integer
        Dim decScanQty, decCount As Decimal
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strUID As String
        Dim oOutPreMain As WMSOutPreMain
        Dim rsTemp, rsCount, rsDtl As ADODB.Recordset
        strOrderNo = ""
        bOK = False
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
            Return False
        End If
        decCount = G_objService.SB_MyVal(oDataRecv.ScanCount)
        decScanQty = decCount
        lOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If (lOutPreMainID < 1) Then
            SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!", "", "", "", -1)
            Return False
        End If
        ' The pallet is found by the first 12 characters of the scan, and its PalletBarCode is
        ' reused for the page reply.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From WMSPallet where  PalletBarCode='" & SubSQLStr(Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12)) & "' ", False)
        If (rsTemp.EOF) Then
            SubMakeRetData(oDataRet, False, "未找到条码为" & Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12) & "的托盘信息！", "", "", "", -1)
            Return False
        End If
        lPltID = G_objService.SB_MyVal(rsTemp.Fields("PalletID").Value)
        lPltDtlID = -1
        oOutPreMain = New WMSOutPreMain
        oOutPreMain.SetService(G_objService)
        rsCount = G_objService.DB_ExecSelectSQL("Select COUNT(*) From WMSPalletDtl Where PalletID=" & lPltID, False)
        If Not (rsCount.EOF) Then
            nDtlCount = G_objService.SB_MyVal(rsCount.Fields(0).Value)
            If (nDtlCount = 0) Then
                SubMakeRetData(oDataRet, False, "未找到条码为" & Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12) & "的托盘明细信息！", "", "", "", -1)
                Return False
            End If
            ' With several details, nothing is allocated here; IsOK is True and the page finishes
            ' the job.
            If (nDtlCount > 1) Then
                strUID = oDataRecv.MakeGetAttPara("UID")
                oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_OutPreMainPallet.aspx?MainKey=" & lPltID & "&OutPreMainID=" & lOutPreMainID & "&UID=" & strUID
                oDataRet.ReturnID = lPltID
                oDataRet.RetCode = G_objService.SB_MyTrim(rsTemp.Fields("PalletBarCode").Value)
                oDataRet.ErrorMessage = "OK!"
                oDataRet.IsOK = True
                Return True
            End If
            ' With exactly one detail, its id is read and passed on, the same call
            ' HandleOPAllocPalletDtlCon makes with an id from attributes.
            rsDtl = G_objService.DB_ExecSelectSQL("Select PalletDtlID From WMSPalletDtl Where PalletID=" & lPltID, False)
            If Not (rsDtl.EOF) Then
                lPltDtlID = G_objService.SB_MyVal(rsDtl.Fields(0).Value)
            End If
            If (oOutPreMain.MakeAllocatePalletDtlCon(lOutPreMainID, lPltDtlID, decCount, -1)) Then
                bOK = True
            End If
        End If
        If (bOK) Then
            strOPMsg(0) = strOPMsg(0) & "托盘条码" & Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12) & "配货成功!（PCS:" & decScanQty & ")<BR>"
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        Else
            strErrMsg(0) = strErrorMsg
            SubMakeRetData(oDataRet, False, "托盘条码" & Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12) & "配货错误!", "", "", "", -1)
        End If
        Return bRet
    End Function

    '快递单出库
    Public Function HandleB2CScanOut(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Ships express orders (ScanType 8006). Every scanned express barcode whose order has
        ' B2CStatus exactly 20 is set to 25, with the current time as CurrOutDate and
        ' LG_GetParaStr(101) as CurrOutPsn. Orders in any other status get a red error line, and
        ' barcodes that match no order are silently left out.
        Dim i, nErr, nOK As Integer
        Dim bOK As Boolean
        Dim strOPMsg(10), strErrMsg(10), strWhere, strOrderNo, strSQL As String
        Dim rsTemp As ADODB.Recordset
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        If (oDataRecv.BarCode1.Length < 1) Then
            SubMakeRetData(oDataRet, False, "快递单条码不能为空!", "", "", "", -1)
            Return False
        End If
        strWhere = ""
        ' Builds " OR B2CExpress.B2CBarCode ='X'" for each barcode; dropping the first four
        ' characters removes the leading " OR " before the list is wrapped in brackets.
        For i = 0 To oDataRecv.BarCode1Array.Length - 1
            strWhere = strWhere & " OR B2CExpress.B2CBarCode ='" & SubSQLStr(oDataRecv.BarCode1Array(i)) & "'"
        Next
        If (strWhere.Length > 0) Then
            strWhere = "(" & Microsoft.VisualBasic.Right(strWhere, strWhere.Length - 4) & ")"
        End If
        nOK = 0
        nErr = 0
        strSQL = "Select ExpressID,B2CBarCode,CurrOutDate,CurrOutPsn,B2CStatus From B2CExpress Where " & strWhere
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        While Not rsTemp.EOF
            ' Only status 20, the value HandleB2CScanWeight writes when system value 21234 is not
            ' positive, can be shipped.
            If (G_objService.SB_MyVal(rsTemp.Fields("B2CStatus").Value) <> 20) Then
                strErrMsg(0) = strErrMsg(0) & "快递单" & G_objService.SB_MyTrim(rsTemp.Fields("B2CBarCode").Value) & "状态错误，必须为已称重状态！<BR>"
                nErr = nErr + 1
            Else
                strSQL = "Update B2CExpress Set B2CStatus=25,CurrOutDate=GetDate(),CurrOutPsn='" & G_objService.LG_GetParaStr(101) & "' Where ExpressID=" & G_objService.SB_MyVal(rsTemp.Fields("ExpressID").Value)
                G_objService.DB_ExecUpdateSQL(strSQL, False)
                strOPMsg(0) = strOPMsg(0) & "快递单" & G_objService.SB_MyTrim(rsTemp.Fields("B2CBarCode").Value) & "成功出库！<BR>"
                nOK = nOK + 1
            End If
            rsTemp.MoveNext()
        End While
        ' The reply succeeds if at least one order shipped, and the HTML lists each order's result
        ' either way.
        If (nOK > 0) Then
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        Else
            SubMakeRetData(oDataRet, False, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        End If
        Return bOK
    End Function

    '根据盘点条码查找盘点单
    Public Function HandleQryInvent(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Finds a stock-take by the first 12 characters of its barcode and links to its main
        ' scanner page, passing InventoryID and UID in the URL.
        Dim bOK As Boolean
        Dim lInventoryID As Integer = -1
        If (oDataRecv.BarCode1Array.Length > 0) Then
            Dim rsTemp As ADODB.Recordset
            Dim strSQL As String = "Select InventoryID From WMSInventory Where InventoryBarCode='" & SubSQLStr(Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12)) & "'"
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            ' A recordset of Nothing skips both branches and leaves oDataRet as it was.
            If rsTemp IsNot Nothing Then
                If Not (rsTemp.EOF) Then
                    lInventoryID = G_objService.SB_MyVal(rsTemp.Fields(0).Value)
                    Dim strUID As String = oDataRecv.MakeGetAttPara("UID")
                    oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HandleMainWMSInventory.aspx?InventoryID=" & lInventoryID & "&UID=" & strUID
                    oDataRet.ErrorMessage = "OK!"
                    oDataRet.IsOK = True
                Else
                    SubMakeRetData(oDataRet, False, "盘点条码 " & oDataRecv.BarCode1Array(0) & " 不存在", "", "", "", -1)
                End If
            End If
        Else
            SubMakeRetData(oDataRet, False, "盘点条码不能为空 ！", "", "", "", -1)
            oDataRet.IsOK = False
        End If
        Return bOK
    End Function

    '检查托盘条码是否已存在
    Private Function SubCheckPalletBarCodeUnique(ByVal ArrPltBarCode() As String) As Boolean
        ' Checks that none of the given barcodes already exists in WMSPallet. If any do, it lists
        ' them in strErrorMsg and returns False. Callers always pass at least one barcode; with an
        ' empty array the string would be only "0" and Right would be asked for -3 characters,
        ' which it rejects.
        Dim i As Integer
        Dim rsTemp As ADODB.Recordset
        ' The seed "0" makes the first piece read "0 OR PalletBarCode='A'", so cutting four
        ' characters removes exactly "0 OR". ["A","B"] becomes "( PalletBarCode='A' OR
        ' PalletBarCode='B')".
        Dim strWhere As String = CStr(0)
        Dim strSQL As String
        For i = 0 To ArrPltBarCode.Length - 1
            strWhere = strWhere & " OR PalletBarCode='" & SubSQLStr(ArrPltBarCode(i)) & "'"
        Next
        If (strWhere.Length > 0) Then
            strWhere = "(" & Microsoft.VisualBasic.Right(strWhere, strWhere.Length - 4) & ")"
        End If
        strSQL = "Select PalletBarCode From WMSPallet Where " & strWhere
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Each existing barcode is added to the field, followed by a space, and the list is then
        ' wrapped in the fixed message.
        If Not (rsTemp.EOF) Then
            strErrorMsg = ""
            While Not rsTemp.EOF
                strErrorMsg = strErrorMsg & G_objService.SB_MyTrim(rsTemp.Fields("PalletBarCode").Value) & " "
                rsTemp.MoveNext()
            End While
            strErrorMsg = "托盘条码" & strErrorMsg & "重复!"
            Return False
        End If
        Return True
    End Function

    '检查箱子条码是否已存在
    Private Function SubCheckDtlBarCodeUnique(ByVal ArrDtlBarCode() As String) As Boolean
        ' Same check as SubCheckPalletBarCodeUnique, but against DtlBarCode in WMSInItemDtl. A
        ' detail that has already been sent out still counts as a clash.
        Dim i As Integer
        Dim rsTemp As ADODB.Recordset
        Dim strWhere As String = CStr(0)
        Dim strSQL As String
        For i = 0 To ArrDtlBarCode.Length - 1
            strWhere = strWhere & " OR DtlBarCode='" & SubSQLStr(ArrDtlBarCode(i)) & "'"
        Next
        If (strWhere.Length > 0) Then
            strWhere = "(" & Microsoft.VisualBasic.Right(strWhere, strWhere.Length - 4) & ")"
        End If
        strSQL = "Select DtlBarCode From WMSInItemDtl Where " & strWhere
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not (rsTemp.EOF) Then
            strErrorMsg = ""
            While Not rsTemp.EOF
                strErrorMsg = strErrorMsg & G_objService.SB_MyTrim(rsTemp.Fields("DtlBarCode").Value) & " "
                rsTemp.MoveNext()
            End While
            strErrorMsg = "箱子条码" & strErrorMsg & "重复!"
            Return False
        End If
        Return True
    End Function

    '按箱入库
    Public Function HandleMakeBoxIn(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Receives goods box by box (ScanType 111). BarCode2Array holds the one box barcode and
        ' BarCode1Array the goods, one piece per scan. The box becomes a WMSInItemDtl under the
        ' InMainID inbound order, and each material in it a WMSInItemDtlCargo row with its count.
        ' With IgnoreFlag set, the scan adds to an existing box; otherwise the box barcode must be
        ' new.
        Dim i, k, lInMainID, lItemDtlID As Integer
        Dim strOPMsg(10), strErrMsg(10), strBoxBarCode, strOrderNo, strMatName, strCargoNo As String
        Dim dtScan As System.Data.DataTable
        Dim drNew As System.Data.DataRow
        Dim bFind As Boolean
        Dim oDtlCargo As WMSInItemDtlCargo, oItemDtl As WMSInItemDtl
        Dim rsTemp As ADODB.Recordset
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "箱子条码不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length > 1) Then
            SubMakeRetData(oDataRet, False, "箱子条码只能一个!", "", "", "", -1)
            Return False
        End If
        strErrorMsg = ""
        strBoxBarCode = oDataRecv.BarCode2Array(0)
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "商品条码不能为空!", "", "", "", -1)
            Return False
        End If
        lInMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InMainID"))
        If (lInMainID < 1) Then
            SubMakeRetData(oDataRet, False, "InMainID不能为空!", "", "", "", -1)
            Return False
        End If
        lItemDtlID = -1
        ' Adding to an existing box needs its ItemDtlID; a positive lItemDtlID later selects the
        ' merge path.
        If (oDataRecv.IgnoreFlag > 0) Then
            rsTemp = G_objService.DB_ExecSelectSQL("Select ItemDtlID From WMSInItemDtl Where DtlBarCode='" & SubSQLStr(strBoxBarCode) & "'", False)
            If Not (rsTemp.EOF) Then
                lItemDtlID = G_objService.SB_MyVal(rsTemp.Fields("ItemDtlID").Value)
            Else
                SubMakeRetData(oDataRet, False, "未找到已有的箱子!", "", "", "", -1)
                Return False
            End If
        ElseIf (Not SubCheckDtlBarCodeUnique(oDataRecv.BarCode2Array)) Then
            SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
            Return False
        End If
        ' The DataTable collects one row per distinct goods barcode with its count, name and cargo
        ' number. Barcodes are compared as scanned, without upper-casing, so X, X, Y gives X:2 and
        ' Y:1.
        dtScan = New System.Data.DataTable
        dtScan.Columns.Add("MatBarCode", Type.GetType("System.String"))
        dtScan.Columns.Add("ScanCount", Type.GetType("System.Int32"))
        dtScan.Columns.Add("MaterialName", Type.GetType("System.String"))
        dtScan.Columns.Add("CargoNo", Type.GetType("System.String"))
        For i = 0 To oDataRecv.BarCode1Array.Length - 1
            bFind = False
            For k = 0 To dtScan.Rows.Count - 1
                If (dtScan.Rows(k)("MatBarCode") = oDataRecv.BarCode1Array(i)) Then
                    bFind = True
                    dtScan.Rows(k)("ScanCount") = dtScan.Rows(k)("ScanCount") + 1
                    Exit For
                End If
            Next
            If Not bFind Then
                drNew = dtScan.NewRow()
                drNew("MatBarCode") = oDataRecv.BarCode1Array(i)
                drNew("ScanCount") = 1
                drNew("MaterialName") = ""
                drNew("CargoNo") = ""
                dtScan.Rows.Add(drNew)
            End If
        Next
        ' Every barcode must map to a material before anything is written, so one unknown barcode
        ' leaves the box untouched.
        For k = 0 To dtScan.Rows.Count - 1
            strCargoNo = SubCvtMatBarCodeToCargoNo(G_objService, dtScan.Rows(k)("MatBarCode"), strMatName)
            dtScan.Rows(k)("MaterialName") = strMatName
            dtScan.Rows(k)("CargoNo") = strCargoNo
            If (strCargoNo.Length = 0) Then
                SubMakeRetData(oDataRet, False, "条码" & dtScan.Rows(k)("MatBarCode") & "未找到对应的商品", "", "", "", -1)
                Return False
            End If
        Next
        oDtlCargo = New WMSInItemDtlCargo
        oDtlCargo.SetService(G_objService)
        If (lItemDtlID < 1) Then
            oItemDtl = New WMSInItemDtl
            oItemDtl.SetService(G_objService)
            oItemDtl.InMainID = lInMainID
            oItemDtl.DtlBarCode = strBoxBarCode
            oItemDtl.MakingDate = Now
            ' The new detail's ItemDtlID becomes the parent of every cargo row written below.
            If (oItemDtl.SaveToDB()) Then
                lItemDtlID = oItemDtl.ItemDtlID
            Else
                SubMakeRetData(oDataRet, False, oItemDtl.ErrorMessage, "", "", "", -1)
                Return False
            End If
            ' On a new box, each distinct barcode writes its own cargo row, and the reused object
            ' is cleared before each one.
            For k = 0 To dtScan.Rows.Count - 1
                oDtlCargo.ClearData(False)
                oDtlCargo.InMainID = lInMainID
                oDtlCargo.InItemDtlID = lItemDtlID
                oDtlCargo.DtlCargoBarCode = dtScan.Rows(k)("MatBarCode")
                oDtlCargo.DtlCargoNo = dtScan.Rows(k)("CargoNo")
                oDtlCargo.DtlCargoQty = dtScan.Rows(k)("ScanCount")
                oDtlCargo.MakingDate = Now
                oDtlCargo.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oDtlCargo.SaveToDB()
            Next
        Else
            ' On an existing box, rows are matched by cargo number. A match has the scanned count
            ' added to it; otherwise a new row is made. Either way SaveToDB writes the row.
            For k = 0 To dtScan.Rows.Count - 1
                rsTemp = G_objService.DB_ExecSelectSQL("Select InItemDtlCargoID From WMSInItemDtlCargo Where InItemDtlID=" & lItemDtlID & " And DtlCargoNo='" & dtScan.Rows(k)("CargoNo") & "'", False)
                If Not (rsTemp.EOF) Then
                    oDtlCargo.LoadFromDB(rsTemp.Fields("InItemDtlCargoID").Value)
                    oDtlCargo.DtlCargoQty = oDtlCargo.DtlCargoQty + dtScan.Rows(k)("ScanCount")
                Else
                    oDtlCargo.ClearData(False)
                    oDtlCargo.InMainID = lInMainID
                    oDtlCargo.InItemDtlID = lItemDtlID
                    oDtlCargo.DtlCargoBarCode = dtScan.Rows(k)("MatBarCode")
                    oDtlCargo.DtlCargoNo = dtScan.Rows(k)("CargoNo")
                    oDtlCargo.DtlCargoQty = dtScan.Rows(k)("ScanCount")
                    oDtlCargo.MakingDate = Now
                    oDtlCargo.MakingPersonNo = G_objService.LG_GetParaStr(101)
                End If
                oDtlCargo.SaveToDB()
            Next
        End If
        ' The reply lists each material name with the count scanned in this request, not the box
        ' total.
        strOPMsg(0) = ""
        For k = 0 To dtScan.Rows.Count - 1
            strOPMsg(0) = strOPMsg(0) & "名称：" & dtScan.Rows(k)("MaterialName") & " 数量：" & dtScan.Rows(k)("ScanCount") & "<BR>"
        Next
        SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        Return True
    End Function

    '托盘验货
    Public Function HandleOPChkPallet(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Checks a pallet against its allocations (ScanType 122). The scanned count must equal
        ' exactly the total PreItemDtlQty of the unchecked type-0 allocation lines of the
        ' OutPreMainID plan on this pallet's details. Then every such line is marked checked, with
        ' its allocated quantity as the checked quantity.
        Dim i, lOutPreMainID, lPltID As Integer
        Dim decCount As Decimal
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strSQL As String
        Dim oOutPreItemDtl As WMSOutPreItemDtl
        Dim rsTemp As ADODB.Recordset
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
            Return False
        End If
        decCount = G_objService.SB_MyVal(oDataRecv.ScanCount)
        If (decCount <= 0) Then
            SubMakeRetData(oDataRet, False, "配货数量不能为空!", "", "", "", -1)
            Return False
        End If
        lOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If (lOutPreMainID < 1) Then
            SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!", "", "", "", -1)
            Return False
        End If
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From WMSPallet where  PalletBarCode='" & SubSQLStr(Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12)) & "' ", False)
        If (rsTemp.EOF) Then
            SubMakeRetData(oDataRet, False, "未找到条码为" & Microsoft.VisualBasic.Left(oDataRecv.BarCode1Array(0), 12) & "的托盘信息！", "", "", "", -1)
            Return False
        End If
        lPltID = G_objService.SB_MyVal(rsTemp.Fields("PalletID").Value)
        oOutPreItemDtl = New WMSOutPreItemDtl
        oOutPreItemDtl.SetService(G_objService)
        ' Sums only lines with PreChkFlag 0, so a pallet checked once has nothing left to match a
        ' second time.
        strSQL = "Select SUM(PreItemDtlQty) AS AllocQty From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
        strSQL = strSQL & " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
        strSQL = strSQL & " And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag=0 And WMSOutPreItem.OutPreMainID =" & lOutPreMainID & " and WMSPalletDtl.PalletID=" & lPltID
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not (rsTemp.EOF) Then
            ' For example, allocations of 8 and 4 need a scan of exactly 12; 10 or 13 is rejected
            ' and nothing is marked.
            If (G_objService.SB_MyVal(rsTemp.Fields("AllocQty").Value) <> decCount) Then
                SubMakeRetData(oDataRet, False, "验货PCS不等于配货PCS!", "", "", "", -1)
                Return False
            End If
        Else
            SubMakeRetData(oDataRet, False, "未找到托盘配货信息!", "", "", "", -1)
            Return False
        End If
        ' The same filter as the sum, so exactly the lines that were counted get marked.
        strSQL = "Select OutPreItemDtlID From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
        strSQL = strSQL & " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
        strSQL = strSQL & " And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag=0 And WMSOutPreItem.OutPreMainID =" & lOutPreMainID & " and WMSPalletDtl.PalletID=" & lPltID
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        While Not rsTemp.EOF
            If (oOutPreItemDtl.LoadFromDB(rsTemp.Fields("OutPreItemDtlID").Value)) Then
                oOutPreItemDtl.PreChkFlag = 1
                oOutPreItemDtl.PreChkDate = Now
                oOutPreItemDtl.PreChkPersonNo = G_objService.LG_GetParaStr(101)
                ' The checked quantity is the allocated quantity itself, since the count was
                ' already required to match.
                oOutPreItemDtl.PreChkQty = oOutPreItemDtl.PreItemDtlQty
                oOutPreItemDtl.SaveToDB()
            End If
            rsTemp.MoveNext()
        End While
        SubMakeRetData(oDataRet, True, "OK!", "", "", "", -1)
        Return True
    End Function

    '逐件入库
    Private Function HandleOPScanMatBarCode(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Receives goods piece by piece onto a pallet (ScanType 105). BarCode1Array holds goods
        ' and BarCode2Array(0) the pallet barcode, which is upper-cased. Goods are merged and
        ' mapped to materials, then to inbound items of the InMainID order; a material not on the
        ' order gets a new item whose planned quantity is the scanned count. Each row is then
        ' added to the pallet with MakePallet, and the pallet is created from the first row if its
        ' barcode is new.
        Dim arrScan(100, 3) As String
        Dim i, k, lInMainID, nCount, lPltID, nStart As Integer
        Dim decCount, decTotal As Decimal
        Dim bFind As Boolean
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strBarCode, strPltBarCode As String
        Dim oPallet As WMSPallet, oInItem As WMSInItem
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        nCount = 0
        lInMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InMainID"))
        If (lInMainID < 1) Then
            SubMakeRetData(oDataRet, False, "InMainID不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "商品条码不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "箱子条码不能为空!", "", "", "", -1)
            Return False
        End If
        strBarCode = ""
        decCount = G_objService.SB_MyVal(oDataRecv.ScanCount)
        If (decCount = 0) Then
            For i = 0 To oDataRecv.BarCode1Array.Length - 1
                bFind = False
                strBarCode = oDataRecv.BarCode1Array(i).ToUpper()
                If (strBarCode.Length > 0) Then
                    For k = 0 To nCount - 1
                        If (arrScan(k, 0) = strBarCode) Then
                            bFind = True
                            Exit For
                        End If
                    Next
                    If Not bFind Then
                        arrScan(nCount, 0) = strBarCode
                        arrScan(nCount, 1) = 1
                        nCount = nCount + 1
                    Else
                        arrScan(k, 1) = G_objService.SB_MyVal(arrScan(k, 1)) + 1
                    End If
                End If
            Next
        Else
            If (oDataRecv.BarCode1Array.Length <> 1) Then
                SubMakeRetData(oDataRet, False, "商品条码只能一种!", "", "", "", -1)
                Return False
            End If
            nCount = 1
            arrScan(0, 0) = oDataRecv.BarCode1Array(0)
            arrScan(0, 1) = decCount
        End If
        If (nCount < 1) Then
            SubMakeRetData(oDataRet, False, "扫描商品合计数量错误!", "", "", "", -1)
            Return False
        End If
        ' arrScan columns: 0 barcode, 1 count, 2 material number, 3 inbound item id (as text).
        For i = 0 To nCount - 1
            strBarCode = arrScan(i, 0)
            arrScan(i, 2) = SubCvtBarCodeToMaterialNo(G_objService, strBarCode)
            arrScan(i, 3) = SubCvtCargoNoToInItemID(G_objService, lInMainID, arrScan(i, 2))
        Next
        strErrorMsg = ""
        For i = 0 To nCount - 1
            If (arrScan(i, 2).Length = 0) Then
                strErrorMsg = strErrorMsg & "条码" & arrScan(i, 0) & "未匹配到对应商品!<BR>"
            End If
        Next
        If (strErrorMsg.Length > 0) Then
            strErrMsg(0) = strErrorMsg
            SubMakeRetData(oDataRet, False, "扫描商品错误!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
            Return False
        End If
        ' An item is added to the order only for materials it does not yet contain, with the
        ' scanned count as its plan.
        For i = 0 To nCount - 1
            If (G_objService.SB_MyVal(arrScan(i, 3)) < 1) Then
                oInItem = New WMSInItem
                oInItem.SetService(G_objService)
                oInItem.InItemCargoNo = arrScan(i, 2)
                oInItem.MakeDefFromMaterial()
                oInItem.InItemQty = G_objService.SB_MyVal(arrScan(i, 1))
                oInItem.InMainID = lInMainID
                oInItem.SaveToDB()
                arrScan(i, 3) = oInItem.InItemID
            End If
        Next
        oPallet = New WMSPallet
        oPallet.SetService(G_objService)
        nStart = 0
        strPltBarCode = oDataRecv.BarCode2Array(0).ToUpper()
        ' The empty fourth argument means no error text is collected from the lookup.
        lPltID = SubCvtPalletBarCodeToID(G_objService, strPltBarCode, "", "")
        ' AndAlso makes MakePallet run only when the barcode did not resolve. Creating the pallet
        ' uses the first row, so the loop below starts at 1; an existing pallet receives every
        ' row.
        If (lPltID < 1) AndAlso oPallet.MakePallet(-1, G_objService.SB_MyVal(arrScan(0, 3)), strPltBarCode, G_objService.SB_MyVal(arrScan(0, 1)), 1, "", 0) Then
            lPltID = oPallet.PalletID
            nStart = 1
        End If
        If (lPltID < 1) Then
            SubMakeRetData(oDataRet, False, arrScan(0, 0) & "装托错误!" & oPallet.ErrorMessage, "", "", "", -1)
            Return False
        End If
        ' A failure stops at that row, but rows already added stay on the pallet.
        For i = nStart To nCount - 1
            If Not oPallet.MakePallet(lPltID, G_objService.SB_MyVal(arrScan(i, 3)), strPltBarCode, G_objService.SB_MyVal(arrScan(i, 1)), 1, "", 0) Then
                SubMakeRetData(oDataRet, False, arrScan(i, 0) & "装托错误!" & oPallet.ErrorMessage, "", "", "", -1)
                Return False
            End If
        Next
        decTotal = 0
        For i = 0 To nCount - 1
            decTotal = decTotal + G_objService.SB_MyVal(arrScan(i, 1))
            strOPMsg(1) = strOPMsg(1) & "条码" & arrScan(i, 0) & "入库" & arrScan(i, 1) & "件<BR>"
        Next
        ' The total adds up every row's count, for example 3 of A and 2 of B give 5.
        strOPMsg(0) = "共入库" & decTotal & "件"
        SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        Return True
    End Function

    '根据货物编码查找入库货物ID
    Private Function SubCvtCargoNoToInItemID(ByVal G_objService As SysServer, ByVal lInMainID As Integer, ByVal strMaterialNo As String) As Integer
        ' Picks the inbound item of the given order for a material, preferring the first whose
        ' InItemQty is still above the quantity Fun_WMSQtyInItemPallet returns. For example, rows
        ' (10 planned, 10 on pallets) and (5, 2) give the second row. When every row is full, the
        ' first row is returned; an empty material or no row gives -1.
        If (strMaterialNo.Length = 0) Then
            Return -1
        End If
        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String
        strSQL = "Select InItemID,InItemQty,dbo.Fun_WMSQtyInItemPallet(WMSInItem.InItemID) AS PalletQty From WMSInItem Where (InMainID=" & lInMainID & ") And InItemCargoNo='" & strMaterialNo & "'"
        rsTemp = New ADODB.Recordset
        G_objService.DB_GetRecordSet(rsTemp, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        If (rsTemp.EOF) Then
            Return -1
        End If
        While Not rsTemp.EOF
            If (G_objService.SB_MyVal(rsTemp.Fields("InItemQty").Value) > G_objService.SB_MyVal(rsTemp.Fields("PalletQty").Value)) Then
                Return G_objService.SB_MyVal(rsTemp.Fields("InItemID").Value)
            End If
            rsTemp.MoveNext()
        End While
        ' A static cursor allows the step back to the first row after the scan found no item with
        ' room.
        rsTemp.MoveFirst()
        Return G_objService.SB_MyVal(rsTemp.Fields("InItemID").Value)
    End Function

    '根据货物编码查找出库计划货物ID
    Private Function SubCvtCargoNoToOutPreItemID(ByVal G_objService As SysServer, ByVal lOutPreMainID As Integer, ByVal strMaterialNo As String) As Integer
        ' Returns the first plan line of the outbound plan for the material, or -1 for an empty
        ' material number or no match.
        If (strMaterialNo.Length = 0) Then
            Return -1
        End If
        Dim rsTemp As ADODB.Recordset
        rsTemp = G_objService.DB_ExecSelectSQL("Select OutPreItemID From WMSOutPreItem Where OutPreMainID=" & lOutPreMainID & " And OutPreItemCargoNo='" & strMaterialNo & "'", False)
        If (rsTemp.EOF) Then
            Return -1
        End If
        Return G_objService.SB_MyVal(rsTemp.Fields("OutPreItemID").Value)
    End Function

    '根据货物编码查找入库计划货物ID
    Private Function SubCvtCargoNoToInPreItemID(ByVal G_objService As SysServer, ByVal lOrderBillID As Integer, ByVal strMaterialNo As String) As Integer
        ' Returns the first plan line on the order bill for the material, or -1 for an empty
        ' material number or no match.
        If (strMaterialNo.Length = 0) Then
            Return -1
        End If
        Dim rsTemp As ADODB.Recordset
        rsTemp = G_objService.DB_ExecSelectSQL("Select InPreItemID From WMSInPreItem Where OrderBillID=" & lOrderBillID & " And InPreItemCargoNo='" & strMaterialNo & "'", False)
        If (rsTemp.EOF) Then
            Return -1
        End If
        Return G_objService.SB_MyVal(rsTemp.Fields("InPreItemID").Value)
    End Function

    '出库装箱
    Public Function HandleOPMakeOutPallet(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Packs scanned goods into an outbound box (ScanType 123). BarCode1Array holds goods and
        ' BarCode2Array(0) the upper-cased box barcode. Goods are merged and each mapped to a plan
        ' line of the OutPreMainID plan that still has quantity left. Any row without a material
        ' or line, or asking more than is left, rejects everything; then the box is found or
        ' created and one WMSOutBoxDtl is written per row.
        Dim arrScan(100, 4) As String
        Dim i, k, nCount, lOutPalletID, lOutPreMainID As Integer
        Dim decCount, decTotal, decLeft As Decimal
        Dim bFind As Boolean
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strBarCode, strBoxBarCode As String
        Dim oBoxDtl As WMSOutBoxDtl, oOutPallet As WMSOutPallet
        Dim rsTemp As ADODB.Recordset
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        nCount = 0
        lOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If (lOutPreMainID < 1) Then
            SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "商品条码不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "箱子条码不能为空!", "", "", "", -1)
            Return False
        End If
        strBarCode = ""
        decCount = G_objService.SB_MyVal(oDataRecv.ScanCount)
        If (decCount = 0) Then
            For i = 0 To oDataRecv.BarCode1Array.Length - 1
                bFind = False
                strBarCode = oDataRecv.BarCode1Array(i).ToUpper()
                If (strBarCode.Length > 0) Then
                    For k = 0 To nCount - 1
                        If (arrScan(k, 0) = strBarCode) Then
                            bFind = True
                            Exit For
                        End If
                    Next
                    If Not bFind Then
                        arrScan(nCount, 0) = strBarCode
                        arrScan(nCount, 1) = 1
                        nCount = nCount + 1
                    Else
                        arrScan(k, 1) = G_objService.SB_MyVal(arrScan(k, 1)) + 1
                    End If
                End If
            Next
        Else
            If (oDataRecv.BarCode1Array.Length <> 1) Then
                SubMakeRetData(oDataRet, False, "商品条码只能一种!", "", "", "", -1)
                Return False
            End If
            nCount = 1
            arrScan(0, 0) = oDataRecv.BarCode1Array(0)
            arrScan(0, 1) = decCount
        End If
        If (nCount < 1) Then
            SubMakeRetData(oDataRet, False, "扫描商品合计数量错误!", "", "", "", -1)
            Return False
        End If
        For i = 0 To nCount - 1
            strBarCode = arrScan(i, 0)
            arrScan(i, 2) = SubCvtBarCodeToMaterialNo(G_objService, strBarCode)
            ' The SQL already keeps only lines with quantity left, so the loop below settles on
            ' the first row returned.
            rsTemp = G_objService.DB_ExecSelectSQL("Select OutPreItemID,OutPreItemQty,OutPreItemOutQty From WMSOutPreItem Where (OutPreItemQty-OutPreItemOutQty)>0 And OutPreMainID=" & lOutPreMainID & " And OutPreItemCargoNo='" & arrScan(i, 2) & "'", False)
            If (rsTemp.EOF) Then
                arrScan(i, 3) = -1
                arrScan(i, 4) = 0
            Else
                arrScan(i, 3) = G_objService.SB_MyVal(rsTemp.Fields("OutPreItemID").Value)
                arrScan(i, 4) = G_objService.SB_MyVal(rsTemp.Fields("OutPreItemQty").Value) - G_objService.SB_MyVal(rsTemp.Fields("OutPreItemOutQty").Value)
                While Not rsTemp.EOF
                    If (G_objService.SB_MyVal(rsTemp.Fields("OutPreItemQty").Value) - G_objService.SB_MyVal(rsTemp.Fields("OutPreItemOutQty").Value) > 0) Then
                        arrScan(i, 3) = G_objService.SB_MyVal(rsTemp.Fields("OutPreItemID").Value)
                        arrScan(i, 4) = G_objService.SB_MyVal(rsTemp.Fields("OutPreItemQty").Value) - G_objService.SB_MyVal(rsTemp.Fields("OutPreItemOutQty").Value)
                        Exit While
                    End If
                    rsTemp.MoveNext()
                End While
            End If
        Next
        strErrorMsg = ""
        For i = 0 To nCount - 1
            If (arrScan(i, 2).Length = 0) Then
                strErrorMsg = strErrorMsg & "条码" & arrScan(i, 0) & "未匹配到对应商品!<BR>"
            End If
            ' A material with no open line in this plan is reported here, next to any material or
            ' quantity errors for the same barcode.
            If (G_objService.SB_MyVal(arrScan(i, 3)) < 1) Then
                strErrorMsg = strErrorMsg & "条码" & arrScan(i, 0) & "出库货物未匹配到!<BR>"
            End If
            ' For example, a line with 4 left rejects 5 pieces of that barcode.
            If (G_objService.SB_MyVal(arrScan(i, 1)) > G_objService.SB_MyVal(arrScan(i, 4))) Then
                strErrorMsg = strErrorMsg & "条码" & arrScan(i, 0) & "扫描数量" & G_objService.SB_MyVal(arrScan(i, 1)) & "不能大于出库数量" & G_objService.SB_MyVal(arrScan(i, 4)) & "!<BR>"
            End If
        Next
        If (strErrorMsg.Length > 0) Then
            strErrMsg(0) = strErrorMsg
            SubMakeRetData(oDataRet, False, "扫描商品错误!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
            Return False
        End If
        strBoxBarCode = oDataRecv.BarCode2Array(0).ToUpper()
        lOutPalletID = SubCvtOutPalletBoxBarCodeToID(G_objService, strBoxBarCode, "", "")
        ' A new box is created when the barcode is unknown, tied to this plan with AddType 1 and
        ' the current person number.
        If (lOutPalletID < 1) Then
            oOutPallet = New WMSOutPallet
            oOutPallet.SetService(G_objService)
            oOutPallet.OutPreMainID = lOutPreMainID
            oOutPallet.OutPalletBoxBarCode = strBoxBarCode
            oOutPallet.AddType = 1
            oOutPallet.MakingDate = Now
            oOutPallet.MakingPersonNo = G_objService.LG_GetParaStr(101)
            If (oOutPallet.SaveToDB()) Then
                lOutPalletID = oOutPallet.OutPalletID
            Else
                strErrorMsg = oOutPallet.ErrorMessage
            End If
        End If
        If (lOutPalletID < 1) Then
            SubMakeRetData(oDataRet, False, arrScan(0, 0) & "装托错误!" & strErrorMsg, "", "", "", -1)
            Return False
        End If
        ' Only box detail rows are written; OutPreItemOutQty is not changed here, so the remaining
        ' figure in the reply is worked out from values read above.
        oBoxDtl = New WMSOutBoxDtl
        oBoxDtl.SetService(G_objService)
        For i = 0 To nCount - 1
            oBoxDtl.ClearData(False)
            oBoxDtl.OutPalletID = lOutPalletID
            oBoxDtl.OutCargoNo = G_objService.SB_MyTrim(arrScan(i, 2))
            oBoxDtl.OutCargoQty = G_objService.SB_MyVal(arrScan(i, 1))
            oBoxDtl.OutCargoBarCode = G_objService.SB_MyTrim(arrScan(i, 0))
            oBoxDtl.MakingDate = Now
            oBoxDtl.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oBoxDtl.OutPreItemID = G_objService.SB_MyVal(arrScan(i, 3))
            oBoxDtl.SaveToDB()
        Next
        decTotal = 0
        For i = 0 To nCount - 1
            decTotal = decTotal + G_objService.SB_MyVal(arrScan(i, 1))
            ' Remaining is the line's open quantity minus this scan, for example 4 open and 3
            ' packed shows 1.
            decLeft = G_objService.SB_MyVal(arrScan(i, 4)) - G_objService.SB_MyVal(arrScan(i, 1))
            strOPMsg(1) = strOPMsg(1) & "条码" & arrScan(i, 0) & "已操作" & arrScan(i, 1) & "件，还有" & decLeft & "件<BR>"
        Next
        strOPMsg(0) = "共入库" & decTotal & "件"
        SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        Return True
    End Function

    '出库箱子上架
    Public Function HandleOPMakeOutPltShelve(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Puts outbound boxes of the OutPreMainID plan on the single scanned location (ScanType
        ' 125). If BarCode3Array has a value, it is also written to each box's OutPalletBarCode.
        ' Each box gets its own success or error line.
        Dim bOK As Boolean
        Dim i, nGet, lOutPreMainID, lOutPalletID As Integer
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strBarCode, strTemp As String
        Dim oLocation As MTLocation, oOutPallet As WMSOutPallet
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        lOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If (lOutPreMainID < 1) Then
            SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "库位条码不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length > 1) Then
            SubMakeRetData(oDataRet, False, "库位条码只能一个!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "请扫描需要上架的托盘或箱子条码!", "", "", "", -1)
            Return False
        End If
        strTemp = ""
        bOK = True
        oLocation = New MTLocation
        oLocation.SetService(G_objService)
        nGet = 0
        strBarCode = oDataRecv.BarCode2Array(0)
        If (oLocation.LoadFromDBByBarCode(strBarCode)) Then
            oOutPallet = New WMSOutPallet
            oOutPallet.SetService(G_objService)
            lOutPalletID = -1
            For i = 0 To oDataRecv.BarCode1Array.Length - 1
                ' The extra clause limits the lookup to boxes of this plan, so a box from another
                ' plan is reported as not found.
                lOutPalletID = SubCvtOutPalletBoxBarCodeToID(G_objService, oDataRecv.BarCode1Array(i), " And WMSOutPallet.OutPreMainID=" & lOutPreMainID, strErrorMsg)
                If (lOutPalletID > 0) Then
                    oOutPallet.LoadFromDB(lOutPalletID)
                    oOutPallet.LocationNo = oLocation.LocationNo
                    ' The same BarCode3 value goes to every box in this request.
                    If (oDataRecv.BarCode3Array.Length > 0) Then
                        oOutPallet.OutPalletBarCode = oDataRecv.BarCode3Array(0)
                    End If
                    oOutPallet.SaveToDB()
                    strOPMsg(0) = strOPMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "上架成功!<BR>"
                Else
                    strErrMsg(0) = strErrMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "未找到对应箱子信息!<BR>"
                    bOK = False
                End If
            Next
            If (bOK) Then
                SubMakeRetData(oDataRet, bOK, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
            Else
                SubMakeRetData(oDataRet, bOK, "上架错误!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
            End If
            ' Once the location resolves the result is True; whether every box was found shows
            ' only in IsOK and the reply lines.
            Return True
        End If
        SubMakeRetData(oDataRet, False, oLocation.ErrorMessage, "", "", "", -1)
        Return False
    End Function

    '出库箱子校验
    Public Function HandleOPMakeOutPltCheck(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Marks scanned outbound boxes of the OutPreMainID plan as finished by setting OverFlag to
        ' 1 with date and person number (ScanType 126). A box already marked is not changed and
        ' makes the request fail. The result is True whenever the plan id is valid and at least
        ' one barcode was scanned; the outcome shows in IsOK.
        Dim bOK As Boolean
        Dim i, nGet, lOutPreMainID, lOutPalletID As Integer
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strTemp As String
        Dim oOutPallet As WMSOutPallet
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        lOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If (lOutPreMainID < 1) Then
            SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "请扫描需要上架的托盘或箱子条码!", "", "", "", -1)
            Return False
        End If
        strTemp = ""
        bOK = True
        nGet = 0
        oOutPallet = New WMSOutPallet
        oOutPallet.SetService(G_objService)
        lOutPalletID = -1
        For i = 0 To oDataRecv.BarCode1Array.Length - 1
            lOutPalletID = SubCvtOutPalletBoxBarCodeToID(G_objService, oDataRecv.BarCode1Array(i), " And WMSOutPallet.OutPreMainID=" & lOutPreMainID, strErrorMsg)
            If (lOutPalletID > 0) Then
                oOutPallet.LoadFromDB(lOutPalletID)
                ' Only boxes with OverFlag 0 are marked, so scanning the same box twice makes the
                ' second scan fail.
                If (oOutPallet.OverFlag = 0) Then
                    oOutPallet.OverFlag = 1
                    oOutPallet.OverDate = Now
                    oOutPallet.OverPersonNo = G_objService.LG_GetParaStr(101)
                    oOutPallet.SaveToDB()
                    strOPMsg(0) = strOPMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "校验成功!<BR>"
                Else
                    ' A repeat scan is listed among the normal lines rather than in red, though it
                    ' still clears bOK.
                    strOPMsg(0) = strOPMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "不可重复出库!<BR>"
                    bOK = False
                End If
            Else
                strErrMsg(0) = strErrMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "未找到对应信息!<BR>"
                bOK = False
            End If
        Next
        If (bOK) Then
            SubMakeRetData(oDataRet, bOK, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        Else
            SubMakeRetData(oDataRet, bOK, "校验错误!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        End If
        Return True
    End Function

    '从托盘生成出库箱子
    Public Function HandleOPMakeFromPallet(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Makes outbound boxes from scanned pallets for the OutPreMainID plan (ScanType 124)
        ' through WMSOutPallet.MakeFromPallet. Only pallets that have an allocation line in this
        ' plan resolve, so other pallets are reported as not found.
        Dim bOK As Boolean
        Dim i, nGet, lOutPreMainID, lPltID As Integer
        Dim strOPMsg(10), strErrMsg(10), strOrderNo, strAttSQL As String
        Dim oOutPallet As WMSOutPallet
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        lOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If (lOutPreMainID < 1) Then
            SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "请扫描箱子条码!", "", "", "", -1)
            Return False
        End If
        bOK = True
        oOutPallet = New WMSOutPallet
        oOutPallet.SetService(G_objService)
        nGet = 0
        ' The subquery collects the PalletIDs of every pallet detail referenced by an allocation
        ' line whose plan item belongs to this outbound plan.
        strAttSQL = " And WMSPallet.PalletID IN (Select WMSPalletDtl.PalletID From WMSOutPreItemDtl,WMSPalletDtl,WMSOutPreItem  Where WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID "
        strAttSQL = strAttSQL & " And WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And (WMSOutPreItem.OutPreMainID =" & lOutPreMainID & "))"
        For i = 0 To oDataRecv.BarCode1Array.Length - 1
            lPltID = SubCvtPalletBarCodeToID(G_objService, oDataRecv.BarCode1Array(i), strAttSQL, strErrorMsg)
            If (lPltID > 0) Then
                ' Each pallet is handled on its own; a failure is listed and clears bOK, but boxes
                ' already made from earlier pallets stay.
                If (oOutPallet.MakeFromPallet(lOutPreMainID, lPltID)) Then
                    strOPMsg(0) = strOPMsg(0) & "托盘条码" & oDataRecv.BarCode1Array(i) & "扫描成功!<BR>"
                    nGet = nGet + 1
                Else
                    strErrMsg(0) = strErrMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "错误!" & oOutPallet.ErrorMessage & "<BR>"
                    bOK = False
                End If
            Else
                strErrMsg(0) = strErrMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "未找到对应托盘信息!<BR>"
                bOK = False
            End If
        Next
        If (bOK) Then
            SubMakeRetData(oDataRet, bOK, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
            Return True
        End If
        SubMakeRetData(oDataRet, bOK, "操作失败!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        Return False
    End Function

    '快递单装托
    Public Function HandleB2CScanPallet(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        ' Records the scanned pallet barcode as B2CAirCarrierCode on each scanned express order
        ' (ScanType 8007). Only orders with B2CStatus 15 or above qualify; the others get an error
        ' line. The reply succeeds only if every scanned barcode was handled.
        Dim i, nErr, nOK As Integer
        Dim bOK As Boolean
        Dim strOPMsg(10), strErrMsg(10), strWhere, strOrderNo, strSQL As String
        Dim rsTemp As ADODB.Recordset
        strOrderNo = ""
        Dim j As Integer = 0
        For i = j To strErrMsg.GetLength(0) - 1
            strOPMsg(i) = ""
            strErrMsg(i) = ""
        Next
        If (oDataRecv.BarCode1Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "快递单条码不能为空!", "", "", "", -1)
            Return False
        End If
        If (oDataRecv.BarCode2Array.Length < 1) Then
            SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
            Return False
        End If
        strWhere = ""
        For i = 0 To oDataRecv.BarCode1Array.Length - 1
            strWhere = strWhere & " OR B2CExpress.B2CBarCode ='" & SubSQLStr(oDataRecv.BarCode1Array(i)) & "'"
        Next
        If (strWhere.Length > 0) Then
            strWhere = "(" & Microsoft.VisualBasic.Right(strWhere, strWhere.Length - 4) & ")"
        End If
        nOK = 0
        nErr = 0
        strSQL = "Select ExpressID,B2CBarCode,CurrOutDate,CurrOutPsn,B2CStatus From B2CExpress Where " & strWhere
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        While Not rsTemp.EOF
            ' Status 15 or above covers orders finished by HandleB2CScanMaterial, with either
            ' status value, and those weighed or shipped later.
            If (G_objService.SB_MyVal(rsTemp.Fields("B2CStatus").Value) < 15) Then
                strErrMsg(0) = strErrMsg(0) & "快递单" & G_objService.SB_MyTrim(rsTemp.Fields("B2CBarCode").Value) & "必须为已验货状态！<BR>"
                nErr = nErr + 1
            Else
                strSQL = "Update B2CExpress Set B2CAirCarrierCode='" & SubSQLStr(oDataRecv.BarCode2Array(0)) & "' Where ExpressID=" & G_objService.SB_MyVal(rsTemp.Fields("ExpressID").Value)
                G_objService.DB_ExecUpdateSQL(strSQL, False)
                strOPMsg(0) = strOPMsg(0) & "快递单" & G_objService.SB_MyTrim(rsTemp.Fields("B2CBarCode").Value) & "成功装托！<BR>"
                nOK = nOK + 1
            End If
            rsTemp.MoveNext()
        End While
        ' nOK is compared with the number of scans, so an unknown barcode or one scanned twice,
        ' which matches a single row, gives the partial-success message. For example, scanning E1
        ' twice gives nOK 1 against 2.
        If (nOK = oDataRecv.BarCode1Array.Length) Then
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        ElseIf (nOK = 0) Then
            SubMakeRetData(oDataRet, False, "装托失败!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        Else
            SubMakeRetData(oDataRet, False, "装托没完全成功!", "", SubGetHTMLRet(strOrderNo, strOPMsg, strErrMsg), "", -1)
        End If
        Return bOK
    End Function
#End Region

End Class
