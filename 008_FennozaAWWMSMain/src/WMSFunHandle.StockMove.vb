' Handles handheld-scanner warehouse requests: moving whole pallets, moving part of a pallet
' detail onto another pallet, relocating serial-number items, shelving pallets, and allocating
' stock to outbound pre-orders. Each public handler reads barcode arrays, attribute parameters and
' ScanCount from the SysHandleRecv request and validates them. It queries through G_objService and
' passes the actual change to WMSPallet, WMSOutPreItem or WMSOutPreMain. The reply goes into
' SysHandleSend through SubMakeRetData, and multi-line results are rendered as HTML by
' SubGetHTMLRet from two eleven-slot message arrays. Scanned text is put into SQL literals with
' single quotes doubled.
Imports ADODB
Imports SysPrtTemplet.SysHandle
Imports CalvoBex.Base64Tools
Imports CalvoBex
Imports CalvoBex.SysJsonBase
Imports LanleTec.FMSFunBase
Imports AWWMSMain.WMSBaseInf
Partial Public Class WMSFunHandle
    Inherits SysBaseCargo
    ''' <summary>
    ''' Returns True when a row matches, meaning the pallet's inbound order has ConfirmFlag below 1.
    ''' It returns False when the order is confirmed or no inbound order links to the pallet.
    ''' HandleOPMovePltMulti treats True as "inbound not finished" and blocks the move.
    ''' </summary>
    Public Function SubChkPalletConfirm(ByVal G_objService As SysServer, ByVal lPalletID As Integer) As Boolean
        Dim strSQL As String
        Dim rsTemp As Recordset
        strSQL = "Select WMSInMain.ConfirmFlag From WMSInMain,WMSPallet Where " _
                & " WMSInMain.InMainID=WMSPallet.InMainID And ConfirmFlag<1 And WMSPallet.PalletID=" & lPalletID

        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsTemp.EOF Then
            Return False
        Else
            Return True
        End If
    End Function
    '20151225 托盘多码移位操作
    Public Function HandleOPMovePltMulti(ByVal oDataRecv As SysHandleRecv, ByVal oDataRet As SysHandleSend) As Boolean
        Dim lLoop As Integer
        Const L_MAXCOUNT As Integer = 10
        ' Declaring with upper bound L_MAXCOUNT gives 11 slots (0 to 10). The loop below sets each
        ' slot to an empty string so SubGetHTMLRet can read .Length on every slot.
        Dim arrMsgError(L_MAXCOUNT) As String
        Dim arrMsgNormal(L_MAXCOUNT) As String
        Dim strHeader As String = ""
        For lLoop = 0 To arrMsgNormal.GetLength(0) - 1
            arrMsgError(lLoop) = ""
            arrMsgNormal(lLoop) = ""
        Next
        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "托盘码不能为空!")
            Return False
        End If
        If oDataRecv.BarCode2Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "目标库位不能为空!")
            Return False
        End If

        ' Only the first scanned location barcode is used; extra entries in BarCode2Array are
        ' ignored.
        Dim strTargetLocBarCode As String = oDataRecv.BarCode2Array(0).Trim.ToUpper
        Dim strSQLWhere As String = ""
        Dim lPalletID As Integer
        For lLoop = 0 To oDataRecv.BarCode1Array.Length - 1
            ' Each barcode must resolve to a pallet with OverFlag=0. The first barcode that does
            ' not ends the request, with strErrorMsg as the reply message.
            lPalletID = SubCvtPalletBarCodeToID(G_objService, oDataRecv.BarCode1Array(lLoop), " And WMSPallet.OverFlag=0", strErrorMsg)
            If lPalletID > 0 Then
                ' Builds " Or PalletBarCode='A' Or PalletBarCode='B'" from the raw scanned text,
                ' not the resolved ID. A quote inside a barcode is doubled for the SQL literal.
                strSQLWhere = strSQLWhere & " Or PalletBarCode='" & Replace(oDataRecv.BarCode1Array(lLoop), "'", "''") & "'"
            Else
                SubMakeRetData(oDataRet, False, strErrorMsg)
                Return False
            End If
        Next
        If strSQLWhere.Length > 0 Then
            ' The string always begins with " Or", because every barcode either appended or
            ' returned. IndexOf therefore finds that leading keyword, and " Or PalletBarCode='A'
            ' Or PalletBarCode='B'" becomes " (  PalletBarCode='A' Or PalletBarCode='B')".
            strSQLWhere = " (" & strSQLWhere.Remove(strSQLWhere.IndexOf("Or"), 2) & ")"
        End If

        Dim oLocation As New MTLocation
        oLocation.SetService(G_objService)
        If oLocation.LoadFromDBByBarCode(strTargetLocBarCode) = False Then
            SubMakeRetData(oDataRet, False, "目标库位条码未找到对应的库位!")
            Return False
        End If
        Dim strMove As String = ""
        strMove = strMove & vbCrLf & "Select PalletID,PalletBarCode From WMSPallet Where " & strSQLWhere
        Dim rsTemp As Recordset = G_objService.DB_ExecSelectSQL(strMove, False)
        ' No rows here means the barcodes resolved to IDs but the barcode match in WMSPallet found
        ' none.
        If rsTemp.EOF Then
            oDataRet.ErrorMessage = "托盘未找到，请检查!"
            SubMakeRetData(oDataRet, False, oDataRet.ErrorMessage)
            Return False
        End If
        Dim lPltID1 As Integer
        Dim oPallet As WMSPallet
        Do While Not rsTemp.EOF
            lPltID1 = G_objService.SB_MyVal(rsTemp.Fields("PalletID").Value)
            oPallet = New WMSPallet
            oPallet.SetService(G_objService)
            ' A pallet that fails to load skips these checks but is still attempted in the move
            ' pass.
            If oPallet.LoadFromDB(lPltID1) Then
                ' Order only decides the message: allocation is reported before freeze, and freeze
                ' before the unconfirmed-inbound check. The first pallet that fails aborts the
                ' request while no pallet has moved yet.
                If SubIsAllocatePallet(G_objService, lPltID1) Then
                    oDataRet.ErrorMessage = oPallet.PalletBarCode & "有已配货未出库货物，不可移位!"
                    SubMakeRetData(oDataRet, False, oDataRet.ErrorMessage)
                    Return False
                ElseIf modWMSCheck.SubIsFreezePallet(G_objService, lPltID1) Then
                    oDataRet.ErrorMessage = oPallet.PalletBarCode & "有已冻结货物，不可移位!"
                    SubMakeRetData(oDataRet, False, oDataRet.ErrorMessage)
                    Return False
                End If
                If SubChkPalletConfirm(G_objService, lPltID1) Then
                    oDataRet.ErrorMessage = oPallet.PalletBarCode & "未入库完成，不可移位!"
                    SubMakeRetData(oDataRet, False, oDataRet.ErrorMessage)
                    Return False
                End If
            End If
            rsTemp.MoveNext()
        Loop
        Dim lPltID As Integer
        Dim strSuccessBarCode As String = ""
        If rsTemp.RecordCount > 0 Then
            ' The cursor is rewound so the same rows drive the move pass.
            rsTemp.MoveFirst()
            ' One WMSPallet instance performs every move, and its ErrorMessage is read right after
            ' each failing call.
            Dim oPltMove As New WMSPallet
            oPltMove.SetService(G_objService)
            Do While Not rsTemp.EOF
                lPltID = G_objService.SB_MyVal(rsTemp.Fields("PalletID").Value)
                If oPltMove.MakeMovePallet(lPltID, oLocation.LocationNo, "", "手持机上进行移位", oDataRecv.UID) = False Then
                    ' oDataRet.ErrorMessage serves as the running failure list here.
                    ' SubMakeRetData overwrites it below, so its text is copied into
                    ' arrMsgError(0) first.
                    oDataRet.ErrorMessage = oDataRet.ErrorMessage & "移位错误！" & rsTemp.Fields("PalletBarCode").Value & oPltMove.ErrorMessage & "<br/>"
                Else
                    strSuccessBarCode = strSuccessBarCode & rsTemp.Fields("PalletBarCode").Value & "移位成功！<br/>"
                End If
                rsTemp.MoveNext()
            Loop
            If oDataRet.ErrorMessage.Length > 0 Then
                arrMsgError(0) = arrMsgError(0) & oDataRet.ErrorMessage
                arrMsgError(1) = arrMsgError(1) & strSuccessBarCode
                ' Success text means some pallets did move. With three pallets and one failure,
                ' the reply says "not fully completed" and lists the failure and the two
                ' successes; with no successes it is a plain move error. Both cases return False.
                If arrMsgError(1).Length > 0 Then
                    SubMakeRetData(oDataRet, False, "移位未全部完成！", "", SubGetHTMLRet(strHeader, arrMsgError, arrMsgNormal))
                Else
                    SubMakeRetData(oDataRet, False, "移位错误！", "", SubGetHTMLRet(strHeader, arrMsgError, arrMsgNormal))
                End If
                Return False
            End If
            ' On full success the page lists each scanned barcode trimmed and upper-cased, then
            ' the target location and the number of pallet rows moved.
            For lLoop = 0 To oDataRecv.BarCode1Array.Length - 1
                arrMsgError(0) = arrMsgError(0) & oDataRecv.BarCode1Array(lLoop).Trim.ToUpper & "<br/>"
            Next
            arrMsgError(0) = arrMsgError(0) & "移位成功!<BR>"
            arrMsgError(1) = "目标库位： " & oDataRecv.BarCode2Array(0).Trim.ToUpper & "<br/>"
            arrMsgError(2) = "托盘数量：" & CStr(rsTemp.RecordCount) & "<br>"
            SubMakeRetData(oDataRet, True, "", , SubGetHTMLRet(strHeader, arrMsgError, arrMsgNormal))
            Return True

        Else '没有找到
            SubMakeRetData(oDataRet, False, "没有找到可移托盘，请检查!")
            Return False
        End If
    End Function
    '拆托合并[序码]
    Public Function HandleOPPalletDtlCombine(ByVal oDataRecv As SysHandleRecv, ByVal oDataRet As SysHandleSend) As Boolean

        Const L_MAXCOUNT As Integer = 10
        Dim lLoop As Integer
        Dim arrMsgError(L_MAXCOUNT) As String
        Dim arrMsgNormal(L_MAXCOUNT) As String
        Dim strHeader As String = ""
        Dim bOK As Boolean 'Retuen
        For lLoop = 0 To arrMsgNormal.GetLength(0) - 1
            arrMsgError(lLoop) = ""
            arrMsgNormal(lLoop) = ""
        Next

        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "目标托盘码不能为空!")
            Return False
        End If
        If oDataRecv.BarCode1Array.Length > 1 Then
            SubMakeRetData(oDataRet, False, "目标托盘码只能一个!")
            Return False
        End If

        Dim lPalletID2 As Integer
        ' The target is resolved without the OverFlag=0 filter that the pallet-move handler
        ' applies.
        lPalletID2 = SubCvtPalletBarCodeToID(G_objService, oDataRecv.BarCode1Array(0), "", strErrorMsg)
        If lPalletID2 < 1 Then
            SubMakeRetData(oDataRet, False, strErrorMsg)
            Return False
        End If
        Dim oPallet2 As New WMSPallet
        oPallet2.SetService(G_objService)
        oPallet2.LoadFromDB(lPalletID2)

        Dim lPalletDtlID As Integer
        lPalletDtlID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("PalletDtlID"))
        If lPalletDtlID <= 0 Then
            SubMakeRetData(oDataRet, False, "PalletDtlID不能为空！")
            Return False
        End If
        Dim dMoveQty As Decimal
        ' ScanCount is the quantity to move; it is narrowed to Single by CSng when passed on.
        dMoveQty = G_objService.SB_MyVal(oDataRecv.ScanCount)
        Dim bMoveOK As Boolean
        bMoveOK = True
        Dim strUserID As String = oDataRecv.UID

        Dim oPallet As New WMSPallet
        oPallet.SetService(G_objService)
        ' The note handed to MakeMovePalletDtl embeds the operator UID taken from the request.
        If Not oPallet.MakeMovePalletDtl(lPalletDtlID, CSng(dMoveQty), oPallet2.LocationNo, oPallet2.PalletBarCode, "手持机移位(User:" & strUserID & ")", True, "") Then
            ' On failure the HTML lists the reason, target location, target pallet and quantity.
            ' The short message is left empty so the page carries the detail.
            arrMsgError(0) = "拆托合并错误!" & oPallet.ErrorMessage & "<BR>"
            arrMsgError(1) = "目标库位： " & oPallet2.LocationNo & "<br/>"
            arrMsgError(2) = "目标托盘： " & oPallet2.PalletBarCode & "<br/>"
            arrMsgError(3) = "移位数量：" & dMoveQty & "<br>"
            SubMakeRetData(oDataRet, False, "", , SubGetHTMLRet(strHeader, arrMsgError, arrMsgNormal))
            bMoveOK = False
        Else
            SubMakeRetData(oDataRet, True, "拆托合并成功!")
            ' strErrorMsg is the shared field that other handlers also write, so this success text
            ' stays there after the call.
            strErrorMsg = "拆托合并成功!<BR>"
        End If

        Return bMoveOK
    End Function

    '序码条码移位，不影响库存
    Public Function HandleOpMoveItemDtl(ByVal oDataRecv As SysHandleRecv, ByVal oDataRet As SysHandleSend) As Boolean

        Const L_MAXCOUNT As Integer = 10
        Dim lLoop As Integer
        Dim arrMsgError(L_MAXCOUNT) As String
        Dim arrMsgNormal(L_MAXCOUNT) As String
        Dim strHeader As String = ""
        Dim bOK As Boolean 'Retuen
        For lLoop = 0 To arrMsgNormal.GetLength(0) - 1
            arrMsgError(lLoop) = ""
            arrMsgNormal(lLoop) = ""
        Next

        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "请扫描序列号条码!")
            bOK = False
            Return bOK
        End If
        If oDataRecv.BarCode2Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "目标库位不能为空!")
            bOK = False
            Return bOK
        End If
        If oDataRecv.BarCode2Array.Length > 1 Then
            SubMakeRetData(oDataRet, False, "目标库位只能一个!")
            bOK = False
            Return bOK
        End If
        Dim oLoc As New MTLocation
        oLoc.SetService(G_objService)

        If oLoc.LoadFromDBByBarCode(oDataRecv.BarCode2Array(0)) = False Then
            SubMakeRetData(oDataRet, False, "库位" & oDataRecv.BarCode2Array(0) & "未找到!")
            bOK = False
            Return bOK
        End If
        ' The pallet barcode is checked only after the location has loaded, so a bad location is
        ' reported first.
        If oDataRecv.BarCode3Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "请扫描托盘条码!")
            bOK = False
            Return bOK
        End If

        Dim strSQLWhere As String = ""
        For lLoop = 0 To oDataRecv.BarCode1Array.Length - 1
            strSQLWhere = strSQLWhere & " Or DtlBarCode='" & Replace(oDataRecv.BarCode1Array(lLoop), "'", "''") & "'"
        Next
        If strSQLWhere.Length > 0 Then
            ' Right drops the leading three characters " Or": " Or DtlBarCode='S1' Or
            ' DtlBarCode='S2'" becomes " And ( DtlBarCode='S1' Or DtlBarCode='S2')".
            strSQLWhere = " And (" & Right(strSQLWhere, strSQLWhere.Length - 3) & ")"
        End If

        Dim strSQL As String
        ' OutItemID<1 limits the match to items not yet shipped out. Ordering by PalletDtlID
        ' groups the IDs in the list built below by pallet detail.
        strSQL = "Select ItemDtlID,DtlBarCode,OutPreItemDtlID,OutItemID,PalletDtlID,DtlQty From WMSInItemDtl Where OutItemID<1"
        strSQL = G_objService.SB_AddSQLString(strSQL, strSQLWhere)
        strSQL = strSQL & "  Order By PalletDtlID"
        Dim rsTemp As Recordset = New Recordset
        ' A static, read-only cursor is requested so RecordCount holds the real row count used in
        ' the next check.
        G_objService.DB_GetRecordSet(rsTemp, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        If rsTemp.EOf Then
            strErrorMsg = "未找到对应序列号条码!"
            SubMakeRetData(oDataRet, False, strErrorMsg)
            bOK = False
            Return bOK
        End If
        ' An unknown code, an already-shipped item or a repeated scan makes the counts differ.
        ' Scanning S1, S1, S2 gives 3 barcodes but only 2 rows, so the request is rejected.
        If rsTemp.RecordCount <> oDataRecv.BarCode1Array.Length Then
            SubMakeRetData(oDataRet, False, "条码数量不一致，请检查!")
            bOK = False
            Return bOK
        End If

        Dim strItemDtlID As String = ""
        Do While Not rsTemp.EOf
            ' IDs are joined as "101,102," and the trailing comma is then cut, giving "101,102"
            ' for the IN lists and for MakeMoveInItemDtl.
            strItemDtlID = strItemDtlID & CStr(G_objService.SB_MyVal(rsTemp.Fields("ItemDtlID").Value)) & ","
            rsTemp.MoveNext
        Loop
        If strItemDtlID.Length > 0 Then
            strItemDtlID = Left(strItemDtlID, strItemDtlID.Length - 1)
        End If
        '20151216   保存序列号检查和库位检查
        If oLoc.MixCargoFlag = 0 Then
            Dim rsCargo As Recordset
            rsCargo = G_objService.DB_ExecSelectSQL("Select InItemCargoNo,InItemCodeNo,InItemStyleNo from WMSInItem,WMSInItemDtl  where WMSInItem.InItemID=WMSInItemDtl.InItemID And ItemDtlID In (" & strItemDtlID & ") Group By InItemCargoNo,InItemCodeNo,InItemStyleNo ", False)
            If rsCargo.EOF = False Then
                If rsCargo.RecordCount > 1 Then
                    SubMakeRetData(oDataRet, False, "所填库位不允许混储，请检查!")
                    bOK = False
                    ' Exit Function returns the Boolean default False, matching bOK.
                    Exit Function
                End If
            End If
        End If
        ' The same rule applies per customer: items with two different CustomerCode values are
        ' refused for a location whose MixOrderFlag is 0.
        If oLoc.MixOrderFlag = 0 Then '库位不允许混批
            Dim rsOrder As Recordset
            rsOrder = G_objService.DB_ExecSelectSQL("Select CustomerCode from WMSInMain,WMSInItem,WMSInItemDtl  where WMSInItem.InItemID=WMSInItemDtl.InItemID And WMSInItem.InMainID=WMSInMain.InMainID And  ItemDtlID In (" & strItemDtlID & ") Group By CustomerCode ", False)
            If rsOrder.EOF = False Then
                If rsOrder.RecordCount > 1 Then
                    SubMakeRetData(oDataRet, False, "所填库位不允许混批，请检查!")
                    bOK = False
                    Exit Function
                End If
            End If
        End If

        Dim oPallet As New WMSPallet
        oPallet.SetService(G_objService)
        ' Only the first pallet barcode is used. The reported count is the number of scanned
        ' barcodes, which the count check made equal to the matched rows.
        If oPallet.MakeMoveInItemDtl(strItemDtlID, oLoc.LocationNo, oDataRecv.BarCode3Array(0), "条码移位") = True Then
            arrMsgError(1) = "目标库位： " & oLoc.LocationNo & "<br/>"
            arrMsgError(2) = "移位数量：" & oDataRecv.BarCode1Array.Length & "<br>"
            ' arrMsgError(0) stays empty, so the page starts with the target location line.
            SubMakeRetData(oDataRet, True, "", , SubGetHTMLRet(strHeader, arrMsgError, arrMsgNormal))
            bOK = True
        Else
            SubMakeRetData(oDataRet, False, "条码移位错误!" & oPallet.ErrorMessage)
            bOK = False
        End If

        Return bOK '不提示
    End Function
    '上架[箱码;托盘码]
    Public Function HandleShelve(ByVal oDataRecv As SysHandleRecv, ByVal oDataRet As SysHandleSend) As Boolean
        Dim lLoop As Integer
        Const L_MAXCOUNT As Integer = 10
        Dim arrMsgError(L_MAXCOUNT) As String
        Dim arrMsgNormal(L_MAXCOUNT) As String
        Dim strHeader As String = ""
        Dim bOK As Boolean
        For lLoop = 0 To arrMsgNormal.GetLength(0) - 1
            arrMsgError(lLoop) = ""
            arrMsgNormal(lLoop) = ""
        Next

        If oDataRecv.BarCode2Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "库位条码不能为空!")
            Return False
        End If
        If oDataRecv.BarCode2Array.Length > 1 Then
            SubMakeRetData(oDataRet, False, "库位条码只能一个!")
            Return False
        End If
        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "请扫描需要上架的托盘或箱子条码!")
            Return False
        End If

        bOK = False
        Dim oLoc As New MTLocation
        oLoc.SetService(G_objService)
        Dim lPalletUpCount As Integer = 0

        Dim strLocBarCode As String = oDataRecv.BarCode2Array(0)
        If oLoc.LoadFromDBByBarCode(strLocBarCode) Then
            Dim oPallet As New WMSPallet
            oPallet.SetService(G_objService)
            Dim lUpPallet As Integer
            lUpPallet = -1

            For lLoop = 0 To oDataRecv.BarCode1Array.Length - 1
                ' lUpPallet is overwritten on each pass, so after the loop it holds only the last
                ' barcode's result, which may be non-positive.
                lUpPallet = SubCvtPalletBarCodeToID(G_objService, oDataRecv.BarCode1Array(lLoop), "", strErrorMsg)
                If lUpPallet > 0 Then
                    If oPallet.MakeShelve(lUpPallet, oLoc.LocationNo) = True Then '移位
                        ' Successes collect in arrMsgError(4) and failures in arrMsgNormal(0).
                        ' Because of SubGetHTMLRet's argument order, the failures render first in
                        ' red bold, ahead of the plain summary and success rows.
                        arrMsgError(4) = arrMsgError(4) & "托盘条码" & oDataRecv.BarCode1Array(lLoop) & "上架成功!<BR>"
                        lPalletUpCount = lPalletUpCount + 1
                        bOK = True
                    Else
                        arrMsgNormal(0) = arrMsgNormal(0) & "条码" & oDataRecv.BarCode1Array(lLoop) & "上架错误!" & oPallet.ErrorMessage & "<BR>"
                    End If
                Else
                    arrMsgNormal(0) = arrMsgNormal(0) & "条码" & oDataRecv.BarCode1Array(lLoop) & "未找到对应托盘信息!<BR>" '不提示
                End If
            Next

            ' The total and the summary below come from the last scanned pallet only.
            oPallet.CheckTotal(lUpPallet)
            If lUpPallet > 0 And oPallet.LoadFromDB(lUpPallet) Then
                arrMsgError(0) = "上架库位: " & oPallet.LocationNo
                arrMsgError(1) = "货物名称: " & oPallet.PalletCargoNames
                arrMsgError(2) = "托盘数量: " & CStr(lPalletUpCount)
                ' Goods quantity is the last pallet's piece count times the shelved count: 24
                ' pieces and 3 pallets show "24  *3 = 72".
                arrMsgError(3) = "货物数量: " & CStr(oPallet.PalletPcsQty) & "  *" & CStr(lPalletUpCount) & " = " & CStr(oPallet.PalletPcsQty * lPalletUpCount)
            End If
        Else '库位错误
            ' A location that fails to load returns the location object's own message.
            SubMakeRetData(oDataRet, False, oLoc.ErrorMessage)
            Return False
        End If
        ' A partial run still returns True, and the HTML then carries the failed barcodes
        ' alongside the summary.
        If bOK Then
            SubMakeRetData(oDataRet, bOK, "", , SubGetHTMLRet(strHeader, arrMsgError, arrMsgNormal))
            Return True '不提示
        Else
            SubMakeRetData(oDataRet, bOK, "上架操作失败!", , SubGetHTMLRet(strHeader, arrMsgError, arrMsgNormal))
            Return False
        End If
    End Function
    '序列号配货[OutPreItemID,序列号条码]
    '20151216   保存序列号检查和库位检查
    Public Function HandleOPAllocInItemDtl(ByVal oDataRecv As SysHandleRecv, ByVal oDataRet As SysHandleSend) As Boolean

        Const L_MAXCOUNT As Integer = 10
        Dim lLoop As Integer
        Dim arrMsgError(L_MAXCOUNT) As String
        Dim arrMsgNormal(L_MAXCOUNT) As String
        Dim strHeader As String = ""
        For lLoop = 0 To arrMsgNormal.GetLength(0) - 1
            arrMsgError(lLoop) = ""
            arrMsgNormal(lLoop) = ""
        Next

        Dim lOutPreItemID As Integer
        lOutPreItemID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreItemID"))
        If lOutPreItemID < 1 Then
            SubMakeRetData(oDataRet, False, "OutPreItemID不能为空!")
            Return False
        End If

        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "序列号条码不能为空!")
            Return False
        End If

        Dim strItemDtlID As String = ""
        Dim strSQL As String = ""
        Dim rsTemp As Recordset
        For lLoop = 0 To oDataRecv.BarCode1Array.Length - 1
            ' One query runs per barcode; when a barcode matches several unshipped items, only the
            ' first row is inspected.
            strSQL = "Select ItemDtlID,OutPreItemDtlID From WMSInItemDtl Where OutItemID<1 And (DtlBarCode='" & Replace(oDataRecv.BarCode1Array(lLoop), "'", "''") & "')"
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            If rsTemp.EOF Then
                SubMakeRetData(oDataRet, False, "序列号条码" & oDataRecv.BarCode1Array(lLoop) & "未找到,不可操作!")
                Return False
            End If
            ' A positive OutPreItemDtlID marks the item as already allocated.
            If G_objService.SB_MyVal(rsTemp.Fields("OutPreItemDtlID").Value) > 0 Then
                SubMakeRetData(oDataRet, False, "序列号条码" & oDataRecv.BarCode1Array(lLoop) & "已配货,不可操作!")
                Return False
            End If
            strItemDtlID = strItemDtlID & G_objService.SB_MyTrim(rsTemp.Fields("ItemDtlID").Value) & ","
        Next
        ' IDs collect as "101,102," and the trailing comma is cut before the allocation call.
        If strItemDtlID.Length > 0 Then
            strItemDtlID = Left(strItemDtlID, strItemDtlID.Length - 1)
        End If
        Dim oOutPreItem As New WMSOutPreItem
        oOutPreItem.SetService(G_objService)
        If oOutPreItem.MakeItemAllocateInItemDtl(lOutPreItemID, strItemDtlID) Then
            SubMakeRetData(oDataRet, True, "序列号条码配货成功!")
            Return True
        Else
            SubMakeRetData(oDataRet, False, oOutPreItem.ErrorMessage)
            Return False
        End If
    End Function
    '装箱配货
    '20151027
    Public Function HandleOPAllocPalletDtlCon(ByVal oDataRecv As SysHandleRecv, ByVal oDataRet As SysHandleSend) As Boolean
        Dim lLoop As Integer
        Const L_MAXCOUNT As Integer = 10
        Dim arrMsgError(L_MAXCOUNT) As String
        Dim arrMsgNormal(L_MAXCOUNT) As String
        Dim strHeader As String = ""
        Dim bOK As Boolean
        For lLoop = 0 To arrMsgNormal.GetLength(0) - 1
            arrMsgError(lLoop) = ""
            arrMsgNormal(lLoop) = ""
        Next

        Dim dcAllocateQty As Decimal
        ' The quantity is not range-checked here; zero or negative values go straight to
        ' MakeAllocatePalletDtlCon.
        dcAllocateQty = G_objService.SB_MyVal(oDataRecv.ScanCount)
        Dim iPalletDtlID As Integer
        iPalletDtlID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("PalletDtlID"))
        If iPalletDtlID < 1 Then
            SubMakeRetData(oDataRet, False, "PalletDtlID不能为空!")
            bOK = False
            Return bOK
        End If
        Dim lOutPreMainID As Integer
        lOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If lOutPreMainID < 1 Then
            SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!")
            bOK = False
            Return bOK
        End If
        Dim oOutPre As New WMSOutPreMain
        oOutPre.SetService(G_objService)
        If oOutPre.MakeAllocatePalletDtlCon(lOutPreMainID, iPalletDtlID, dcAllocateQty, -1) Then
            SubMakeRetData(oDataRet, True, "装箱配货成功!")
            bOK = True
        Else
            ' bOK keeps its default False on this path, and only a fixed failure text is returned.
            SubMakeRetData(oDataRet, False, "出库装箱配货失败!")
        End If
        Return bOK
    End Function

    ''' <summary>
    ''' Writes every reply field on each call, so an omitted optional argument resets its field. A
    ''' success call without a message clears ErrorMessage, and ReturnID falls back to -1.
    ''' </summary>
    Private Sub SubMakeRetData(ByVal oDataRet As SysHandleSend, ByVal bOK As Boolean, Optional ByVal strErrMsg As String = "", Optional ByVal strRetCode As String = "", Optional ByVal strRetNote As String = "", Optional ByVal strURLShow As String = "", Optional ByVal lRetID As Integer = -1)
        oDataRet.IsOK = bOK
        oDataRet.ErrorMessage = strErrMsg
        oDataRet.RetCode = strRetCode
        oDataRet.RetNote = strRetNote
        oDataRet.ReturnID = lRetID
        oDataRet.URLShow = strURLShow
    End Sub

    ''' <summary>
    ''' Builds a GB2312-tagged HTML table. Rows from the third argument come first in red bold, then
    ''' rows from the second argument unstyled, and empty slots produce no row. Callers here pass
    ''' arrMsgError second and arrMsgNormal third, so arrMsgError lines render unstyled.
    ''' </summary>
    Private Function SubGetHTMLRet(ByVal strHeader As String, ByVal oArrMsgNormal() As String, ByVal oArrMsgError() As String) As String
        Dim lLoop As Integer
        Dim strMsg As String = "<html>"
        strMsg = strMsg & "<HEAD><META http-equiv='Content-Type' content='text/html; charset=GB2312'></HEAD>"
        strMsg = strMsg & "<table align=center border=0>"
        For lLoop = 0 To oArrMsgError.GetLength(0) - 1
            If oArrMsgError(lLoop).Length > 0 Then
                strMsg = strMsg & "<tr><td style='color:red;font-weight:bold;'>" & oArrMsgError(lLoop) & "</td></tr>"
            End If
        Next
        For lLoop = 0 To oArrMsgNormal.GetLength(0) - 1
            If oArrMsgNormal(lLoop).Length > 0 Then
                strMsg = strMsg & "<tr><td>" & oArrMsgNormal(lLoop) & "</td></tr>"
            End If
        Next
        strMsg = strMsg & "</table>"
        strMsg = strMsg & "</html>"
        Return strMsg
    End Function
    '20151027
    Private Function SubCvtPalletBarCodeToPalletDtlID(ByVal G_objService As SysServer, ByVal oOutPreItem As WMSOutPreItem, ByVal strPalletBarCode As String, ByVal strAttSQL As String) As Recordset
        Dim rs As Recordset = New RecordsetClass
        ' An empty barcode sets strErrorMsg and returns a new Recordset that was never opened.
        If strPalletBarCode.Length = 0 Then
            strErrorMsg = "托盘条码不能为空!"
            Return rs
        End If
        Dim strSQL As String
        strSQL = "Select PalletDtlID,PalletInCount,AllocateQty,WMSPalletDtl.InItemID,WMSPallet.LocationNo"
        strSQL = strSQL & " From WMSPalletDtl,WMSInItem,WMSInMain,WMSPallet,MTLocation,MTMaterial Where " _
                & " WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID" _
                & " And WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSPallet.LocationNo=MTLocation.LocationNo And WMSInItem.InItemCargoNo=MTMaterial.MaterialNo" _
                & " And WMSInMain.ConfirmFlag=1"
        strSQL = strSQL & " And WMSInItem.InItemCargoNo='" & Replace(oOutPreItem.OutPreItemCargoNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemStyleNo='" & Replace(oOutPreItem.OutPreItemStyleNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemCodeNo='" & Replace(oOutPreItem.OutPreItemCodeNo, "'", "''") & "'"
        strSQL = strSQL & " And (WMSPallet.PalletBarCode='" & Replace(strPalletBarCode, "'", "''") & "') "
        ' strAttSQL is appended as raw SQL, so it must carry its own connector, such as " And
        ' ...".
        strSQL = strSQL & strAttSQL
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        Return rs
    End Function


    ''' <summary>
    ''' Maps a material barcode to its MaterialNo and returns MaterialNameC through strMaterialName.
    ''' Both come back empty when no material matches.
    ''' </summary>
    Private Function SubCvtMatBarCodeToCargoNo(ByVal G_objService As SysServer, ByVal strMatBarCode As String, ByRef strMaterialName As String) As String
        Dim rsTemp As Recordset = G_objService.DB_ExecSelectSQL("Select MaterialNo,MaterialNameC From MTMaterial Where MaterialBarCode='" & Replace(strMatBarCode, "'", "''") & "'", False)
        If rsTemp.EOF Then
            strMaterialName = ""
            Return ""
        End If
        strMaterialName = G_objService.SB_MyTrim(rsTemp.Fields("MaterialNameC").Value)
        Return G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo").Value)
    End Function

End Class
