' Swaps barcodes between two pallets during outbound inspection. The pallet already allocated to
' an outbound order (PalletID) takes the barcode just scanned, and the scanned pallet takes the
' allocated pallet's former barcode. HandleOPMakePalletExChange first validates its parameters,
' then runs a chain of checks that must all pass in order: the allocated pallet is not yet
' inspected, the scanned pallet is not already allocated to this order, ScanPltID matches the
' scanned barcode, the scanned pallet is not inspected on another order, and its remaining stock
' equals the quantity allocated from the allocated pallet. Only then are both pallets saved and
' logged, and each outcome is returned through SubMakeRetData.
Imports Fennoza.CalvoBex
Imports LanleTec
Imports SysPrtTemplet
Imports SysPrtTemplet.SysHandle
Partial Public Class WMSFunHandle
    Inherits CalvoBex.SysBaseCargo
    '对出库单配货托盘进行验货时，读取托盘原信息，并换托(PalletExChange)
    '##主要接口## 接收:托盘编码,PalletID,OutPreMainID,ScanPltID    返回:成功标识
    Public Function HandleOPMakePalletExChange(ByVal oDataRecv As SysHandleRecv, _
                            ByVal oDataRet As SysHandleSend) As Boolean
        ' These field name and value slots are handed to SubGetHTMLRet for the success reply. Only
        ' sFldVal(0) ever receives text, and the rest stay as the empty strings set by the loop
        ' below.
        Dim sFldName(10) As String
        Dim sFldVal(10) As String

        Dim oAdoRs As ADODB.Recordset
        Dim sBarCode As String, nP As Integer
        Dim sWhere As String = ""

        Dim nStockQty As Decimal
        Dim oPallet As WMSPallet
        Dim sText As String, sOP As String, sOldBarCode As String
        Dim nPalletID As Integer, nOutPreMainID As Integer, nScanPltID As Integer, _
            nOldOutPreMainID As Integer, nOldPalletID As Integer, nOldScanPltID As Integer
        Dim sInItemIDs As String
        For n = 0 To sFldVal.GetLength(0) - 1
            sFldName(n) = ""
            sFldVal(n) = ""
        Next

        ' The scanned barcode is BarCode1Array(0), and an empty array ends the call before any
        ' database access. Each numeric parameter below is rejected with its own message when its
        ' value is below 1.
        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
            Return False
        End If
        nPalletID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("PalletID"))
        If nPalletID < 1 Then
            SubMakeRetData(oDataRet, False, "PalletID不能为空!", "", "", "", -1)
            Return False
        End If
        nOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If nOutPreMainID < 1 Then
            SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!", "", "", "", -1)
            Return False
        End If
        nScanPltID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("ScanPltID"))
        If nScanPltID < 1 Then
            SubMakeRetData(oDataRet, False, "ScanPltID不能为空!", "", "", "", -1)
            Return False
        End If
        sInItemIDs = ""
        nOldPalletID = -1
        ' Resolves the scanned barcode to its pallet ID, doubling single quotes for the SQL
        ' literal. An unknown barcode is rejected.
        oAdoRs = G_objService.DB_ExecSelectSQL("Select PalletID From WMSPallet where  PalletBarCode='" & Replace(oDataRecv.BarCode1Array(0), "'", "''") & "' ", False)
        If oAdoRs.EOF Then
            SubMakeRetData(oDataRet, False, "未找到条码为" & oDataRecv.BarCode1Array(0) & "的托盘信息！", "", "", "", -1)
            Return False
        End If
        nOldPalletID = G_objService.SB_MyVal(oAdoRs.Fields("PalletID").Value)

        '判断要被换托的托盘是否已进行过验货
        sOP = ""
        ' Reads the detail lines of this order (PreItemType=0) that are allocated from the
        ' selected pallet. Only the first row's PreChkFlag is read, and a value above 0 means that
        ' pallet is already inspected, so its barcode must not change.
        sOP = "Select WMSOutPreItemDtl.PreChkFlag From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
        sOP = sOP & " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
        oAdoRs = G_objService.DB_ExecSelectSQL(sOP & " And PreItemType=0 " & " And WMSOutPreItem.OutPreMainID =" & nOutPreMainID & " And WMSPalletDtl.PalletID=" & nPalletID, False)
        If Not oAdoRs.EOF Then
            If G_objService.SB_MyVal(oAdoRs.Fields("PreChkFlag").Value) > 0 Then
                SubMakeRetData(oDataRet, False, "所选托盘已审核完成,不允许换托!", "", "", "", -1)
                Return False
            End If
        End If

        '判断扫描托盘是否已经对此出库单进行过配货
        sOP = "Select WMSOutPreItemDtl.OutPreItemDtlID From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
        sOP = sOP & " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
        ' Same join, but against the scanned pallet. If it already supplies any line of this
        ' order, the operator is told to go back and inspect it directly instead of swapping.
        oAdoRs = G_objService.DB_ExecSelectSQL(sOP & " And PreItemType=0 " & " And WMSOutPreItem.OutPreMainID =" & nOutPreMainID & " And WMSPalletDtl.PalletID=" & nOldPalletID, False)
        If Not oAdoRs.EOF Then
            SubMakeRetData(oDataRet, False, "此扫描托盘已配货物中存在,请返回扫描审核!", "", "", "", -1)
            Return False
        End If

        '换托条码是否和验货托盘条码一致
        If nScanPltID <> nOldPalletID Then
            ' The ScanPltID sent by the client must be the pallet the barcode resolved to. For
            ' example, a barcode that maps to pallet 57 is rejected when ScanPltID is 58.
            SubMakeRetData(oDataRet, False, "换托条码" & oDataRecv.BarCode1Array(0) & "与验货托盘条码不一致！", "", "", "", -1)
            Return False
        End If

        '获取被占用的托盘是否已经被完成验货
        nStockQty = 0D
        ' The scanned pallet may be allocated to other orders, but not where such a line is
        ' already inspected, meaning PreChkFlag>0 under a different OutPreMainID.
        sOP = "Select WMSOutPreItemDtl.OutPreItemDtlID From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
        sOP = sOP & " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
        oAdoRs = G_objService.DB_ExecSelectSQL(sOP & " And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag>0 And WMSOutPreItem.OutPreMainID <>" & nOutPreMainID & " And WMSPalletDtl.PalletID=" & nOldPalletID, False)
        If Not oAdoRs.EOF Then
            SubMakeRetData(oDataRet, False, "此扫描托盘已被占用且已审核完成，无法操作!", "", "", "", -1)
            Return False
        End If

        '获取托盘剩余库存的货物明细
        sOP = "Select WMSInMain.WareHouseNo,InItemCargoNo,InItemCargoName,InItemCodeNo,InItemStyleNo,InItemMatch1No,InItemMatch2No,InItemMatch3No,InItemMatch4No,InItemMatch5No,InItemMatch6No,InItemMatch7No,SUM(PalletInCount-WMSPalletDtl.OutPcsQty) As StockQty "
        ' Remaining stock is PalletInCount minus OutPcsQty, summed per attribute set: warehouse,
        ' cargo number and name, code, style and seven match fields. Only the first group returned
        ' is used below.
        sOP = sOP & vbCrLf & "From WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain Where WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID And WMSPallet.PalletID='" & nScanPltID & "'"
        sOP = sOP & vbCrLf & "Group By  WMSInMain.WareHouseNo,InItemCargoNo,InItemCargoName,InItemCodeNo,InItemStyleNo,InItemMatch1No,InItemMatch2No,InItemMatch3No,InItemMatch4No,InItemMatch5No,InItemMatch6No,InItemMatch7No"
        oAdoRs = G_objService.DB_ExecSelectSQL(sOP, False)
        If Not oAdoRs.EOF Then
            nStockQty = G_objService.SB_MyVal(oAdoRs.Fields("StockQty").Value)

            ' sInItemIDs gathers extra WHERE conditions so the allocation sum counts only lines of
            ' this order whose inbound item has exactly the scanned stock's attributes. Each value
            ' is prefixed with "" so a null becomes an empty string, and its quotes are doubled.
            sInItemIDs = sInItemIDs & vbCrLf & " And WMSOutPreItem.OutPreMainID=" & nOutPreMainID

            sInItemIDs = sInItemIDs & vbCrLf & " And WMSInMain.WareHouseNo='" & Replace("" & oAdoRs.Fields("WareHouseNo").Value, "'", "''") & "'"
            sInItemIDs = sInItemIDs & vbCrLf & " And WMSInItem.InItemCargoNo='" & Replace("" & oAdoRs.Fields("InItemCargoNo").Value, "'", "''") & "'"
            sInItemIDs = sInItemIDs & vbCrLf & " And WMSInItem.InItemCargoName='" & Replace("" & oAdoRs.Fields("InItemCargoName").Value, "'", "''") & "'"
            sInItemIDs = sInItemIDs & vbCrLf & " And WMSInItem.InItemCodeNo='" & Replace("" & oAdoRs.Fields("InItemCodeNo").Value, "'", "''") & "'"
            sInItemIDs = sInItemIDs & vbCrLf & " And WMSInItem.InItemStyleNo='" & Replace("" & oAdoRs.Fields("InItemStyleNo").Value, "'", "''") & "'"
            sInItemIDs = sInItemIDs & vbCrLf & " And WMSInItem.InItemMatch1No='" & Replace("" & oAdoRs.Fields("InItemMatch1No").Value, "'", "''") & "'"
            sInItemIDs = sInItemIDs & vbCrLf & " And WMSInItem.InItemMatch2No='" & Replace("" & oAdoRs.Fields("InItemMatch2No").Value, "'", "''") & "'"
            sInItemIDs = sInItemIDs & vbCrLf & " And WMSInItem.InItemMatch3No='" & Replace("" & oAdoRs.Fields("InItemMatch3No").Value, "'", "''") & "'"
            sInItemIDs = sInItemIDs & vbCrLf & " And WMSInItem.InItemMatch4No='" & Replace("" & oAdoRs.Fields("InItemMatch4No").Value, "'", "''") & "'"
            sInItemIDs = sInItemIDs & vbCrLf & " And WMSInItem.InItemMatch5No='" & Replace("" & oAdoRs.Fields("InItemMatch5No").Value, "'", "''") & "'"
            sInItemIDs = sInItemIDs & vbCrLf & " And WMSInItem.InItemMatch6No='" & Replace("" & oAdoRs.Fields("InItemMatch6No").Value, "'", "''") & "'"
            sInItemIDs = sInItemIDs & vbCrLf & " And WMSInItem.InItemMatch7No='" & Replace("" & oAdoRs.Fields("InItemMatch7No").Value, "'", "''") & "'"

            ' Sums the quantity allocated from the selected pallet. ISNULL turns a sum over no
            ' matching rows into 0, so one row is returned. The *= joins to the material and
            ' person tables are outer joins and remove no rows.
            sOP = "SELECT ISNULL(SUM(PreItemDtlQty),0) As PreItemDtlQty FROM WMSOUTPREITEMDTL,WMSPALLET,MTMATERIAL AS INCGOITEM,WMSINITEM,WMSPALLETDTL,MTOBJECT AS PRECHKPSN,WMSOutPreItem,WMSInMain WHERE  WMSINITEM.INITEMCARGONO *= INCGOITEM.MATERIALNO AND WMSOUTPREITEMDTL.PRECHKPERSONNO *= PRECHKPSN.OBJECTNO AND WMSOUTPREITEMDTL.PREPALLETDTLID=WMSPALLETDTL.PALLETDTLID AND WMSPALLETDTL.PALLETID=WMSPALLET.PALLETID AND WMSOUTPREITEMDTL.INITEMID=WMSINITEM.INITEMID And WMSInItem.InMainID=WMSInMain.InMainID AND WMSOUTPREITEMDTL.PREITEMTYPE=0 " & _
                  " And WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID  "
            sOP = sOP & vbCrLf & sInItemIDs & " And WMSPALLET.PalletID=" & nPalletID
            oAdoRs = G_objService.DB_ExecSelectSQL(sOP, False)
            If Not oAdoRs.EOF Then
                ' Both pallets must carry the same quantity for the allocation to stay valid after
                ' the swap. Stock 40 against allocated 40 passes, while stock 40 against allocated
                ' 30 stops the swap.
                If Not nStockQty = G_objService.SB_MyVal(oAdoRs.Fields("PreItemDtlQty").Value) Then
                    SubMakeRetData(oDataRet, False, "托盘" & oDataRecv.BarCode1Array(0) & "剩余库存数和所选托盘已配数量不一致，不允许换托!", "", "", "", -1)
                    Return False
                End If
            Else
                SubMakeRetData(oDataRet, False, "获取已配托盘剩余库存错误!", "", "", "", -1)
                Return False
            End If

        Else
            SubMakeRetData(oDataRet, False, "获取托盘" & oDataRecv.BarCode1Array(0) & "剩余库存错误!", "", "", "", -1)
            Return False
        End If

        sOldBarCode = ""
        sText = ""
        ' A single WMSPallet object is reused: it is loaded with the selected pallet and saved,
        ' then reloaded with the scanned pallet.
        oPallet = New WMSPallet
        oPallet.SetService(G_objService)
        If oPallet.LoadFromDB(nPalletID) Then
            ' The log text is built before the barcode changes so it records the old value, and
            ' sOldBarCode keeps that value for the second pallet.
            sText = "出库换托：PalletID=" & nPalletID & " |原托盘码=" & oPallet.PalletBarCode & " |新托盘码=" & UCase(oDataRecv.BarCode1Array(0)) & " |操作时间=" & Now & " |操作人=" & oDataRecv.UID
            sOldBarCode = oPallet.PalletBarCode
            ' Example: the selected pallet has barcode A01 and the scanned barcode is b02. The
            ' selected pallet becomes B02 (uppercased), and the scanned pallet then becomes A01.
            oPallet.PalletBarCode = UCase(oDataRecv.BarCode1Array(0))
            If oPallet.SaveToDB(-1) Then
                G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, sText, -1, -1, -1, nOutPreMainID, -1, nPalletID, -1, -1, -1, -1, -1, "", "", oDataRecv.UID)
                ' Runs only after the first save succeeded and its log entry was written.
                If oPallet.LoadFromDB(nScanPltID) Then
                    sText = "出库换托：PalletID=" & nScanPltID & " |原托盘码=" & oPallet.PalletBarCode & " |新托盘码=" & sOldBarCode & " |操作时间=" & Now & " |操作人=" & oDataRecv.UID
                    oPallet.PalletBarCode = sOldBarCode
                    If oPallet.SaveToDB(-1) Then
                        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, sText, -1, -1, -1, nOutPreMainID, -1, nScanPltID, -1, -1, -1, -1, -1, "", "", oDataRecv.UID)
                        ' The success message goes into the first HTML field, and sWhere is still
                        ' empty at this point.
                        sFldVal(0) = sFldVal(0) & UCase(oDataRecv.BarCode1Array(0)) & "和" & sOldBarCode & "换托成功！<BR>"
                        SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(sWhere, sFldName, sFldVal), "", -1)
                        Return True
                    End If
                End If
            End If
        End If
        ' Reached when any load or save above returns False. The message does not say which step
        ' failed.
        SubMakeRetData(oDataRet, False, "托盘" & UCase(oDataRecv.BarCode1Array(0)) & "换托失败!", "", "", "", -1)
        Return False
    End Function
End Class
