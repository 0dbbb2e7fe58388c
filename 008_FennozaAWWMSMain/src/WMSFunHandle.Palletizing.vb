' Handles handheld-scanner requests for building pallets and moving stock in a warehouse. Each
' public function reads scanned barcodes, a scan count and named attributes from a SysHandleRecv,
' then checks them against database lookups through G_objService. The change itself is handed to
' WMSPallet or MTLocation, and the outcome is written into the SysHandleSend through
' SubMakeRetData. Most handlers stop at the first failed check, before any write, but the
' multi-barcode loops can leave earlier items committed when a later one fails. Results are
' rendered by SubGetHTMLRet from two eleven-slot arrays: titles hold success lines and values hold
' error or detail lines.
Imports CalvoBex
Imports CalvoBex.pubEnum
Imports SysPrtTemplet
Imports SysPrtTemplet.SysHandle
Partial Public Class WMSFunHandle
    Inherits CalvoBex.SysBaseCargo
#Region "变量定义"
#End Region
#Region "托盘组托"
    ''' <summary>
    ''' Puts a counted quantity of one inbound item line onto a pallet at a scanned location. Checks
    ''' run in this order: location barcode present, count of at least 1, InItemID of at least 1,
    ''' cargo barcode present and equal to the material barcode. Only then is the location loaded
    ''' and MakePallet called. On success the reply summarises the item's expected, palletized and
    ''' remaining quantities.
    ''' </summary>
    Public Function HandleMakePalletJC(ByVal oDataRecv As SysHandleRecv, ByVal oDataRet As SysHandleSend) As Boolean
        Dim strMsg As String = ""
        Dim i As Integer
        Dim i_ItemID As Integer
        Dim d_Qty As Decimal
        Dim lngAns As Boolean
        ' Dim x(10) gives indices 0 through 10, so each array has eleven slots, and that is the
        ' length the clearing loop walks.
        Dim strTitle(10) As String
        Dim strValue(10) As String
        Dim objTmpLocation As MTLocation
        Dim objPallet As WMSPallet
        Dim objRSTmp As ADODB.Recordset
        Dim strBarCode As String

        ' Fills every slot with an empty string so SubGetHTMLRet never receives Nothing for slots
        ' this handler leaves unset.
        For i = 0 To strValue.GetLength(0) - 1
            strTitle(i) = ""
            strValue(i) = ""
        Next i

        '检测数据的有效性
        If oDataRecv.BarCode2Array.Length < 1 Then '目标库位
            Call SubMakeRetData(oDataRet, False, "库位条码不能为空!", "", "", "", -1)
            Return False
        End If

        ' ScanCount is converted to Decimal, so a fractional count such as 0.5 also fails the
        ' check below.
        d_Qty = G_objService.SB_MyVal(oDataRecv.ScanCount)

        If d_Qty < 1 Then
            Call SubMakeRetData(oDataRet, False, "件数不能为空!", "", "", "", -1)
            Return False
        End If

        ' InItemID arrives as a named attribute rather than a barcode and selects the inbound item
        ' line the pallet belongs to.
        i_ItemID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InItemID"))

        If i_ItemID < 1 Then
            Call SubMakeRetData(oDataRet, False, "InItemID不能为空!", "", "", "", -1)
            Return False
        End If

        If oDataRecv.BarCode1Array.Length < 1 Then
            Call SubMakeRetData(oDataRet, False, "货物条码不能为空!", "", "", "", -1)
            Return False
        End If

        '货物码检验
        strBarCode = oDataRecv.BarCode1Array(0)
        ' Joins the item line to its material through the cargo number. Only the first returned
        ' row's barcode is compared, and the integer id is concatenated straight into the SQL.
        objRSTmp = G_objService.DB_ExecSelectSQL("Select MaterialBarCode From WMSInItem,MTMaterial Where WMSInItem.InItemCargoNo=MTMaterial.MaterialNo " _
                                                 & "And WMSInItem.InItemID=" & i_ItemID, False)
        If objRSTmp.EOF = False Then
            ' Only the database value is trimmed, so the scanned cargo barcode must match it
            ' exactly, including any surrounding spaces.
            If G_objService.SB_MyTrim(objRSTmp.Fields("MaterialBarCode").Value) <> strBarCode Then
                Call SubMakeRetData(oDataRet, False, "商品条码不匹配，请检查!", "", "", "", -1)
                Return False
            End If
        Else
            Call SubMakeRetData(oDataRet, False, "未找到对应的货物信息!", "", "", "", -1)
            Return False
        End If

        '检测库位的合法性
        objTmpLocation = New MTLocation
        objTmpLocation.SetService(G_objService)
        objPallet = New WMSPallet
        objPallet.SetService(G_objService)

        ' strBarCode now holds the location barcode, and the failure text further down refers to
        ' this location barcode rather than the cargo code.
        strBarCode = oDataRecv.BarCode2Array(0)

        If objTmpLocation.LoadFromDBByBarCode(strBarCode) = True Then
            ' Passes -1 as the pallet id, the same value the other handlers here keep when no
            ' existing pallet is reused. The quantity is d_Qty and the location number comes from
            ' the barcode lookup.
            lngAns = objPallet.MakePallet(-1, i_ItemID, "", d_Qty, 1, objTmpLocation.LocationNo, 0, oDataRecv.UID, "", 0, "")
            If lngAns = True Then
                '成功，返回整托
                Dim objInItem As WMSInItem
                Dim iiPlt As Integer
                objInItem = New WMSInItem
                objInItem.SetService(G_objService)
                ' If the item line cannot be reloaded, the reply is still a success but its title
                ' lines stay empty.
                If objInItem.LoadFromDB(i_ItemID) = True Then
                    iiPlt = 0
                    ' Sums over every pallet detail of this item, including the one just created,
                    ' so the figures reflect the state after this scan. Example: 100 expected, 40
                    ' already palletized, 10 now gives 50 entered and 50 remaining.
                    objRSTmp = G_objService.DB_ExecSelectSQL("Select Sum(PalletInCount) As PalletQty From WMSPalletDtl Where InItemID=" & i_ItemID, False)
                    If objRSTmp.EOF = False Then
                        iiPlt = G_objService.SB_MyVal(objRSTmp.Fields("PalletQty").Value)
                    End If
                    ' Titles start at slot 1 here, leaving slot 0 empty, whereas
                    ' HandleMakePalletBarCode starts at slot 0.
                    strTitle(1) = "货物名称: " & objInItem.InItemCargoName
                    strTitle(2) = "货物型号: " & objInItem.InItemStyleNo
                    strTitle(3) = "物料代码: " & objInItem.InItemCodeNo
                    strTitle(4) = "应入库数: " & objInItem.InItemQty
                    strTitle(5) = "已入库数: " & iiPlt
                    strTitle(6) = "未入库数: " & (objInItem.InItemQty - iiPlt)
                    strTitle(7) = "已冻结数: " & objInItem.InItemFreezePCS
                End If

                Call SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strMsg, strTitle, strValue), "", -1)
                Return True
            Else
                ' Appends to strValue(0) and includes the pallet's own ErrorMessage, so the
                ' handheld sees the underlying reason as well as the generic heading.
                strValue(0) = strValue(0) & "库位条码" & strBarCode & "没有上架成功!" & objPallet.ErrorMessage
                Call SubMakeRetData(oDataRet, False, "生成托盘错误!", "", SubGetHTMLRet(strMsg, strTitle, strValue), "", -1)
                Return False
            End If
        Else
            Call SubMakeRetData(oDataRet, False, "库位条码错误!", "", "", "", -1)
            Return False
        End If

    End Function
    ''' <summary>
    ''' Palletizes serial-numbered units under one scanned pallet barcode. With IgnoreFlag set, the
    ''' units join an existing pallet found by that barcode; otherwise the barcode must be unused.
    ''' The total of serials times per-serial quantity is capped at the item's unpalletized
    ''' remainder. Each serial is rejected if an unshipped detail row already carries it, and only
    ''' after all checks pass does MakePalletBarCode write anything.
    ''' </summary>
    Public Function HandleMakePalletBarCode(ByVal oDataRecv As SysHandleRecv, ByVal oDataRet As SysHandleSend) As Boolean
        Dim strMsg As String = ""
        Dim i As Integer
        Dim i_ItemID As Integer
        Dim lngAns As Boolean
        Dim tmpQty As Decimal
        Dim d_qty As Decimal
        Dim objPallet As WMSPallet
        Dim oRs As ADODB.Recordset
        Dim strBarCode As String
        Dim strTitle(10) As String
        Dim strValue(10) As String
        Dim piID As Integer
        Dim strSQL As String
        Dim objInItem As WMSInItem

        ' The request's UID is forwarded to MakePalletBarCode as the device or operator
        ' identifier.
        Dim PdaNO As String = oDataRecv.UID

        For i = 0 To strValue.GetLength(0) - 1
            strTitle(i) = ""
            strValue(i) = ""
        Next i

        '检测条码的有效性
        If oDataRecv.BarCode2Array.Length < 1 Then
            ' Exactly one pallet barcode is accepted; more than one is rejected just below.
            Call SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
            Return False
        ElseIf oDataRecv.BarCode2Array.Length > 1 Then
            Call SubMakeRetData(oDataRet, False, "托盘条码只能一个!", "", "", "", -1)
            Return False
        End If

        ' The shared strErrorMsg field is reset before the check, and whatever it holds after a
        ' failed check becomes the reply message.
        strErrorMsg = ""
        strBarCode = oDataRecv.BarCode2Array(0)
        If SubIsPalletBarCode(G_objService, strBarCode, strErrorMsg) = False Then
            Call SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
            Return False
        End If

        If oDataRecv.BarCode1Array.Length < 1 Then
            Call SubMakeRetData(oDataRet, False, "序列号条码不能为空!", "", "", "", -1)
            Return False
        End If

        '货物数量没扫描，自动数量
        tmpQty = G_objService.SB_MyVal(oDataRecv.ScanCount)
        ' A missing or non-positive count is taken as 1 unit per serial barcode.
        If tmpQty <= 0 Then
            tmpQty = 1
        End If

        i_ItemID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InItemID"))
        If i_ItemID < 1 Then
            Call SubMakeRetData(oDataRet, False, "InItemID不能为空!", "", "", "", -1)
            Return False
        End If

        piID = -1
        ' IgnoreFlag above zero means mixing onto an existing pallet. piID then takes that
        ' pallet's id and stays -1 otherwise.
        If oDataRecv.IgnoreFlag > 0 Then        '检测是否存在重复托盘
            ' Single quotes in the barcode are doubled to keep it inside the SQL string literal.
            ' If several pallets share the barcode, the first row wins.
            oRs = G_objService.DB_ExecSelectSQL("Select PalletID From WMSPallet Where PalletBarCode='" & Replace(strBarCode, "'", "''") & "'", False)
            If oRs.EOF = False Then
                piID = G_objService.SB_MyVal(oRs.Fields("PalletID").Value)
            Else
                Call SubMakeRetData(oDataRet, False, "混托未找到已有的托盘!", "", "", "", -1)
                Return False
            End If
        Else
            ' On failure the reply carries whatever strErrorMsg holds after the uniqueness check.
            If SubCheckPalletBarCodeUnique(oDataRecv.BarCode2Array) = False Then
                Call SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
                Return False
            End If
        End If

        '检测入库入明细ID，检测是否可入库
        objInItem = New WMSInItem
        objInItem.SetService(G_objService)
        If objInItem.LoadFromDB(i_ItemID) = False Then
            Call SubMakeRetData(oDataRet, False, "InItem装载错误!", "", "", "", -1)
            Return False
        Else
            d_qty = 0
            ' Counts only detail rows whose pallet header still exists, because of the join to
            ' WMSPallet. The later summary query at the success step sums without that join.
            strSQL = "Select SUM(PalletInCount) AS MakePltQty From WMSPalletDtl,WMSPallet Where WMSPalletDtl.PalletID=WMSPallet.PalletID " _
                     & "And WMSPalletDtl.InItemID=" & i_ItemID
            oRs = G_objService.DB_ExecSelectSQL(strSQL, False)
            If oRs.EOF = False Then
                d_qty = G_objService.SB_MyVal(oRs.Fields("MakePltQty").Value)
            End If
            ' Example: expected 100, palletized 90, 4 serials with tmpQty 3 gives 12, which is
            ' more than 10, so the scan is rejected. The message then shows 10 / 3, about 3.33, as
            ' the allowed serial count.
            If oDataRecv.BarCode1Array.Length * tmpQty > (objInItem.InItemQty - d_qty) Then
                Call SubMakeRetData(oDataRet, False, "序列号条码数错误,不能超过" & (objInItem.InItemQty - d_qty) / tmpQty & "!", "", "", "", -1)
                Return False
            Else
                For i = 0 To oDataRecv.BarCode1Array.Length - 1
                    '判断是否已经出库，不能重复操作
                    strSQL = "Select ItemDtlID From WMSInItemDtl Where OutItemID<1 And (DtlBarCode='" & Replace(oDataRecv.BarCode1Array(i), "'", "''") & "')"
                    oRs = G_objService.DB_ExecSelectSQL(strSQL, False)
                    If oRs.EOF = False Then
                        Call SubMakeRetData(oDataRet, False, "序列号条码" & oDataRecv.BarCode1Array(i) & "重复,不可操作!", "", "", "", -1)
                        Return False
                    End If
                Next

                objPallet = New WMSPallet
                objPallet.SetService(G_objService)
                ' Hands over all serials at once, along with the per-serial quantity and either -1
                ' or the found pallet id.
                lngAns = objPallet.MakePalletBarCode(piID, i_ItemID, strBarCode, oDataRecv.BarCode1Array, tmpQty, PdaNO)
                If lngAns = True Then
                    '成功，返回整托
                    Dim iiPlt As Integer
                    iiPlt = 0
                    ' Re-reads the total after the write so the summary lines include this scan.
                    oRs = G_objService.DB_ExecSelectSQL("Select Sum(PalletInCount) As PalletQty From WMSPalletDtl Where InItemID=" & i_ItemID, False)
                    If oRs.EOF = False Then
                        iiPlt = G_objService.SB_MyVal(oRs.Fields("PalletQty").Value)
                    End If
                    strTitle(0) = "货物名称: " & objInItem.InItemCargoName
                    strTitle(1) = "货物型号: " & objInItem.InItemStyleNo
                    strTitle(2) = "物料代码: " & objInItem.InItemCodeNo
                    strTitle(3) = "应入库数: " & objInItem.InItemQty
                    strTitle(4) = "已入库数: " & iiPlt
                    strTitle(5) = "未入库数: " & (objInItem.InItemQty - iiPlt)
                    strTitle(6) = "已冻结数: " & objInItem.InItemFreezePCS

                    Call SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strMsg, strTitle, strValue), "", -1)
                    Return True
                Else
                    ' The pallet's ErrorMessage goes into the detail area under the generic
                    ' heading.
                    strValue(0) = objPallet.ErrorMessage
                    Call SubMakeRetData(oDataRet, False, "生成托盘错误!", "", SubGetHTMLRet(strMsg, strTitle, strValue), "", -1)
                    Return False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Palletizes carton barcodes already registered as inbound detail rows of one inbound main
    ''' record. Every barcode must match a detail row of that InMainID that is not yet palletized
    ''' (PalletDtlID=-1), and its quantity comes from that row. All barcodes are checked before the
    ''' first pallet write. Each carton then becomes a pallet detail and its detail row is linked
    ''' back, and finally the barcode quantity is recomputed for every item of the main record.
    ''' </summary>
    Public Function HandleMakePalletBarCodeExist(ByVal oDataRecv As SysHandleRecv, ByVal oDataRet As SysHandleSend) As Boolean
        Dim strMsg As String = ""
        Dim strTmp As String
        Dim i As Integer
        Dim lngAns As Boolean
        Dim d_Gross As Decimal
        Dim objPallet As WMSPallet
        Dim oRs As ADODB.Recordset
        Dim strPltCode As String
        Dim strTitle(10) As String
        Dim strValue(10) As String
        Dim inMainID As Integer
        Dim piID As Integer
        Dim strSQL As String
        Dim tmpArray(,) As Decimal

        For i = 0 To strValue.GetLength(0) - 1
            strTitle(i) = ""
            strValue(i) = ""
        Next i

        '检测条码的有效性
        If oDataRecv.BarCode2Array.Length < 1 Then
            Call SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
            Return False
        ElseIf oDataRecv.BarCode2Array.Length > 1 Then
            Call SubMakeRetData(oDataRet, False, "托盘条码只能一个!", "", "", "", -1)
            Return False
        End If

        strErrorMsg = ""
        strPltCode = oDataRecv.BarCode2Array(0)
        If SubIsPalletBarCode(G_objService, strPltCode, strErrorMsg) = False Then
            Call SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
            Return False
        End If

        If oDataRecv.BarCode1Array.Length < 1 Then
            Call SubMakeRetData(oDataRet, False, "序列号条码不能为空!", "", "", "", -1)
            Return False
        End If

        inMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InMainID"))
        If inMainID < 1 Then
            Call SubMakeRetData(oDataRet, False, "InMainID不能为空!", "", "", "", -1)
            Return False
        End If

        piID = -1
        If oDataRecv.IgnoreFlag > 0 Then        '检测是否存在重复托盘
            oRs = G_objService.DB_ExecSelectSQL("Select PalletID From WMSPallet Where PalletBarCode='" & Replace(strPltCode, "'", "''") & "'", False)
            If oRs.EOF = False Then
                piID = G_objService.SB_MyVal(oRs.Fields("PalletID").Value)
            Else
                Call SubMakeRetData(oDataRet, False, "混托未找到已有的托盘!", "", "", "", -1)
                Return False
            End If
        Else
            If SubCheckPalletBarCodeUnique(oDataRecv.BarCode2Array) = False Then
                Call SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
                Return False
            End If
        End If

        '检测入库入明细ID，检测是否可入库
        d_Gross = 0
        ' Holds one row per scanned barcode: column 0 is ItemDtlID, column 1 is InItemID and
        ' column 2 is DtlQty. The type is Decimal for the quantity, and the ids are converted back
        ' with CInt when used.
        ReDim tmpArray(oDataRecv.BarCode1Array.Length - 1, 2)
        strTmp = ""
        ' strErrorMsg is reused here to collect every unmatched barcode, for example "A1, B2, ",
        ' which is then followed by the not-found text.
        strErrorMsg = ""
        For i = 0 To oDataRecv.BarCode1Array.Length - 1
            strSQL = "Select ItemDtlID,InItemID,DtlQty From WMSInItemDtl Where PalletDtlID=-1 " _
                     & "And InMainID=" & inMainID & " And (DtlBarCode='" & Replace(oDataRecv.BarCode1Array(i), "'", "''") & "')"
            ' strTmp is only scratch space for the SQL and is reused later for the update
            ' statements.
            strTmp = strSQL
            oRs = G_objService.DB_ExecSelectSQL(strSQL, False)
            If oRs.EOF = False Then
                tmpArray(i, 0) = G_objService.SB_MyVal(oRs.Fields("ItemDtlID").Value)
                tmpArray(i, 1) = G_objService.SB_MyVal(oRs.Fields("InItemID").Value)
                tmpArray(i, 2) = G_objService.SB_MyVal(oRs.Fields("DtlQty").Value)
                ' d_Gross totals the matched quantities. For example, cartons of 12 and 8 report
                ' 20 as this scan's inbound quantity.
                d_Gross = d_Gross + tmpArray(i, 2)
            Else
                strErrorMsg = strErrorMsg & oDataRecv.BarCode1Array(i) & ", "
            End If
        Next
        ' Any unmatched barcode aborts the whole scan before a single pallet is written.
        If strErrorMsg.Length > 0 Then
            Call SubMakeRetData(oDataRet, False, strErrorMsg & "条码未找到，请检查!", "", "", "", -1)
            Return False
        End If
        objPallet = New WMSPallet
        objPallet.SetService(G_objService)
        For i = 0 To oDataRecv.BarCode1Array.Length - 1
            ' The first call runs with piID -1 and an empty location. Later calls pass the
            ' captured id so each carton is added to that same pallet.
            lngAns = objPallet.MakePallet(piID, CInt(tmpArray(i, 1)), strPltCode, tmpArray(i, 2), 1, "", 0, oDataRecv.UID, "", 0, "")
            If lngAns = True Then
                ' Captures the pallet created by the first successful carton so the following
                ' cartons join it.
                If piID < 1 Then
                    piID = objPallet.PalletID
                End If
                ' Setting PalletDtlID makes the row stop matching the PalletDtlID=-1 lookup, so
                ' the same carton cannot be palletized twice.
                strTmp = "Update WMSInItemDtl Set PalletID=" & piID & ",PalletDtlID=" & objPallet.PalletDtlID & " Where ItemDtlID=" & tmpArray(i, 0)
                G_objService.DB_ExecUpdateSQL(strTmp, False)
            Else
                ' A failure here returns at once, but the cartons handled earlier in the loop stay
                ' palletized and linked.
                strValue(0) = objPallet.ErrorMessage
                Call SubMakeRetData(oDataRet, False, "生成托盘错误!", "", SubGetHTMLRet(strMsg, strTitle, strValue), "", -1)
                Return False
            End If
        Next
        ' The correlated subquery recomputes InItemBarCodeQty for each item of the main record.
        ' ISNULL yields 0 for items with no detail rows.
        strTmp = "Update WMSInItem Set InItemBarCodeQty=(Select ISNULL(SUM(DtlQty),0) AS BarCodeQty From WMSInItemDtl Where WMSInItemDtl.InItemID=WMSInItem.InItemID) Where WMSInItem.InMainID=" _
                        & inMainID
        G_objService.DB_ExecUpdateSQL(strTmp, False)

        ' The summary reports the number of scanned cartons and their summed quantity.
        strTitle(0) = "扫描箱数: " & oDataRecv.BarCode1Array.Length
        strTitle(1) = "本次入库: " & d_Gross
        Call SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strMsg, strTitle, strValue), "", -1)
        Return True

    End Function

#End Region

#Region "移库"
    ''' <summary>
    ''' 移库操作
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HandleOPMovePallet(ByVal oDataRecv As SysHandleRecv, ByVal oDataRet As SysHandleSend) As Boolean
        ' Moves each scanned pallet to one target location and reports the result for each
        ' barcode. Only pallets with OverFlag=0 are found, and the call succeeds if at least one
        ' pallet moved.
        Dim strMsg As String = ""
        Dim i As Integer
        Dim blnAns As Boolean
        Dim strTitle(10) As String
        Dim strValue(10) As String
        Dim objLocNo As MTLocation
        Dim strBarCode As String
        Dim i_palletA As Integer
        Dim objPallet As WMSPallet

        '初始化变量
        For i = 0 To strValue.GetLength(0) - 1
            strTitle(i) = ""
            strValue(i) = ""
        Next

        '检测数据的有效性
        '检测库位条码
        If oDataRecv.BarCode2Array.Length < 1 Then
            Call SubMakeRetData(oDataRet, False, "目标库位不能为空!", "", "", "", -1)
            Return False
        End If

        If oDataRecv.BarCode2Array.Length > 1 Then
            Call SubMakeRetData(oDataRet, False, "目标库位只能一个!", "", "", "", -1)
            Return False
        End If

        If oDataRecv.BarCode1Array.Length < 1 Then
            Call SubMakeRetData(oDataRet, False, "请扫描需要移位的托盘或箱子条码!", "", "", "", -1)
            Return False
        End If

        ' blnAns starts False and becomes True on the first successful move, so it records whether
        ' any move succeeded, not whether all did.
        blnAns = False

        '检测库位的合法性
        objLocNo = New MTLocation
        objLocNo.SetService(G_objService)

        '数据检测完毕，取得相关数据
        strBarCode = oDataRecv.BarCode2Array(0)

        If objLocNo.LoadFromDBByBarCode(strBarCode) = True Then
            objPallet = New WMSPallet
            objPallet.SetService(G_objService)


            For i = 0 To oDataRecv.BarCode1Array.Length - 1
                ' The message that conversion leaves in strErrorMsg is not shown; a failed lookup
                ' produces the generic not-found line instead.
                i_palletA = SubCvtPalletBarCodeToID(G_objService, oDataRecv.BarCode1Array(i), " And WMSPallet.OverFlag=0", strErrorMsg)
                ' MakeMovePallet gets an empty target pallet barcode, so the pallet keeps its
                ' identity and only its location changes.
                If i_palletA > 0 Then
                    '更新库存表
                    If objPallet.MakeMovePallet(i_palletA, objLocNo.LocationNo, "", "手持机上进行移位", oDataRecv.UID) = True Then
                        ' Successes collect in strTitle(0) and failures in strValue(0), each line
                        ' ending with <BR> for the HTML reply.
                        strTitle(0) = strTitle(0) & "条码" & oDataRecv.BarCode1Array(i) & "移位成功!<BR>"
                        blnAns = True
                    Else
                        strValue(0) = strValue(0) & "条码" & oDataRecv.BarCode1Array(i) & "移位错误!" & objPallet.ErrorMessage & "<BR>"
                    End If
                Else
                    strValue(0) = strValue(0) & "条码" & oDataRecv.BarCode1Array(i) & "未找到对应托盘信息!<BR>"
                End If
            Next

            ' Example: three barcodes with one moved returns True, and the two failure lines are
            ' still included in the reply.
            If blnAns = True Then
                strValue(1) = "目标库位: " & objLocNo.LocationNo
                Call SubMakeRetData(oDataRet, blnAns, "", "", SubGetHTMLRet(strMsg, strTitle, strValue), "", -1)
                Return True
            Else
                Call SubMakeRetData(oDataRet, blnAns, "移位操作失败!", "", SubGetHTMLRet(strMsg, strTitle, strValue), "", -1)
                Return False
            End If
        Else
            ' A location barcode that does not load is answered with the location object's own
            ' error message.
            Call SubMakeRetData(oDataRet, False, objLocNo.ErrorMessage, "", "", "", -1)
            Return False
        End If
    End Function

    Public Function HandleOPPalletCombine(ByVal oDataRecv As SysHandleRecv, ByVal oDataRet As SysHandleSend) As Boolean
        ' Merges a source pallet into a target pallet. Both barcodes must resolve to open pallets
        ' (OverFlag=0), and the source is moved to the target's location under the target's
        ' barcode.
        Dim strMsg As String = ""
        Dim i As Integer
        Dim strTitle(10) As String
        Dim strValue(10) As String
        Dim blnAns As Boolean
        Dim iPalletA, iPalletB As Integer
        Dim objPalletA, objPalletB As WMSPallet

        '初始化变量值
        For i = 0 To strValue.GetLength(0) - 1
            strTitle(i) = ""
            strValue(i) = ""
        Next i

        '检测数据的有效性
        '检测托盘条码
        If oDataRecv.BarCode1Array.Length < 1 Then
            Call SubMakeRetData(oDataRet, False, "来源托盘码不能为空!", "", "", "", -1)
            Return False
        End If
        If oDataRecv.BarCode1Array.Length > 1 Then
            Call SubMakeRetData(oDataRet, False, "来源托盘码只能一个!", "", "", "", -1)
            Return False
        End If

        If oDataRecv.BarCode2Array.Length < 1 Then
            Call SubMakeRetData(oDataRet, False, "目标托盘码不能为空!", "", "", "", -1)
            Return False
        End If
        If oDataRecv.BarCode2Array.Length > 1 Then
            Call SubMakeRetData(oDataRet, False, "目标托盘码只能一个!", "", "", "", -1)
            Return False
        End If

        '数据检测完毕，取得相关数据
        blnAns = False
        ' A failed conversion returns the message the helper left in strErrorMsg.
        iPalletA = SubCvtPalletBarCodeToID(G_objService, oDataRecv.BarCode1Array(0), " And WMSPallet.OverFlag=0", strErrorMsg) '托盘条码转换
        If iPalletA < 1 Then
            Call SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
            Return False
        End If


        iPalletB = SubCvtPalletBarCodeToID(G_objService, oDataRecv.BarCode2Array(0), " And WMSPallet.OverFlag=0", strErrorMsg) '托盘条码转换
        If iPalletB < 1 Then
            Call SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
            Return False
        End If

        objPalletB = New WMSPallet
        objPalletB.SetService(G_objService)
        ' The target is loaded only to read its location and barcode for the move call and the
        ' reply.
        objPalletB.LoadFromDB(iPalletB)
        objPalletA = New WMSPallet
        objPalletA.SetService(G_objService)

        ' Passing the target's location and barcode makes the source pallet part of the target
        ' pallet. Unlike HandleOPMovePallet, no UID is passed here.
        If objPalletA.MakeMovePallet(iPalletA, objPalletB.LocationNo, objPalletB.PalletBarCode, "手持机上进行整托合并", "") = True Then

            strTitle(0) = strTitle(0) & "托盘" & oDataRecv.BarCode1Array(0) & "整托合并成功!<BR>"
            blnAns = True
        Else
            strValue(0) = strValue(0) & "条码" & oDataRecv.BarCode1Array(0) & "整托合并错误!" & objPalletA.ErrorMessage & "<BR>"
        End If

        ' With a single source pallet, blnAns simply mirrors that one move result.
        If blnAns = True Then
            strValue(1) = "目标库位" & objPalletB.LocationNo
            strValue(2) = "目标托盘" & objPalletB.PalletBarCode
            Call SubMakeRetData(oDataRet, blnAns, "", "", SubGetHTMLRet(strMsg, strTitle, strValue), "", -1)
            Return True
        Else
            Call SubMakeRetData(oDataRet, blnAns, "移位操作失败!", "", SubGetHTMLRet(strMsg, strTitle, strValue), "", -1)
            Return False
        End If

    End Function


    ''' <summary>
    ''' 移库操作
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HandleOPMovePalletDtl(ByVal oDataRecv As SysHandleRecv, ByVal oDataRet As SysHandleSend) As Boolean
        ' Moves part of one pallet detail onto a new pallet barcode at a target location. The
        ' scanned pallet barcode must not belong to any pallet yet, and PalletDtlID and PalletID
        ' come from named attributes. The quantity is taken from ScanCount and handed to
        ' MakeMovePalletDtl.
        Dim strMsg As String = ""
        Dim i As Integer
        Dim blnAns As Boolean
        Dim strTitle(10) As String
        Dim strValue(10) As String
        Dim objLocNo As MTLocation
        Dim strBarCode As String
        Dim UserID As String
        Dim pid, pltDtlID As Integer
        Dim Qty As Decimal
        Dim objPallet As WMSPallet

        '初始化变量
        For i = 0 To strValue.GetLength(0) - 1
            strTitle(i) = ""
            strValue(i) = ""
        Next

        '检测数据的有效性
        '检测库位条码
        If oDataRecv.BarCode2Array.Length < 1 Then
            Call SubMakeRetData(oDataRet, False, "目标库位不能为空!", "", "", "", -1)
            Return False
        End If

        If oDataRecv.BarCode2Array.Length > 1 Then
            Call SubMakeRetData(oDataRet, False, "目标库位只能一个!", "", "", "", -1)
            Return False
        End If

        If oDataRecv.BarCode1Array.Length < 1 Then
            Call SubMakeRetData(oDataRet, False, "请扫描移位后新的托盘或箱子条码!", "", "", "", -1)
            Return False
        End If

        ' The empty filter means pallets with any OverFlag count, so a barcode used by a finished
        ' pallet is rejected too.
        pid = SubCvtPalletBarCodeToID(G_objService, oDataRecv.BarCode1Array(0), "", strErrorMsg)

        If pid > 0 Then
            Call SubMakeRetData(oDataRet, False, "托盘条码已经存在，不可操作!", "", "", "", -1)
            Return False
        End If

        pltDtlID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("PalletDtlID"))
        If pltDtlID <= 0 Then
            Call SubMakeRetData(oDataRet, False, "PalletDtlID不能为空！", "", "", "", -1)
            Return False
        End If
        ' pid is reused: it now holds the source pallet's id instead of the conversion result.
        pid = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("PalletID"))
        If pid <= 0 Then
            Call SubMakeRetData(oDataRet, False, "PalletID不能为空！", "", "", "", -1)
            Return False
        End If
        ' The quantity gets no range check here and is narrowed to Single in the move call, so
        ' MakeMovePalletDtl decides how zero or excess amounts are handled.
        Qty = G_objService.SB_MyVal(oDataRecv.ScanCount)

        blnAns = True

        '检测库位的合法性
        objLocNo = New MTLocation
        objLocNo.SetService(G_objService)

        '数据检测完毕，取得相关数据
        strBarCode = oDataRecv.BarCode2Array(0)
        UserID = oDataRecv.UID
        If objLocNo.LoadFromDBByBarCode(strBarCode) = True Then
            objPallet = New WMSPallet
            objPallet.SetService(G_objService)
            '更新库存表
            If objPallet.LoadFromDB(pid) = True Then
                ' Moves Qty from the detail to the new barcode at the target location. The note
                ' records the user, and True is passed along with the user id.
                If objPallet.MakeMovePalletDtl(pltDtlID, CSng(Qty), objLocNo.LocationNo, oDataRecv.BarCode1Array(0), "手持机移位(User:" & UserID & ")", True, UserID) = True Then
                    strTitle(0) = strTitle(0) & "条码" & objPallet.PalletBarCode & "移位成功!<BR>"
                Else
                    strValue(0) = strValue(0) & "条码" & objPallet.PalletBarCode & "移位错误!" & objPallet.ErrorMessage & "<BR>"
                    blnAns = False
                End If
            Else
                strValue(0) = strValue(0) & "条码" & objPallet.PalletBarCode & "未找到对应托盘信息!<BR>"
                blnAns = False
            End If

            ' blnAns starts True here and is cleared on either failure path, the opposite of
            ' HandleOPMovePallet.
            If blnAns = False Then
                Call SubMakeRetData(oDataRet, blnAns, "移位操作失败!", "", SubGetHTMLRet(strMsg, strTitle, strValue), "", -1)
                Return False
            Else
                ' Success adds the target location and the moved quantity as extra title lines.
                strTitle(1) = "目标库位： " & objLocNo.LocationNo & "<br/>"
                strTitle(2) = "移位数量：" & Qty & "<br>"
                Call SubMakeRetData(oDataRet, blnAns, "", "", SubGetHTMLRet(strMsg, strTitle, strValue), "", -1)
                Return True
            End If
        Else
            Call SubMakeRetData(oDataRet, False, objLocNo.ErrorMessage, "", "", "", -1)
            Return False
        End If
    End Function

#End Region


End Class
