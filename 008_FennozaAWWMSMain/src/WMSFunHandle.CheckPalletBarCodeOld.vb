' Confirms an outbound pick for one scanned pallet against an outbound order. It compares the
' scanned count with the allocated quantity and marks the matching allocation details as
' inspected, setting PreChkFlag 1 and recording the date, operator and quantity. When the scanned
' pallet is not allocated to the order but holds exactly one kind of goods, it looks for an
' allocated, uninspected pallet at the same location with the same cargo attributes and an equal
' quantity. The two pallets then exchange barcodes, each change is logged, and the candidate's
' details are marked inspected. Every return first fills oDataRet through SubMakeRetData, and the
' Boolean result matches the success flag passed there.
Partial Public Class WMSFunHandle
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' 外借托盘出库验货
    ''' </summary>
    Public Function HandleOPCheckPalletBarCodeOld(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean

        ' Eleven-slot message arrays handed to SubGetHTMLRet on success; only index 0 is ever
        ' filled, and the loop below starts every slot as an empty string instead of Nothing.
        Dim mStrGuide(0 To 10) As String
        Dim mStrGuideVal(0 To 10) As String
        Dim ii As Integer, mOutPreMainID As Integer, mStrTemp As String, mPalletID As Integer
        Dim oRecTmp As ADODB.Recordset, mDecOutQty As Decimal

        ' Remaining stock of the scanned pallet on the swap path; the candidate pallet's allocated
        ' total must equal it exactly.
        Dim mInPalletInCount As Decimal
        ' Holds the PalletID of the allocated candidate pallet whose place the scanned pallet
        ' takes in a swap.
        Dim mInPalletLoc As Integer
        Dim oWMSOutPreItemDtl As WMSOutPreItemDtl, mBolRet As Boolean

        For ii = 0 To mStrGuideVal.GetLength(0) - 1
            mStrGuide(ii) = ""
            mStrGuideVal(ii) = ""
        Next

        ' Only element 0 of BarCode1Array is used below; an empty array is refused before any
        ' database access.
        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
            Return False
        End If

        ' The scanned count must be positive; later it must equal the allocated quantity exactly,
        ' so 30 scanned against 30 allocated passes and 29 fails.
        mDecOutQty = G_objService.SB_MyVal(oDataRecv.ScanCount)

        If mDecOutQty <= 0 Then
            SubMakeRetData(oDataRet, False, "配货数量不能为空!", "", "", "", -1)
            Return False
        End If

        ' The order ID comes from a named request attribute, not a barcode; values below 1 are
        ' refused here, and mOutPreMainID is not changed afterwards.
        mOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))

        If mOutPreMainID < 1 Then
            SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!", "", "", "", -1)
            Return False
        End If

        mStrTemp = ""

        ' Looks the pallet up by exact barcode, doubling single quotes so the scanned text stays
        ' one SQL literal; only the first returned row's PalletID is used.
        oRecTmp = G_objService.DB_ExecSelectSQL("Select * From WMSPallet where  PalletBarCode='" & Replace(oDataRecv.BarCode1Array(0), "'", "''") & "' ", False)

        If oRecTmp.EOF = True Then
            SubMakeRetData(oDataRet, False, "未找到条码为" & oDataRecv.BarCode1Array(0) & "的托盘信息！", "", "", "", -1)
            Return False
        End If
        mPalletID = G_objService.SB_MyVal(oRecTmp.Fields("PalletID").Value)

        ' Barcode stored as PreContainerCode on the inspected details: the scanned pallet's own
        ' code when its whole remaining stock leaves, otherwise the new pallet code from
        ' BarCode2Array.
        Dim mLastPallet As String = ""

        oWMSOutPreItemDtl = New WMSOutPreItemDtl
        oWMSOutPreItemDtl.SetService(G_objService)

        ' AllocQty totals the uninspected type-0 allocation quantities of this order on this
        ' pallet. The subquery PalletInCount is the pallet's remaining stock (in minus out),
        ' counted only over the detail rows those allocations point at. As an aggregate without
        ' GROUP BY, the query yields one row even when nothing matches, with AllocQty 0.
        mStrTemp = "Select ISNULL(SUM(PreItemDtlQty),0) AS AllocQty,(Select ISNULL(SUM(PD.PalletInCount),0)-ISNULL(SUM(PD.OutPcsQty),0) From WMSPalletDtl PD Where PD.PalletID=" & mPalletID & " And PD.PalletDtlID In (Select D.PrePalletDtlID From WMSOutPreItemDtl D,WMSOutPreItem I Where D.OutPreItemID=I.OutPreItemID And D.PreItemType=0 And D.PreChkFlag=0 And I.OutPreMainID=" & mOutPreMainID & ")) As PalletInCount From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
        mStrTemp &= " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
        mStrTemp &= " And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag=0 And WMSOutPreItem.OutPreMainID =" & mOutPreMainID & " and WMSPalletDtl.PalletID=" & mPalletID

        oRecTmp = G_objService.DB_ExecSelectSQL(mStrTemp, False)

        If oRecTmp.EOF = False Then

            ' A positive AllocQty means the pallet is allocated to this order and still
            ' uninspected, which is the plain inspection path. Zero moves on to the
            ' already-inspected check and the swap path below.
            If G_objService.SB_MyVal(oRecTmp.Fields("AllocQty").Value) > 0 Then
                ' Checked before anything is written: allocated 30 with 25 scanned is refused and
                ' leaves every row untouched.
                If G_objService.SB_MyVal(oRecTmp.Fields("AllocQty").Value) <> mDecOutQty Then
                    SubMakeRetData(oDataRet, False, "验货PCS不等于配货PCS!", "", "", "", -1)
                    Return False
                End If

                ' Whole pallet or split pallet: AllocQty 40 with remaining stock 40 means the
                ' goods leave on the scanned pallet itself. AllocQty 30 with stock 50 leaves part
                ' behind, so a new pallet code must come in BarCode2Array; without it nothing is
                ' updated.
                If G_objService.SB_MyVal(oRecTmp.Fields("AllocQty").Value) = G_objService.SB_MyVal(oRecTmp.Fields("PalletInCount").Value) Then
                    mLastPallet = oDataRecv.BarCode1Array(0)
                Else
                    If oDataRecv.BarCode2Array.Length > 0 Then
                        mLastPallet = oDataRecv.BarCode2Array(0)
                    Else
                        SubMakeRetData(oDataRet, False, "零拖请扫新托盘码!", "", "", "", -1)
                        Return False
                    End If
                End If

                ' Re-reads the same uninspected detail rows that AllocQty summed, so all of them
                ' are confirmed together.
                mStrTemp = "Select OutPreItemDtlID From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
                mStrTemp &= " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
                mStrTemp &= " And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag=0 And WMSOutPreItem.OutPreMainID =" & mOutPreMainID & " and WMSPalletDtl.PalletID=" & mPalletID
                oRecTmp = G_objService.DB_ExecSelectSQL(mStrTemp, False)

                Do While oRecTmp.EOF = False
                    ' A detail that does not load is passed over and the loop goes on. Each loaded
                    ' one is saved as inspected, and a separate direct UPDATE then writes the
                    ' container barcode onto it.
                    mBolRet = oWMSOutPreItemDtl.LoadFromDB(oRecTmp.Fields("OutPreItemDtlID").Value)
                    If mBolRet = True Then
                        oWMSOutPreItemDtl.PreChkFlag = 1
                        oWMSOutPreItemDtl.PreChkDate = Now
                        oWMSOutPreItemDtl.PreChkPersonNo = oDataRecv.UID
                        ' The inspected quantity is the allocated quantity; this is the same
                        ' figure that was checked against the scanned count above.
                        oWMSOutPreItemDtl.PreChkQty = oWMSOutPreItemDtl.PreItemDtlQty
                        oWMSOutPreItemDtl.SaveToDB()

                        '更新托盘
                        G_objService.DB_ExecUpdateSQL(" Update  WMSOutPreItemDtl  Set PreContainerCode='" & Replace(mLastPallet, "'", "''") & "' WHERE WMSOutPreItemDtl.OutPreItemDtlID=" & oWMSOutPreItemDtl.OutPreItemDtlID, False)

                    End If

                    oRecTmp.MoveNext()
                Loop

                ' The plain path puts its message into mStrGuide, while the swap path writes into
                ' mStrGuideVal; the barcode is shown upper-cased.
                mStrGuide(0) &= "托盘" & UCase(oDataRecv.BarCode1Array(0)) & "审核成功！"

                SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet("", mStrGuide, mStrGuideVal), "", -1)
                Return True
            End If

            ' AllocQty was 0, so this checks whether the pallet is tied to the order at all, now
            ' including inspected details, since there is no PreChkFlag condition.
            mStrTemp = "Select WMSOutPreItemDtl.PreChkFlag From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
            mStrTemp &= " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
            mStrTemp &= " And PreItemType=0  And WMSOutPreItem.OutPreMainID =" & mOutPreMainID & " And WMSPalletDtl.PalletID=" & mPalletID
            oRecTmp = G_objService.DB_ExecSelectSQL(mStrTemp, False)

            '输入托盘为配货物的。
            If oRecTmp.EOF = False Then
                ' Only the first returned row's flag is examined. If it is 0, the swap path is
                ' skipped and the method ends at the plain OK reply without writing anything.
                If G_objService.SB_MyVal(oRecTmp.Fields("PreChkFlag").Value) > 0 Then
                    SubMakeRetData(oDataRet, False, "此托盘已审核完成!", "", "", "", -1)
                    Return False
                End If
            Else
                '------------------------------------------------
                '输入托盘为非配货物的处理。
                '1、判断托盘是否已作为审核完成被占用。非配货已审核的托盘不允许换托。
                '2、允许用新托盘码与旧托盘码互换
                '------------------------------------------------
                mStrTemp = "Select WMSOutPreItemDtl.OutPreItemDtlID From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
                ' Any inspected type-0 detail of a different order on this pallet blocks the swap;
                ' a single such row is enough.
                mStrTemp &= " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
                mStrTemp &= " And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag>0 And WMSOutPreItem.OutPreMainID <>" & mOutPreMainID & " And WMSPalletDtl.PalletID=" & mPalletID
                oRecTmp = G_objService.DB_ExecSelectSQL(mStrTemp, False)

                If oRecTmp.EOF = False Then
                    SubMakeRetData(oDataRet, False, "此托盘已被占用且已审核完成!", "", "", "", -1)
                    Return False
                End If

                '根据库存数据按托盘组出库

                Dim mSearchOption As String

                mSearchOption = ""

                ' mOutPreMainID is already known to be at least 1, so in practice this test turns
                ' on the PalletID read from the pallet row.
                If mPalletID > 0 And mOutPreMainID > 0 Then
                    ' Groups the pallet's remaining stock by customer, inbound order code,
                    ' warehouse, location and cargo attributes, with StockQty as in minus out per
                    ' group. Only detail rows with stock left are included, so emptied details do
                    ' not make a pallet count as mixed.
                    mStrTemp = "Select WMSInMain.CustomerCode,WMSInMain.InMainCode,WMSInMain.WareHouseNo,WMSPallet.LocationNo,InItemCargoNo,InItemCargoName,InItemCodeNo,InItemStyleNo,InItemMatch1No,InItemMatch2No,InItemMatch3No,InItemMatch4No,InItemMatch5No,InItemMatch6No,InItemMatch7No,SUM(PalletInCount-WMSPalletDtl.OutPcsQty) As StockQty "
                    mStrTemp = mStrTemp & vbCrLf & "From WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain Where WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID And (PalletInCount-WMSPalletDtl.OutPcsQty)>0 And WMSPallet.PalletID='" & mPalletID & "'"
                    mStrTemp = mStrTemp & vbCrLf & "Group By  WMSInMain.CustomerCode,WMSInMain.InMainCode,WMSInMain.WareHouseNo,WMSPallet.LocationNo,InItemCargoNo,InItemCargoName,InItemCodeNo,InItemStyleNo,InItemMatch1No,InItemMatch2No,InItemMatch3No,InItemMatch4No,InItemMatch5No,InItemMatch6No,InItemMatch7No"

                    oRecTmp = G_objService.DB_ExecSelectSQL(mStrTemp, False)

                    If oRecTmp.EOF = False Then
                        ' Exactly one group means one kind of goods; two or more is mixed storage
                        ' and is refused. A cursor that reports RecordCount as -1 also ends at the
                        ' mixed-storage error.
                        If oRecTmp.RecordCount = 1 Then

                            ' For example, a pallet holding 24 pieces of one item gives
                            ' mInPalletInCount 24.
                            mInPalletInCount = G_objService.SB_MyVal(oRecTmp.Fields("StockQty").Value)

                            ' The filter repeats the group's values except InMainCode, so a
                            ' candidate may come from another inbound order with the same
                            ' customer, warehouse, location and cargo attributes. Each value is
                            ' quote-escaped as a string literal.
                            mSearchOption &= vbCrLf & " And WMSOutPreItem.OutPreMainID=" & mOutPreMainID
                            mSearchOption &= vbCrLf & " And WMSInMain.CustomerCode='" & Replace(oRecTmp.Fields("CustomerCode").Value & "", "'", "''") & "'"
                            mSearchOption &= vbCrLf & " And WMSInMain.WareHouseNo='" & Replace(oRecTmp.Fields("WareHouseNo").Value & "", "'", "''") & "'"
                            mSearchOption &= vbCrLf & " And WMSPallet.LocationNo='" & Replace(oRecTmp.Fields("LocationNo").Value & "", "'", "''") & "'"
                            mSearchOption &= vbCrLf & " And WMSInItem.InItemCargoNo='" & Replace(oRecTmp.Fields("InItemCargoNo").Value & "", "'", "''") & "'"
                            mSearchOption &= vbCrLf & " And WMSInItem.InItemCargoName='" & Replace(oRecTmp.Fields("InItemCargoName").Value & "", "'", "''") & "'"
                            mSearchOption &= vbCrLf & " And WMSInItem.InItemCodeNo='" & Replace(oRecTmp.Fields("InItemCodeNo").Value & "", "'", "''") & "'"
                            mSearchOption &= vbCrLf & " And WMSInItem.InItemStyleNo='" & Replace(oRecTmp.Fields("InItemStyleNo").Value & "", "'", "''") & "'"
                            mSearchOption &= vbCrLf & " And WMSInItem.InItemMatch1No='" & Replace(oRecTmp.Fields("InItemMatch1No").Value & "", "'", "''") & "'"
                            mSearchOption &= vbCrLf & " And WMSInItem.InItemMatch2No='" & Replace(oRecTmp.Fields("InItemMatch2No").Value & "", "'", "''") & "'"
                            mSearchOption &= vbCrLf & " And WMSInItem.InItemMatch3No='" & Replace(oRecTmp.Fields("InItemMatch3No").Value & "", "'", "''") & "'"
                            mSearchOption &= vbCrLf & " And WMSInItem.InItemMatch4No='" & Replace(oRecTmp.Fields("InItemMatch4No").Value & "", "'", "''") & "'"
                            mSearchOption &= vbCrLf & " And WMSInItem.InItemMatch5No='" & Replace(oRecTmp.Fields("InItemMatch5No").Value & "", "'", "''") & "'"
                            mSearchOption &= vbCrLf & " And WMSInItem.InItemMatch6No='" & Replace(oRecTmp.Fields("InItemMatch6No").Value & "", "'", "''") & "'"
                            mSearchOption &= vbCrLf & " And WMSInItem.InItemMatch7No='" & Replace(oRecTmp.Fields("InItemMatch7No").Value & "", "'", "''") & "'"

                            ' Finds uninspected type-0 allocation details of this order on pallets
                            ' that match every filter value, including the same LocationNo. The
                            ' scanned pallet cannot match, because the check above found no type-0
                            ' detail of this order on it.
                            mStrTemp = "SELECT WMSPALLETDTL.PALLETID FROM WMSOUTPREITEMDTL,WMSPALLET,MTMATERIAL AS INCGOITEM,WMSINITEM,WMSPALLETDTL,MTOBJECT AS PRECHKPSN,WMSOUTPREITEM,WMSINMAIN"
                            ' The *= joins are SQL Server's legacy left outer joins to the
                            ' material and person tables, so a detail missing either row is still
                            ' returned.
                            mStrTemp = mStrTemp & vbCrLf & "WHERE  WMSINITEM.INITEMCARGONO *= INCGOITEM.MATERIALNO AND WMSOUTPREITEMDTL.PRECHKPERSONNO *= PRECHKPSN.OBJECTNO AND WMSOUTPREITEMDTL.PREPALLETDTLID=WMSPALLETDTL.PALLETDTLID "
                            mStrTemp = mStrTemp & vbCrLf & "AND WMSPALLETDTL.PALLETID=WMSPALLET.PALLETID AND WMSOUTPREITEMDTL.INITEMID=WMSINITEM.INITEMID  AND WMSOUTPREITEM.OUTPREITEMID=WMSOUTPREITEMDTL.OUTPREITEMID AND WMSINITEM.INMAINID=WMSINMAIN.INMAINID AND WMSOUTPREITEMDTL.PREITEMTYPE=0 And WMSOutPreItemDtl.PreChkFlag=0"
                            mStrTemp = mStrTemp & vbCrLf & mSearchOption

                            oRecTmp = G_objService.DB_ExecSelectSQL(mStrTemp, False)

                            '库存数量和货物匹配条件都符合的配货托盘
                            If oRecTmp.EOF = False Then
                                ' Only the first matching pallet becomes the candidate; the query
                                ' has no ORDER BY, so with several matches the database's row
                                ' order decides.
                                mInPalletLoc = G_objService.SB_MyVal(oRecTmp.Fields("PalletID").Value)
                                '获取配货的数量
                                mStrTemp = "SELECT ISNULL(SUM(PreItemDtlQty),0) As PreItemDtlQty FROM WMSOUTPREITEMDTL,WMSPALLET,MTMATERIAL AS INCGOITEM,WMSINITEM,WMSPALLETDTL,MTOBJECT AS PRECHKPSN,WMSOutPreItem,WMSInMain WHERE  WMSINITEM.INITEMCARGONO *= INCGOITEM.MATERIALNO AND WMSOUTPREITEMDTL.PRECHKPERSONNO *= PRECHKPSN.OBJECTNO AND WMSOUTPREITEMDTL.PREPALLETDTLID=WMSPALLETDTL.PALLETDTLID AND WMSPALLETDTL.PALLETID=WMSPALLET.PALLETID AND WMSOUTPREITEMDTL.INITEMID=WMSINITEM.INITEMID And WMSInItem.InMainID=WMSInMain.InMainID AND WMSOUTPREITEMDTL.PREITEMTYPE=0  And WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID  "
                                ' Sums the candidate's allocated quantity under the same filter,
                                ' but without a PreChkFlag condition, so already inspected details
                                ' on that pallet count as well.
                                mStrTemp = mStrTemp & vbCrLf & mSearchOption & " And WMSPALLET.PalletID=" & mInPalletLoc

                                oRecTmp = G_objService.DB_ExecSelectSQL(mStrTemp, False)

                                If oRecTmp.EOF = False Then

                                    '配货数据不存在
                                    If mInPalletInCount <> G_objService.SB_MyVal(oRecTmp.Fields("PreItemDtlQty").Value) Then
                                        ' The candidate's allocation must equal the scanned
                                        ' pallet's whole stock: 24 allocated against 24 in stock
                                        ' passes, 20 against 24 is refused.
                                        SubMakeRetData(oDataRet, False, "已配货物中未找到符合库存条件的换托托盘！PalletID=" & mPalletID, "", "", "", -1)
                                        Return False
                                    End If

                                    Dim mOutLog As String, mBarCodeStr As String
                                    Dim mWMSPallet As WMSPallet
                                    Dim mWMSPalletCheckCode As WMSPallet

                                    mBarCodeStr = ""
                                    mOutLog = ""

                                    mWMSPallet = New WMSPallet
                                    mWMSPallet.SetService(G_objService)

                                    mWMSPalletCheckCode = New WMSPallet
                                    mWMSPalletCheckCode.SetService(G_objService)

                                    ' Same AllocQty query as at the start, now run for the
                                    ' candidate pallet; its PalletInCount column is not read on
                                    ' this path.
                                    mStrTemp = "Select ISNULL(SUM(PreItemDtlQty),0) AS AllocQty,ISNULL(SUM(PalletInCount),0)-ISNULL(SUM(OutPcsQty),0) As PalletInCount From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
                                    mStrTemp &= " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
                                    mStrTemp &= " And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag=0 And WMSOutPreItem.OutPreMainID =" & mOutPreMainID & " and WMSPalletDtl.PalletID=" & mInPalletLoc

                                    oRecTmp = G_objService.DB_ExecSelectSQL(mStrTemp, False)

                                    If oRecTmp.EOF = False Then
                                        ' Here the scanned count is compared with the candidate's
                                        ' uninspected allocation, for example 24 against 24.
                                        If G_objService.SB_MyVal(oRecTmp.Fields("AllocQty").Value) <> mDecOutQty Then
                                            SubMakeRetData(oDataRet, False, "验货PCS不等于配货PCS!", "", "", "", -1)
                                            Return False
                                        End If

                                        '原托盘
                                        If mWMSPallet.LoadFromDB(mInPalletLoc) Then
                                            ' The log text is built before the barcode changes, so
                                            ' it records the candidate's old code; mBarCodeStr
                                            ' keeps that code for the second half and for the
                                            ' restore below.
                                            mOutLog = "出库换托：PalletID=" & mInPalletLoc & " |原托盘码=" & mWMSPallet.PalletBarCode & " |新托盘码=" & UCase(oDataRecv.BarCode1Array(0)) & " |操作时间=" & Now() & " |操作人=" & oDataRecv.UID

                                            mBarCodeStr = mWMSPallet.PalletBarCode
                                            mWMSPallet.PalletBarCode = UCase(oDataRecv.BarCode1Array(0))
                                            ' From this save until the save of the scanned pallet,
                                            ' both pallet rows carry the scanned barcode.
                                            mBolRet = mWMSPallet.SaveToDB(-1)

                                            If mBolRet = True Then
                                                ' Logged against the candidate PalletID, and only
                                                ' once its new barcode is saved.
                                                modSysLog.G_MakeLogWMS(G_objService, modSysLog.SysLogType.Log_WMS_Pallet, mOutLog, -1, -1, -1, mOutPreMainID, -1, mInPalletLoc,
                                                                               -1, -1, -1, -1, -1, "", "", oDataRecv.UID)

                                                ' Second half: the scanned pallet takes the
                                                ' candidate's old barcode, completing the exchange.
                                                ' mOutLog is overwritten here and written out only
                                                ' after the details are marked.
                                                If mWMSPalletCheckCode.LoadFromDB(mPalletID) Then
                                                    mOutLog = "出库换托：PalletID=" & mPalletID & " |原托盘码=" & mWMSPalletCheckCode.PalletBarCode & " |新托盘码=" & mBarCodeStr & " |操作时间=" & Now() & " |操作人=" & oDataRecv.UID

                                                    mWMSPalletCheckCode.PalletBarCode = mBarCodeStr
                                                    mBolRet = mWMSPalletCheckCode.SaveToDB(-1)

                                                    If mBolRet = True Then

                                                        ' With both barcodes exchanged, the candidate's
                                                        ' uninspected details in this order are marked
                                                        ' inspected as in the plain path, but
                                                        ' PreContainerCode is not set here.
                                                        mStrTemp = "Select OutPreItemDtlID From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
                                                        mStrTemp &= " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
                                                        mStrTemp &= " And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag=0 And WMSOutPreItem.OutPreMainID =" & mOutPreMainID & " and WMSPalletDtl.PalletID=" & mInPalletLoc

                                                        oRecTmp = G_objService.DB_ExecSelectSQL(mStrTemp, False)

                                                        Do While oRecTmp.EOF = False
                                                            mBolRet = oWMSOutPreItemDtl.LoadFromDB(oRecTmp.Fields("OutPreItemDtlID").Value)
                                                            If mBolRet = True Then
                                                                oWMSOutPreItemDtl.PreChkFlag = 1
                                                                oWMSOutPreItemDtl.PreChkDate = Now
                                                                oWMSOutPreItemDtl.PreChkPersonNo = oDataRecv.UID
                                                                oWMSOutPreItemDtl.PreChkQty = oWMSOutPreItemDtl.PreItemDtlQty
                                                                oWMSOutPreItemDtl.SaveToDB()
                                                            End If

                                                            oRecTmp.MoveNext()
                                                        Loop

                                                        ' This entry records the scanned pallet's change
                                                        ' against mPalletID; the candidate's change was
                                                        ' logged right after its own save.
                                                        modSysLog.G_MakeLogWMS(G_objService, modSysLog.SysLogType.Log_WMS_Pallet, mOutLog, -1, -1, -1, mOutPreMainID, -1, mPalletID,
                                                                               -1, -1, -1, -1, -1, "", "", oDataRecv.UID)

                                                        ' The message names both codes: the scanned one
                                                        ' upper-cased, and the code it was exchanged with.
                                                        mStrGuideVal(0) = mStrGuideVal(0) & UCase(oDataRecv.BarCode1Array(0)) & "和" & mBarCodeStr & "换托成功！<BR>"

                                                        SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet("", mStrGuide, mStrGuideVal), "", -1)
                                                        Return True
                                                    End If

                                                End If
                                                ' The candidate gets its original barcode back when the second half does not complete.
                                                mWMSPallet.PalletBarCode = mBarCodeStr
                                                mWMSPallet.SaveToDB(-1)
                                            End If
                                        End If
                                    End If
                                    ' Reached whenever the block above did not return success: the
                                    ' candidate allocation row is missing, the candidate does not
                                    ' load or save, or the second half fails after the restore.
                                    SubMakeRetData(oDataRet, False, "换托失败！PalletID=" & mPalletID, "", "", "", -1)
                                    Return False

                                Else
                                    SubMakeRetData(oDataRet, False, "获取已配托盘剩余库存错误！PalletID=" & mPalletID, "", "", "", -1)
                                    Return False
                                End If
                            Else
                                SubMakeRetData(oDataRet, False, "已配货物中未找到符合匹配条件的换托托盘！PalletID=" & mPalletID, "", "", "", -1)
                                Return False
                            End If

                        Else
                            ' Mixed storage, meaning two or more stock groups, cannot be matched
                            ' to a single candidate, so the swap is refused.
                            SubMakeRetData(oDataRet, False, "此托盘为混储不允许换托！PalletID=" & mPalletID, "", "", "", -1)
                            Return False
                        End If

                    Else
                        SubMakeRetData(oDataRet, False, "此托盘无库存数据！PalletID=" & mPalletID, "", "", "", -1)
                        Return False
                    End If

                Else
                    SubMakeRetData(oDataRet, False, "PalletID错误!", "", "", "", -1)
                    Return False
                End If

            End If
        Else
            '2019/05/19 U8配货过账时，托盘不在PDA中，此时可以换托。
        End If


        ' Also the reply when the check above found the first detail still uninspected although
        ' AllocQty was not positive; nothing is written on this path.
        SubMakeRetData(oDataRet, True, "OK!", "", "", "", -1)

        Return True

    End Function

End Class
