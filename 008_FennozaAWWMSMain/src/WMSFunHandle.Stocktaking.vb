' Serves handheld scanner requests for a warehouse system: stocktaking by serial number and by
' pallet, and lookup, confirmation or conversion of inbound and outbound plans found by their flow
' number. Each handler reads the barcode arrays and attribute parameters of oDataRecv, validates
' them, queries or updates the database through G_objService, and answers in oDataRet. The answer
' is either a message or HTML built by SubMakeRetData, or a URLShow link to a handheld page under
' the request's BaseURL with the UID attached. The stocktaking handlers need an InventoryID
' attribute and leave the creation of stocktake rows to WMSInventory before they stamp the check
' fields. HandleInventPallet returns a page link carrying MixType, and HandleInventPalletDtl
' records one pallet detail line given a PalletDtlID attribute.
Imports ADODB
Imports CalvoBex.FunBase
Imports Microsoft.VisualBasic
Imports SysPrtTemplet
Imports CalvoBex
Imports Fennoza.AWMSMain.DorneZo
Imports Fennoza.DorneZo.WMS
Imports Fennoza.DorneZo.MCL
Imports RenveTor
Imports AWFinMain
Imports Fennoza.DorneZo
Imports Fennoza.MesMain
Imports Fennoza.AWSvcMain
Imports Fennoza.Utils
Imports Fennoza.AWWeiXin

Partial Public Class WMSFunHandle
    Inherits SysBaseCargo

    ''' <summary>
    ''' Records a stocktake for each scanned serial barcode against the location scanned in
    ''' BarCode2Array(0). Both barcode arrays must be non-empty and InventoryID must be at least 1.
    ''' Each serial is looked up in WMSInItemDtl, passed to MakeInventInItemDtl, and the new row
    ''' gets the location number. The first serial that fails ends the call with an error. For
    ''' example, with three serials where the second is unknown, the first is recorded and the reply
    ''' names the second.
    ''' </summary>
    Public Function HandleInventByInItemDtl(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

        Dim intCurRow As Integer, intCurCol As Integer, intARow As Integer, intCount As Integer
        Dim intItemDtlID As Integer, intLocationID As Integer
        Dim strSQL As String, strCurLocationNo As String, strBarCode As String
        Dim strBarCodeArray(-1) As String
        Dim intCount1 As Integer, intItemDtlID1 As Integer
        Dim strCaptions(10) As String, strWidths(10) As String, strTitle As String = ""
        Dim oInventItemDtl As WMSInventoryItemDtl, intInventID As Integer, oLocationRel As WMSLocationRel, oInventory As WMSInventory
        Dim oLocation As MTLocation, oRecordset As ADODB.Recordset

        ' Clears all 11 caption and width slots (indices 0 to 10) so that SubGetHTMLRet gets empty
        ' strings instead of Nothing in the slots that are not used.
        For intCurRow = 0 To strCaptions.GetLength(0) - 1
            strCaptions(intCurRow) = ""
            strWidths(intCurRow) = ""
        Next

        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "序列号条码不能为空!", "", "", "", -1)
            Return False
        End If

        If oDataRecv.BarCode2Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "库位条码不能为空!", "", "", "", -1)
            Return False
        End If

        ' The attribute text goes through SB_MyVal, and any value below 1 is rejected before any
        ' object is created.
        intInventID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InventoryID"))
        If intInventID < 1 Then
            SubMakeRetData(oDataRet, False, "InventoryID不能为空!", "", "", "", -1)
            Return False
        End If

        oLocation = New MTLocation
        oLocation.SetService(G_objService)

        oInventory = New WMSInventory
        oInventory.SetService(G_objService)

        intCount = 0
        ' Only the first location barcode is used; any further entries in BarCode2Array are
        ' ignored.
        strBarCode = oDataRecv.BarCode2Array(0)
        ' If the location barcode does not load, the Else branch at the end reports
        ' oLocation.ErrorMessage, and no serial is looked up.
        If oLocation.LoadFromDBByBarCode(strBarCode) Then
            For intCurCol = 0 To oDataRecv.BarCode1Array.Length - 1
                strCurLocationNo = oDataRecv.BarCode1Array(intCurCol)
                ' Only a DtlBarCode equal to the scanned text matches, and only the first
                ' row returned is used.
                strSQL = "Select ItemDtlID from WMSInItemDtl Where DtlBarCode='" & Replace(strCurLocationNo, "'", "''") & "'"
                oRecordset = G_objService.DB_ExecSelectSQL(strSQL, False)

                If Not oRecordset.EOF Then
                    ' The ItemDtlID of the matched row is the last argument. A result above 0 is
                    ' taken as the ID of the WMSInventoryItemDtl row just made, and it is used as
                    ' the key in the update below.
                    intItemDtlID1 = oInventory.MakeInventInItemDtl(1, intInventID, -1, -1, CInt(G_objService.SB_MyVal(oRecordset.Fields("ItemDtlID").Value)))
                    If intItemDtlID1 > 0 Then
                        '成功生成
                        strSQL = "Update WMSInventoryItemDtl Set InItemDtlRealLoctionNo='" & oLocation.LocationNo & "' Where InventoryItemDtlID=" & intItemDtlID1
                        ' Stamps the location found from BarCode2Array(0) onto the new stocktake
                        ' row as its real location.
                        G_objService.DB_ExecUpdateSQL(strSQL, False)
                        ' Adds one HTML line per recorded serial; these lines show up only in the
                        ' success reply at the end.
                        strCaptions(2) = strCaptions(2) & "序列号条码" & strCurLocationNo & "盘点完成!<BR>"
                        intCount = intCount + 1
                    Else
                        '没有提示
                        strErrorMsg = "返回的盘点货物序列号ID值错误，请检查数据!"
                        ' Serials recorded earlier in the loop stay recorded.
                        SubMakeRetData(oDataRet, False, strErrorMsg, "", "", "", -1)
                        Return False
                    End If
                Else
                    strCaptions(4) = strCaptions(4) & "未找到条码为" & strCurLocationNo & "的序列号!<BR>"
                    SubMakeRetData(oDataRet, False, "未找到条码为" & strCurLocationNo & "的序列号!", "", "", "", -1)
                    Return False
                End If
            Next

            ' Any failure returns early, so on this path both counts are equal. For example, three
            ' serials all found give "序列号数: 3" and "成功扫描: 3".
            strCaptions(0) = "序列号数: " & oDataRecv.BarCode1Array.Length
            strCaptions(1) = "成功扫描: " & intCount

            ' The title is empty, so the reply HTML comes only from the captions and widths filled
            ' above.
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strTitle, strCaptions, strWidths), "", -1)
            Return True
        Else
            SubMakeRetData(oDataRet, False, oLocation.ErrorMessage, "", "", "", -1)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Stocktakes a whole pallet at a scanned location. It reads the detail lines of the pallet
    ''' whose barcode is in BarCode1Array(0), counting only pallets that still hold pieces. One
    ''' detail line is treated as a single-item pallet: the counted quantity is required and that
    ''' line is marked checked at once. More than one line is treated as a mixed pallet, and the
    ''' reply tells the operator to count line by line. Both cases return a link to the pallet
    ''' stocktake page.
    ''' </summary>
    Public Function HandleInventPallet(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

        Dim intCurRow As Integer, intCurCol As Integer, intARow As Integer, intCount As Integer
        Dim strSQL As String, strCurPalletDtlNo As String
        Dim strCaptions(10) As String, strWidths(10) As String, strTitle As String = ""
        Dim oInventoryPallet As WMSInventoryPallet, oInventoryPalletDtl As WMSInventoryPalletDtl
        Dim oInventory As WMSInventory, intInventID As Integer, intPalletID As Integer, intPalletDtlID As Integer
        Dim oLocation As MTLocation, oRecordset As ADODB.Recordset, intMixType As Integer, curQty As Decimal, strUID As String
        Dim objRs1 As Recordset, objRs2 As Recordset, intInvPalletID As Integer

        For intCurRow = 0 To strCaptions.GetLength(0) - 1
            strCaptions(intCurRow) = ""
            strWidths(intCurRow) = ""
        Next

        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
            Return False
        End If

        If oDataRecv.BarCode2Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "库位条码不能为空!", "", "", "", -1)
            Return False
        End If

        ' ScanCount holds the counted quantity. It is checked for at least 1 only on the
        ' single-item path, because mixed pallets are counted later per line.
        curQty = G_objService.SB_MyVal(oDataRecv.ScanCount)

        intInventID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InventoryID"))
        If intInventID < 1 Then
            SubMakeRetData(oDataRet, False, "InventoryID不能为空!", "", "", "", -1)
            Return False
        End If

        strUID = oDataRecv.MakeGetAttPara("UID")
        ' The join gives one row per pallet detail line. The condition
        ' (PalletPcsQty-WMSPallet.OutPcsQty)>0 drops pallets whose pieces have all gone out, and
        ' those pallets get the "already out" error below.
        strSQL = "Select WMSPalletDtl.PalletID,PalletDtlID,PalletInCount,WMSPalletDtl.OutPcsQty From WMSPalletDtl,WMSPallet Where WMSPalletDtl.PalletID=WMSPallet.PalletID And (PalletPcsQty-WMSPallet.OutPcsQty)>0 And PalletBarCode='" & Replace(oDataRecv.BarCode1Array(0), "'", "''") & "'"
        oRecordset = New ADODB.Recordset
        ' A static cursor is opened so that RecordCount further down gives the real row count;
        ' with a forward-only ADO cursor it would be -1.
        G_objService.DB_GetRecordSet(oRecordset, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)

        If oRecordset.EOF Then
            SubMakeRetData(oDataRet, False, "托盘条码错误或托盘已出库!", "", "", "", -1)
            Return False
        End If

        ' When the barcode matches one pallet, every row carries the same PalletID, so the first
        ' row is enough.
        intPalletID = G_objService.SB_MyVal(oRecordset.Fields("PalletID").Value)

        oLocation = New MTLocation
        oLocation.SetService(G_objService)
        ' The location is checked after the pallet, so a bad pallet barcode is reported ahead of a
        ' bad location barcode.
        If Not oLocation.LoadFromDBByBarCode(oDataRecv.BarCode2Array(0)) Then
            SubMakeRetData(oDataRet, False, "库位条码错误!", "", "", "", -1)
            Return False
        End If

        '库存管理
        oInventory = New WMSInventory
        oInventory.SetService(G_objService)

        oInventoryPallet = New WMSInventoryPallet
        oInventoryPallet.SetService(G_objService)

        oInventoryPalletDtl = New WMSInventoryPalletDtl
        oInventoryPalletDtl.SetService(G_objService)

        If oRecordset.RecordCount = 1 Then
            If curQty < 1 Then
                '没有的询问
                SubMakeRetData(oDataRet, False, "数量不能为空!", "", "", "", -1)
                Return False
            End If
            ' On the single-item path the fourth argument is True; the mixed path passes False.
            ' Both paths pass the scanned location number.
            oInventory.MakeInventPallet(1, intInventID, intPalletID, True, False, oLocation.LocationNo)
            '如果单盘 已经生成 本条已经盘点 则该托盘内所有货物已经盘点
            intMixType = 0
            ' Looks for the stocktake detail row of this inventory for the pallet's only detail
            ' line. If MakeInventPallet left no such row, no check fields are set and the reply is
            ' still built below.
            strSQL = "Select InventoryPalletDtlID from WMSInventoryPalletDtl Where InventoryID=" & intInventID & " And PalletDtlID=" & G_objService.SB_MyTrim(oRecordset.Fields("PalletDtlID").Value)
            objRs1 = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not objRs1.EOF Then
                oInventoryPalletDtl.LoadFromDB(objRs1.Fields("InventoryPalletDtlID").Value)
                oInventoryPalletDtl.CheckFlag = 1
                oInventoryPalletDtl.CheckDate = Now
                ' The checker is taken from the service's login parameter 101, as in
                ' HandleInventPalletDtl.
                oInventoryPalletDtl.CheckPerSonNo = G_objService.LG_GetParaStr(101)
                oInventoryPalletDtl.PltDtlRealQty = curQty
                oInventoryPalletDtl.PltDtlRealLoctionNo = oLocation.LocationNo
                oInventoryPalletDtl.SaveToDB()

            End If
        Else
            ' No detail line is marked on the mixed path; each line is recorded later through
            ' HandleInventPalletDtl.
            intMixType = 1
            oInventory.MakeInventPallet(1, intInventID, intPalletID, False, False, oLocation.LocationNo)

        End If


        ' Both the single-pallet and the mixed-pallet paths fill oDataRet here.
        If intMixType = 0 Or intMixType = 1 Then

            ' The InventoryPallet row for this inventory and pallet supplies the key for the page
            ' link, and MixType in the query tells the page which case it is showing.
            objRs2 = G_objService.DB_ExecSelectSQL("Select InventoryPalletID From WMSInventoryPallet Where InventoryID=" & intInventID & " And PalletID=" & intPalletID, False)
            If Not objRs2.EOF Then
                intInvPalletID = G_objService.SB_MyVal(objRs2.Fields("InventoryPalletID").Value)
                ' URLShow is set only when that InventoryPallet row is found.
                oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_InventPallet.aspx?InventoryPalletID=" & intInvPalletID & "&UID=" & strUID & "&MixType=" & intMixType
                If intMixType = 0 Then
                    oDataRet.ErrorMessage = "OK!"
                    oDataRet.IsOK = True
                    Return True
                Else
                    ' IsOK is True so the handheld still opens the page, but the function returns
                    ' False, unlike the single-item case.
                    oDataRet.ErrorMessage = "混托,请根据货物明细盘点!"
                    oDataRet.IsOK = True
                    Return False
                End If


            Else

            End If

        Else


        End If

    End Function


    ''' <summary>
    ''' Records the count of one pallet detail line in a stocktake. ScanCount must be at least 1,
    ''' and the InventoryID and PalletDtlID attributes must both be at least 1. MakeInventPalletDtl
    ''' returns the ID of the InventoryPalletDtl row, and that row is then loaded and stamped with
    ''' the check flag, time, checker and real quantity. Last, the location recorded for the parent
    ''' pallet is copied onto its detail rows.
    ''' </summary>
    Public Function HandleInventPalletDtl(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

        Dim intCurRow As Integer, intCurCol As Integer, intARow As Integer, intCount As Integer
        Dim strSQL As String, strCurPalletDtlNo As String
        Dim strCaptions(10) As String, strWidths(10) As String, strTitle As String = ""
        Dim oInventoryPalletDtl As WMSInventoryPalletDtl
        Dim oInventory As WMSInventory, intInventID As Integer
        Dim oLocation As MTLocation, oRecordset As ADODB.Recordset, curQty As Decimal

        For intCurRow = 0 To strCaptions.GetLength(0) - 1
            strCaptions(intCurRow) = ""
            strWidths(intCurRow) = ""
        Next

        ' The quantity is checked first, so a missing count is reported before a missing
        ' InventoryID or PalletDtlID.
        curQty = G_objService.SB_MyVal(oDataRecv.ScanCount)
        If curQty < 1 Then
            SubMakeRetData(oDataRet, False, "数量不能为空!", "", "", "", -1)
            Return False
        End If

        intInventID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InventoryID"))
        If intInventID < 1 Then
            SubMakeRetData(oDataRet, False, "InventoryID不能为空!", "", "", "", -1)
            Return False
        End If

        Dim intPalletDtlID As Integer
        intPalletDtlID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("PalletDtlID"))
        If intPalletDtlID < 1 Then
            SubMakeRetData(oDataRet, False, "PalletDtlID不能为空!", "", "", "", -1)
            Return False
        End If


        '库存管理
        oInventory = New WMSInventory
        oInventory.SetService(G_objService)

        Dim mintReturnID As Integer, strSQL1 As String

        ' A result below 1 means no detail row was given back, and the reply adds
        ' oInventory.ErrorMessage to the fixed text.
        mintReturnID = oInventory.MakeInventPalletDtl(1, intInventID, intPalletDtlID, False, "")
        If mintReturnID < 1 Then
            SubMakeRetData(oDataRet, False, "MakeInventPalletDtl错误!" & oInventory.ErrorMessage, "", "", "", -1)
            Return False
        End If


        oInventoryPalletDtl = New WMSInventoryPalletDtl
        oInventoryPalletDtl.SetService(G_objService)
        ' The row is reloaded by the returned ID, so the check fields are saved onto the row that
        ' MakeInventPalletDtl returned.
        oInventoryPalletDtl.LoadFromDB(mintReturnID)
        oInventoryPalletDtl.CheckFlag = 1
        oInventoryPalletDtl.CheckDate = Now
        oInventoryPalletDtl.CheckPerSonNo = G_objService.LG_GetParaStr(101)
        oInventoryPalletDtl.PltDtlRealQty = curQty
        oInventoryPalletDtl.SaveToDB()


        ' This UPDATE … FROM join sets PltDtlRealLoctionNo on every detail row of the same
        ' InventoryPallet, not only the row saved above, by copying PltRealLoctionNo from the
        ' pallet row. The InventoryPalletID comes from the row loaded above.
        strSQL1 = "Update WMSInventoryPalletDtl Set PltDtlRealLoctionNo=PltRealLoctionNo From WMSInventoryPalletDtl,WMSInventoryPallet Where WMSInventoryPalletDtl.InventoryPalletID=WMSInventoryPallet.InventoryPalletID And WMSInventoryPallet.InventoryPalletID=" & oInventoryPalletDtl.InventoryPalletID
        G_objService.DB_ExecUpdateSQL(strSQL1, False)

        SubMakeRetData(oDataRet, True, "托盘扫描成功!", "", "", "", -1)
        Return True

    End Function

    ''' <summary>
    ''' Finds an inbound plan by the InMainFlowNo scanned in BarCode1Array(0) and returns a link to
    ''' the inbound record page, plus the plan's ID and code. The link is returned whatever the
    ''' plan's confirmation state.
    ''' </summary>
    Public Function HandleQryInMain(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        Dim objRs As Recordset, strSQL As String, intInMainID As Integer, strUID As String
        Dim strInMainCode As String



        If oDataRecv.BarCode1Array.Length > 0 Then
            strSQL = "Select InMainID,InMainCode,ConfirmFlag From WMSInMain Where InMainFlowNo='" & Replace(oDataRecv.BarCode1Array(0), "'", "''") & "'"
            objRs = G_objService.DB_ExecSelectSQL(strSQL, False)

            If Not objRs.EOF Then
                intInMainID = G_objService.SB_MyVal(objRs.Fields("InMainID").Value)
                strUID = oDataRecv.MakeGetAttPara("UID")
                ' The MainKey in the link is the InMainID, and the UID attribute is passed on
                ' unchanged.
                oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_InMainRec.aspx?MainKey=" & intInMainID.ToString & "&UID=" & strUID & ""
                ' ReturnID and RetCode give the caller the plan's ID and code, besides the link.
                oDataRet.ReturnID = G_objService.SB_MyVal(objRs.Fields("InMainID").Value)
                oDataRet.RetCode = G_objService.SB_MyTrim(objRs.Fields("InMainCode").Value)
                oDataRet.ErrorMessage = "OK!"
                oDataRet.IsOK = True
            Else
                SubMakeRetData(oDataRet, False, "未找到条形码为" & oDataRecv.BarCode1Array(0) & "的入库计划!", "", "", "", -1)
            End If
        Else
            SubMakeRetData(oDataRet, False, "条码不能为空!", "", "", "", -1)
            oDataRet.IsOK = False
        End If
    End Function

    ''' <summary>
    ''' Confirms an inbound plan found by the InMainFlowNo scanned in BarCode1Array(0). Only a plan
    ''' whose ConfirmFlag is below 1 goes ahead. Every WMSInItem of the plan must have a PackageNo
    ''' before MakeInConfirm runs. For example, a plan with two items, one without a package type,
    ''' is rejected and nothing is confirmed.
    ''' </summary>
    Public Function HandleMakeToInMain(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

        Dim intCurRow As Integer, intCurCol As Integer, intARow As Integer, intCount As Integer
        Dim strCaptions(10) As String, strWidths(10) As String, strTitle As String = ""
        Dim objRs As Recordset, strSQL As String
        Dim intInMainID As Integer, oIn As WMSInMain
        For intCurRow = 0 To strCaptions.GetLength(0) - 1
            strCaptions(intCurRow) = ""
            strWidths(intCurRow) = ""
        Next


        If oDataRecv.BarCode1Array.Length > 0 Then
            strSQL = "Select InMainID,InMainCode,ConfirmFlag From WMSInMain Where InMainFlowNo='" & Replace(oDataRecv.BarCode1Array(0), "'", "''") & "'"
            objRs = G_objService.DB_ExecSelectSQL(strSQL, False)

            If Not objRs.EOF Then
                ' A ConfirmFlag of 1 or more means the plan is already stocked in, and that case
                ' is reported in the Else branch with the plan's barcode.
                If objRs.Fields("ConfirmFlag").Value < 1 Then
                    '入库单可确认！！
                    intInMainID = G_objService.SB_MyVal(objRs.Fields("InMainID").Value)

                    '相关检查
                    objRs = G_objService.DB_ExecSelectSQL("Select PackageNo From  WMSInItem Where InMainID=" & intInMainID, False)
                    Do While Not objRs.EOF
                        ' An item whose PackageNo is empty after SB_MyTrim stops the whole
                        ' confirmation at the first such item.
                        If G_objService.SB_MyTrim(objRs.Fields("PackageNo").Value).Length = 0 Then
                            SubMakeRetData(oDataRet, False, "包装类型不能为空！请返回登记！", "", "", "", -1)
                            Return False
                        End If

                        objRs.MoveNext()
                    Loop


                    oIn = New WMSInMain
                    oIn.SetService(G_objService)
                    ' Here the user comes from oDataRecv.UID, while the other handlers read the
                    ' UID attribute for their links.
                    If oIn.MakeInConfirm(intInMainID, oDataRecv.UID) Then
                        strCaptions(0) = "已成功入库完成！"
                        ' On success the reply is HTML with the single caption "已成功入库完成！" in slot
                        ' 0.
                        SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strTitle, strCaptions, strWidths), "", -1)
                        Return True
                    Else
                        SubMakeRetData(oDataRet, False, oIn.ErrorMessage, "", "", "", -1)
                        oDataRet.IsOK = False
                    End If
                Else
                    SubMakeRetData(oDataRet, False, "条形码为" & oDataRecv.BarCode1Array(0) & "入库单已入库完成!", "", "", "", -1)
                    Return False
                End If


            Else
                SubMakeRetData(oDataRet, False, "未找到条形码为" & oDataRecv.BarCode1Array(0) & "的入库计划!", "", "", "", -1)
            End If
        Else
            SubMakeRetData(oDataRet, False, "条码不能为空!", "", "", "", -1)
            oDataRet.IsOK = False
        End If
    End Function


    ''' <summary>
    ''' Looks up an inbound plan by its scanned InMainFlowNo exactly as HandleQryInMain does, and
    ''' gives the same link to the inbound record page, ID, code and "OK!" message.
    ''' </summary>
    Public Function HandleMakeScanPhoto(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        Dim objRs As Recordset, strSQL As String, intInMainID As Integer, strUID As String
        Dim strInMainCode As String

        If oDataRecv.BarCode1Array.Length > 0 Then
            strSQL = "Select InMainID,InMainCode,ConfirmFlag From WMSInMain Where InMainFlowNo='" & Replace(oDataRecv.BarCode1Array(0), "'", "''") & "'"
            objRs = G_objService.DB_ExecSelectSQL(strSQL, False)

            If Not objRs.EOF Then
                intInMainID = G_objService.SB_MyVal(objRs.Fields("InMainID").Value)
                strUID = oDataRecv.MakeGetAttPara("UID")
                oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_InMainRec.aspx?MainKey=" & intInMainID.ToString & "&UID=" & strUID & ""
                oDataRet.ReturnID = G_objService.SB_MyVal(objRs.Fields("InMainID").Value)
                oDataRet.RetCode = G_objService.SB_MyTrim(objRs.Fields("InMainCode").Value)
                oDataRet.ErrorMessage = "OK!"
                oDataRet.IsOK = True
            Else
                SubMakeRetData(oDataRet, False, "未找到条形码为" & oDataRecv.BarCode1Array(0) & "的入库计划!", "", "", "", -1)
            End If
        Else
            SubMakeRetData(oDataRet, False, "条码不能为空!", "", "", "", -1)
            oDataRet.IsOK = False
        End If
    End Function

    ''' <summary>
    ''' Finds an outbound plan by the OutPreMainFlowNo scanned in BarCode1Array(0) and returns a
    ''' link to its record page with the plan's ID and code. Unlike HandleQryOutPreMain, it opens
    ''' the page without checking PreConfirmFlag.
    ''' </summary>
    Public Function HandleMakeScanPhotoOut(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        Dim objRs As Recordset, intOutPreMainID As Integer, strUID As String

        If oDataRecv.BarCode1Array.Length > 0 Then
            objRs = G_objService.DB_ExecSelectSQL("Select OutPreMainID,OutPreMainCode,PreConfirmFlag From WMSOutPreMain Where  OutPreMainFlowNo='" & Replace(oDataRecv.BarCode1Array(0), "'", "''") & "'", False)

            If Not objRs.EOF Then

                intOutPreMainID = G_objService.SB_MyVal(objRs.Fields("OutPreMainID").Value)
                strUID = oDataRecv.MakeGetAttPara("UID")
                '出库计划
                oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_OutPreMainRec.aspx?MainKey=" & intOutPreMainID & "&UID=" & strUID
                oDataRet.ReturnID = intOutPreMainID
                oDataRet.RetCode = G_objService.SB_MyTrim(objRs.Fields("OutPreMainCode").Value)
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
    ''' Finds an outbound plan by its scanned OutPreMainFlowNo like HandleMakeScanPhotoOut, but it
    ''' returns the link only when PreConfirmFlag, read through SB_MyVal, is above 0. Otherwise the
    ''' reply says the DO is not yet approved.
    ''' </summary>
    Private Function HandleQryOutPreMain(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        Dim objRs As Recordset, intOutPreMainID As Integer, strUID As String

        If oDataRecv.BarCode1Array.Length > 0 Then
            objRs = G_objService.DB_ExecSelectSQL("Select OutPreMainID,OutPreMainCode,PreConfirmFlag From WMSOutPreMain Where  OutPreMainFlowNo='" & Replace(oDataRecv.BarCode1Array(0), "'", "''") & "'", False)

            If Not objRs.EOF Then

                ' A PreConfirmFlag of 0 or below sends the request to the "该DO未审核！" reply.
                If G_objService.SB_MyVal(objRs.Fields("PreConfirmFlag").Value) > 0 Then
                    intOutPreMainID = G_objService.SB_MyVal(objRs.Fields("OutPreMainID").Value)
                    strUID = oDataRecv.MakeGetAttPara("UID")
                    '出库计划
                    oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_OutPreMainRec.aspx?MainKey=" & intOutPreMainID & "&UID=" & strUID
                    oDataRet.ReturnID = intOutPreMainID
                    oDataRet.RetCode = G_objService.SB_MyTrim(objRs.Fields("OutPreMainCode").Value)
                    oDataRet.ErrorMessage = "OK!"
                    oDataRet.IsOK = True
                    Return True
                Else
                    SubMakeRetData(oDataRet, False, "该DO未审核！", "", "", "", -1)
                End If

            Else
                SubMakeRetData(oDataRet, False, "未找到条形码为" & oDataRecv.BarCode1Array(0) & "的出库计划", "", "", "", -1)
            End If
        Else
            SubMakeRetData(oDataRet, False, "条码不能为空!", "", "", "", -1)
            oDataRet.IsOK = False
        End If
    End Function

    ''' <summary>
    ''' Turns an outbound plan, found by its scanned OutPreMainFlowNo, into an outbound record
    ''' through WMSOutPreMain.MakeToOutMain. On success it also sets PreConfirmType to 1 and answers
    ''' with a one-line HTML message. On failure it reports the error text of WMSOutPreMain.
    ''' </summary>
    Public Function HandleMakeToOutMain(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

        Dim intCurRow As Integer, intCurCol As Integer, intARow As Integer, intCount As Integer
        Dim strCaptions(10) As String, strWidths(10) As String, strTitle As String = ""
        Dim objRs As Recordset, strSQL As String
        Dim intOutPreMainID As Integer, oOutPre As WMSOutPreMain, strSQL1 As String
        For intCurRow = 0 To strCaptions.GetLength(0) - 1
            strCaptions(intCurRow) = ""
            strWidths(intCurRow) = ""
        Next


        If oDataRecv.BarCode1Array.Length > 0 Then
            objRs = G_objService.DB_ExecSelectSQL("Select OutPreMainID,OutPreMainCode From WMSOutPreMain Where  OutPreMainFlowNo='" & Replace(oDataRecv.BarCode1Array(0), "'", "''") & "'", False)

            If Not objRs.EOF Then
                intOutPreMainID = G_objService.SB_MyVal(objRs.Fields("OutPreMainID").Value)

                oOutPre = New WMSOutPreMain
                oOutPre.SetService(G_objService)
                If oOutPre.MakeToOutMain(intOutPreMainID) Then
                    '更新已经是其他人操作的
                    strSQL1 = "Update WMSOutPreMain Set PreConfirmType = 1 Where OutPreMainID=" & intOutPreMainID
                    ' This runs only after MakeToOutMain succeeds, so this code does not set
                    ' PreConfirmType when the conversion fails.
                    G_objService.DB_ExecUpdateSQL(strSQL1, False)
                    strCaptions(0) = "已成功出库完成！"
                    SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strTitle, strCaptions, strWidths), "", -1)
                    Return True
                Else
                    SubMakeRetData(oDataRet, False, oOutPre.ErrorMessage, "", "", "", -1)
                    oDataRet.IsOK = False
                End If
            Else
                SubMakeRetData(oDataRet, False, "未找到条形码为" & oDataRecv.BarCode1Array(0) & "的出库计划", "", "", "", -1)
            End If
        Else
            SubMakeRetData(oDataRet, False, "条码不能为空!", "", "", "", -1)
            oDataRet.IsOK = False
        End If
    End Function

    '通过托盘条码号搜索托盘信息
    Private Function HandleQryPalletByPltBC(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

        Dim objRs As Recordset, intPalletID As Integer, strUID As String

        If oDataRecv.BarCode1Array.Length > 0 Then
            ' Only the first 12 characters of the scan are matched against PalletBarCode: a
            ' 16-character scan is looked up by its first 12, and a scan of 8 characters is used
            ' whole, since Left returns shorter text unchanged.
            objRs = G_objService.DB_ExecSelectSQL("Select * From WMSPallet Where PalletBarCode='" & Replace(Left(oDataRecv.BarCode1Array(0), 12), "'", "''") & "'", False)

            If Not objRs.EOF Then
                intPalletID = G_objService.SB_MyVal(objRs.Fields("PalletID").Value)
                strUID = oDataRecv.MakeGetAttPara("UID")
                '打开托盘历史记录
                oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_PalletRec.aspx?MainKey=" & intPalletID & "&UID=" & strUID
                oDataRet.ReturnID = intPalletID
                ' RetCode returns the stored barcode, which differs from the scanned text when the
                ' scan was longer than 12 characters.
                oDataRet.RetCode = G_objService.SB_MyTrim(objRs.Fields("PalletBarCode").Value)
                oDataRet.ErrorMessage = "OK!"
                oDataRet.IsOK = True

            Else
                ' Both the failure message here and the one for an empty scan go out with IsOK
                ' False through SubMakeRetData.
                SubMakeRetData(oDataRet, False, "为找条形码为" & oDataRecv.BarCode1Array(0) & "的托盘信息", "", "", "", -1)
            End If
        Else
            SubMakeRetData(oDataRet, False, "托盘条码不能为空！", "", "", "", -1)
        End If
    End Function

    '通过货物型号搜托盘
    Private Function HandleQryPalletByPltStyleNo(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

        ' No database lookup is made here; the scanned style number is put into the link's StyleNo
        ' query for the pallet record page to use.
        If oDataRecv.BarCode1Array.Length > 0 Then

            Dim strUID As String
            strUID = oDataRecv.MakeGetAttPara("UID")
            oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_PalletRec.aspx?StyleNo=" & oDataRecv.BarCode1Array(0) & "&UID=" & strUID
            ' ReturnID -1 and an empty RetCode are returned because this search names no single
            ' record.
            oDataRet.ReturnID = -1
            oDataRet.RetCode = ""
            oDataRet.ErrorMessage = "OK!"
            oDataRet.IsOK = True
        Else
            SubMakeRetData(oDataRet, False, "货物型号不能为空！", "", "", "", -1)
        End If
    End Function

End Class
