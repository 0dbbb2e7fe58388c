' Handles a warehouse operator's scan of a pallet barcode during outbound pre-check for one
' pre-allocation order (OutPreMainID). If the scanned pallet already carries unchecked allocation
' lines for that order, those lines are marked checked. Otherwise the code looks for another
' allocated but unchecked pallet in the same order holding identical goods and the same remaining
' quantity, swaps barcode and location between the two pallet records, and checks the allocation.
' Every outcome is reported through SubMakeRetData, and the swap writes a WMS pallet log entry for
' each pallet record it saves.
Imports CalvoBex.AWDataBase
Imports CalvoBex.PubVar
Imports CalvoBex.WMSBase
Imports CalvoBex.SysBaseConst
Imports CalvoBex.FunBase
Imports CalvoBex.SysDevService
Imports LanleTec.FMSHandle
Imports SysPrtTemplet.SysHandle
Imports AWSysPrevlige.SysPreviligeService
Imports LanleTec.FMSFunHandle
Imports LanleTec.FMSBaseDataConst

Partial Public Class WMSFunHandle
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Returns True on success and False on any rejection; in every path oDataRet carries the
    ''' message shown to the operator, and the success HTML is built from the two message arrays
    ''' below.
    ''' </summary>
    Public Function HandleOPCheckPalletBarCode(oDataRecv As SysHandleRecv, oDataRet As SysHandleSend) As Boolean
        Dim strRetSucc(0 To 10) As String
        Dim strRetFail(0 To 10) As String
        Dim iOutPreMainID As Integer
        Dim strPalletIDs As String
        Dim oOutPreItemDtl As WMSOutPreItemDtl
        Dim objRec As ADODB.Recordset
        Dim strErrInfo As String = ""
        Dim strSQL As String

        ' String arrays start with Nothing elements, so each slot is set to "" before
        ' SubGetHTMLRet concatenates into them.
        For intII As Integer = 0 To strRetFail.GetLength(0) - 1
            strRetSucc(intII) = ""
            strRetFail(intII) = ""
        Next
        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "托盘条码不能为空!")
            Return False
        End If
        ' SB_MyVal turns the request attribute into a number, so a missing or non-numeric
        ' OutPreMainID ends up below 1 and is rejected.
        iOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If iOutPreMainID < 1 Then
            SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!")
            Return False
        End If
        strSQL = ""
        ' Only the first scanned barcode is used; single quotes are doubled because the value is
        ' pasted into the SQL text.
        objRec = G_objService.DB_ExecSelectSQL("Select * From WMSPallet where  PalletBarCode='" & Replace(oDataRecv.BarCode1Array(0), "'", "''") & "' ", False)
        If objRec.EOF Then
            SubMakeRetData(oDataRet, False, "未找到条码为" & oDataRecv.BarCode1Array(0) & "的托盘信息！")
            Return False
        End If
        strPalletIDs = ""
        ' Several pallet rows may share one barcode, so all of their IDs are collected, e.g. IDs
        ' 12 and 15 give "12,15,".
        While Not objRec.EOF
            strPalletIDs &= G_objService.SB_MyVal(objRec.Fields("PalletID").Value) & ","
            objRec.MoveNext()
        End While
        ' Drops the trailing comma ("12,15," becomes "12,15"); the list is never empty here
        ' because the EOF check above has already returned.
        strPalletIDs = strPalletIDs.Remove(strPalletIDs.LastIndexOf(","))
        strErrInfo = ""
        oOutPreItemDtl = New WMSOutPreItemDtl
        oOutPreItemDtl.SetService(G_objService)

        ' Totals the allocated quantity on this pallet for this order that is not yet checked
        ' (PreChkFlag=0, PreItemType=0), together with the remaining in-pallet quantity of those
        ' lines.
        strSQL = "Select ISNULL(SUM(PreItemDtlQty),0) AS AllocQty,ISNULL(SUM(PalletInCount),0)-ISNULL(SUM(OutPcsQty),0) As PalletInCount From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
        strSQL &= " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
        strSQL = strSQL & " And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag=0 And WMSOutPreItem.OutPreMainID =" & iOutPreMainID & " and WMSPalletDtl.PalletID In (" & strPalletIDs & ")"
        objRec = G_objService.DB_ExecSelectSQL(strSQL, False)

        If Not objRec.EOF Then
            ' A positive unchecked allocation means the scanned pallet is the one allocated to
            ' this order, so it can be checked directly without any swap.
            If G_objService.SB_MyVal(objRec.Fields("AllocQty").Value) > 0 Then
                strSQL = "Select OutPreItemDtlID From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
                strSQL &= " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
                strSQL = strSQL & " And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag=0 And WMSOutPreItem.OutPreMainID =" & iOutPreMainID & " and WMSPalletDtl.PalletID In (" & strPalletIDs & ")"
                objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                While Not objRec.EOF
                    ' Each unchecked line is marked checked by the scanning user, and the checked
                    ' quantity is set to the full allocated quantity; the SaveToDB result is not
                    ' inspected.
                    If oOutPreItemDtl.LoadFromDB(objRec.Fields("OutPreItemDtlID").Value) Then
                        oOutPreItemDtl.PreChkFlag = 1
                        oOutPreItemDtl.PreChkDate = Now
                        oOutPreItemDtl.PreChkPersonNo = oDataRecv.UID
                        oOutPreItemDtl.PreChkQty = oOutPreItemDtl.PreItemDtlQty

                        oOutPreItemDtl.SaveToDB()
                    End If
                    objRec.MoveNext()
                End While
                strRetSucc(0) = strRetSucc(0) & "托盘" & UCase(oDataRecv.BarCode1Array(0)) & "审核成功！"
                SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet("", strRetSucc, strRetFail))
                Return True
            Else
                ' No unchecked allocation exists on this pallet for this order, so the code first
                ' looks at lines of this order that are already checked.
                strSQL = "Select ISNULL(SUM(PreItemDtlQty),0) AS AllocQty,ISNULL(SUM(PreChkQty),0) AS PreChkQty From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
                strSQL &= " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
                strSQL = strSQL & " And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag>0 And WMSOutPreItem.OutPreMainID =" & iOutPreMainID & " And WMSPalletDtl.PalletID In (" & strPalletIDs & ")"
                objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                If Not objRec.EOF Then
                    If G_objService.SB_MyVal(objRec.Fields("AllocQty").Value) > 0 Then
                        ' When every allocated unit on the pallet for this order is already
                        ' checked (e.g. allocated 50, checked 50), the scan is refused as a
                        ' repeat.
                        If G_objService.SB_MyVal(objRec.Fields("AllocQty").Value) = G_objService.SB_MyVal(objRec.Fields("PreChkQty").Value) Then
                            SubMakeRetData(oDataRet, False, "此托盘已审核完成!")
                            Return False
                        End If
                    End If

                    ' Any pallet detail with a non-empty PalletDtlSubCode blocks the swap path
                    ' entirely.
                    strSQL = "Select PalletDtlID From  WMSPalletDtl,WMSPallet Where WMSPalletDtl.PalletID= WMSPallet.PalletID And WMSPalletDtl.PalletDtlSubCode<>'' And WMSPallet.PalletID In(" & strPalletIDs & ")"
                    objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                    If Not objRec.EOF Then
                        SubMakeRetData(oDataRet, False, "已配货物中未找到此托盘(有捆号)！")
                        Return False
                    End If

                    strSQL = "Select WMSOutPreItemDtl.OutPreItemDtlID From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
                    strSQL &= " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
                    ' Rejects a pallet whose checked allocation belongs to a different order,
                    ' since swapping it would move goods already confirmed elsewhere.
                    strSQL = strSQL & " And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag>0 And WMSOutPreItem.OutPreMainID <>" & iOutPreMainID & " And WMSPalletDtl.PalletID In (" & strPalletIDs & ")"
                    objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                    If Not objRec.EOF Then
                        SubMakeRetData(oDataRet, False, "此托盘已被占用且已审核完成!")
                        Return False
                    End If

                    Dim strStockFilter As String = ""
                    If strPalletIDs.Length > 0 And iOutPreMainID > 0 Then
                        Dim dblStockQty As Decimal
                        ' Groups the scanned pallet's positive remaining stock by warehouse,
                        ' location and the full set of cargo attributes; each distinct combination
                        ' becomes one row.
                        strSQL = "Select WMSInMain.WareHouseNo,WMSPallet.LocationNo,InItemCargoNo,InItemCargoName,InItemCodeNo,InItemStyleNo,InItemMatch1No,InItemMatch2No,InItemMatch3No,InItemMatch4No,InItemMatch5No,InItemMatch6No,InItemMatch7No,SUM(PalletInCount-WMSPalletDtl.OutPcsQty) As StockQty "
                        strSQL &= vbCrLf & "From WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain Where WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID And (PalletInCount-WMSPalletDtl.OutPcsQty)>0 And WMSPallet.PalletID In (" & strPalletIDs & ")"
                        strSQL &= vbCrLf & "Group By  WMSInMain.WareHouseNo,WMSPallet.LocationNo,InItemCargoNo,InItemCargoName,InItemCodeNo,InItemStyleNo,InItemMatch1No,InItemMatch2No,InItemMatch3No,InItemMatch4No,InItemMatch5No,InItemMatch6No,InItemMatch7No"
                        objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                        If Not objRec.EOF Then
                            ' Exactly one group means the pallet holds a single kind of goods at
                            ' one location; more than one row means mixed storage, which the Else
                            ' branch refuses.
                            If objRec.RecordCount = 1 Then
                                dblStockQty = G_objService.SB_MyVal(objRec.Fields("StockQty").Value)
                                ' The group's warehouse and cargo attributes become equality
                                ' filters for finding a swap partner; LocationNo is deliberately
                                ' absent, so the partner may sit at a different location.
                                strStockFilter &= vbCrLf & " And WMSInMain.WareHouseNo='" & SqlQuoteText(objRec.Fields("WareHouseNo").Value) & "'"
                                strStockFilter &= vbCrLf & " And WMSInItem.InItemCargoNo='" & SqlQuoteText(objRec.Fields("InItemCargoNo").Value) & "'"
                                strStockFilter &= vbCrLf & " And WMSInItem.InItemCargoName='" & SqlQuoteText(objRec.Fields("InItemCargoName").Value) & "'"
                                strStockFilter &= vbCrLf & " And WMSInItem.InItemCodeNo='" & SqlQuoteText(objRec.Fields("InItemCodeNo").Value) & "'"
                                strStockFilter &= vbCrLf & " And WMSInItem.InItemStyleNo='" & SqlQuoteText(objRec.Fields("InItemStyleNo").Value) & "'"
                                strStockFilter &= vbCrLf & " And WMSInItem.InItemMatch1No='" & SqlQuoteText(objRec.Fields("InItemMatch1No").Value) & "'"
                                strStockFilter &= vbCrLf & " And WMSInItem.InItemMatch2No='" & SqlQuoteText(objRec.Fields("InItemMatch2No").Value) & "'"
                                strStockFilter &= vbCrLf & " And WMSInItem.InItemMatch3No='" & SqlQuoteText(objRec.Fields("InItemMatch3No").Value) & "'"
                                strStockFilter &= vbCrLf & " And WMSInItem.InItemMatch4No='" & SqlQuoteText(objRec.Fields("InItemMatch4No").Value) & "'"
                                strStockFilter &= vbCrLf & " And WMSInItem.InItemMatch5No='" & SqlQuoteText(objRec.Fields("InItemMatch5No").Value) & "'"
                                strStockFilter &= vbCrLf & " And WMSInItem.InItemMatch6No='" & SqlQuoteText(objRec.Fields("InItemMatch6No").Value) & "'"
                                strStockFilter &= vbCrLf & " And WMSInItem.InItemMatch7No='" & SqlQuoteText(objRec.Fields("InItemMatch7No").Value) & "'"
                                ' Looks for pallets in this order with unchecked type-0 allocation
                                ' and the same goods whose summed remaining stock equals the
                                ' scanned pallet's, e.g. a scanned pallet with 40 left matches an
                                ' allocated pallet showing 40.
                                strSQL = "SELECT WMSPALLET.PalletBarCode,ISNULL(SUM(PalletInCount-WMSPalletDtl.OutPcsQty),0) As StockQty , ISNULL(SUM(PreItemDtlQty),0) AS AllocQty FROM WMSOUTPREITEMDTL,WMSPALLET,WMSINITEM,WMSPALLETDTL,WMSOUTPREITEM,WMSINMAIN"
                                strSQL &= vbCrLf & "WHERE  WMSOUTPREITEMDTL.PREPALLETDTLID=WMSPALLETDTL.PALLETDTLID AND WMSPALLETDTL.PALLETID=WMSPALLET.PALLETID AND WMSOUTPREITEMDTL.INITEMID=WMSINITEM.INITEMID "
                                strSQL &= vbCrLf & "AND WMSOUTPREITEM.OUTPREITEMID=WMSOUTPREITEMDTL.OUTPREITEMID AND WMSINITEM.INMAINID=WMSINMAIN.INMAINID AND WMSOUTPREITEMDTL.PREITEMTYPE=0 And WMSOutPreItemDtl.PreChkFlag=0 "
                                strSQL &= vbCrLf & strStockFilter
                                strSQL &= vbCrLf & "And WMSOutPreItem.OutPreMainID=" & iOutPreMainID
                                ' Results are grouped per barcode, and the HAVING clause keeps
                                ' only barcodes whose summed stock equals dblStockQty; only the
                                ' first returned barcode is used as the partner.
                                strSQL &= vbCrLf & "Group By WMSPALLET.PalletBarCode Having ISNULL(SUM(PalletInCount-WMSPalletDtl.OutPcsQty),0)=" & dblStockQty
                                objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                                If Not objRec.EOF Then
                                    Dim strBarCodeChg As String
                                    Dim strLocationChg As String
                                    Dim strLogChg As String

                                    strBarCodeChg = G_objService.SB_MyTrim(objRec.Fields("PalletBarCode").Value)
                                    ' A partner with a blank barcode cannot be swapped, because
                                    ' the swap writes this barcode onto the scanned pallet.
                                    If strBarCodeChg.Length = 0 Then
                                        SubMakeRetData(oDataRet, False, "换托错误！符合条件的已配托盘的装托条码为空！")
                                        Return False
                                    End If

                                    ' Recomputes the partner's stock from its pallet details
                                    ' alone, without the allocation join, to confirm the quantity
                                    ' really matches.
                                    strSQL = "SELECT SUM(PalletInCount-WMSPalletDtl.OutPcsQty) As StockQty FROM WMSPALLET,WMSINITEM,WMSPALLETDTL,WMSINMAIN "
                                    strSQL &= vbCrLf & "WHERE  WMSPALLETDTL.PALLETID=WMSPALLET.PALLETID And WMSPalletDtl.InItemID=WMSInItem.InItemID AND WMSINITEM.INMAINID=WMSINMAIN.INMAINID And PalletInCount-WMSPalletDtl.OutPcsQty>0 "
                                    strSQL &= vbCrLf & strStockFilter
                                    strSQL &= vbCrLf & "And WMSPallet.PalletBarCode='" & Replace(strBarCodeChg, "'", "''") & "'"
                                    objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                                    ' If the partner has no positive stock rows under the filter,
                                    ' no row comes back and the comparison is skipped.
                                    If Not objRec.EOF Then
                                        If Convert.ToDouble(dblStockQty) <> G_objService.SB_MyVal(objRec.Fields("StockQty").Value) Then
                                            SubMakeRetData(oDataRet, False, "已配货物中未找到符合库存数量条件的换托托盘！")
                                            Return False
                                        End If
                                    End If

                                    Dim strBarCodeSwap As String

                                    strBarCodeSwap = ""
                                    strLocationChg = ""
                                    strLogChg = ""

                                    ' oPalletDecl holds the partner pallet being rewritten, and
                                    ' oPalletNew holds the scanned pallet.
                                    Dim oPalletDecl As New WMSPallet
                                    oPalletDecl.SetService(G_objService)
                                    Dim oPalletNew As New WMSPallet
                                    oPalletNew.SetService(G_objService)

                                    ' The scanned pallet must be loaded now, before its barcode is
                                    ' written onto the partner; otherwise a later lookup by this
                                    ' barcode would also match the partner. If no row matches,
                                    ' oPalletNew stays as constructed and its LocationNo is used
                                    ' as is.
                                    strSQL = "Select PalletID From  WMSPallet Where PalletBarCode='" & UCase(Replace(oDataRecv.BarCode1Array(0), "'", "''")) & "'"
                                    objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                                    If Not objRec.EOF Then
                                        If Not oPalletNew.LoadFromDB(G_objService.SB_MyVal(objRec.Fields("PalletID").Value)) Then
                                            SubMakeRetData(oDataRet, False, "扫描的换托托盘装载数据错误！")
                                            Return False
                                        End If
                                    End If

                                    strSQL = "Select PalletID From  WMSPallet Where PalletBarCode='" & Replace(strBarCodeChg, "'", "''") & "'"
                                    objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                                    ' Loops over every partner record with that barcode;
                                    ' strBarCodeSwap and strLocationChg end up holding the values
                                    ' of the last record loaded.
                                    While Not objRec.EOF
                                        Dim iPalletID As Integer
                                        iPalletID = G_objService.SB_MyVal(objRec.Fields("PalletID").Value)
                                        If oPalletDecl.LoadFromDB(iPalletID) Then
                                            ' The log text is built before the fields change, so
                                            ' it records the partner's old barcode and location
                                            ' alongside the new ones.
                                            strLogChg = "出库换托：PalletID=" & iPalletID & " |原托盘码=" & oPalletDecl.PalletBarCode & " |原库位=" & oPalletDecl.LocationNo & " |新托盘码=" & UCase(oDataRecv.BarCode1Array(0)) & " |新库位=" & oPalletNew.LocationNo & " |操作时间=" & Now & " |操作人=" & oDataRecv.UID
                                            ' The partner's original barcode and location are kept
                                            ' here because the second loop writes them onto the
                                            ' scanned pallet after the partner has been
                                            ' overwritten.
                                            strBarCodeSwap = oPalletDecl.PalletBarCode
                                            strLocationChg = oPalletDecl.LocationNo
                                            oPalletDecl.PalletBarCode = UCase(oDataRecv.BarCode1Array(0))
                                            oPalletDecl.LocationNo = oPalletNew.LocationNo

                                            ' Logging and checking happen only when the partner
                                            ' save succeeds.
                                            If oPalletDecl.SaveToDB() Then
                                                G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogChg, -1, -1, -1, iOutPreMainID, -1, iPalletID, -1, -1, -1, -1, -1, "", "", oDataRecv.UID)

                                                ' The allocation lines reference the partner's
                                                ' PalletID, and that record now bears the scanned
                                                ' barcode, so checking them confirms the pallet
                                                ' physically in hand.
                                                strSQL = "Select OutPreItemDtlID From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
                                                strSQL &= " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
                                                strSQL = strSQL & " And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag=0 And WMSOutPreItem.OutPreMainID =" & iOutPreMainID & " and WMSPalletDtl.PalletID=" & iPalletID
                                                Dim objOutPreRec As ADODB.Recordset

                                                objOutPreRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                                                While Not objOutPreRec.EOF
                                                    If oOutPreItemDtl.LoadFromDB(objOutPreRec.Fields("OutPreItemDtlID").Value) Then
                                                        oOutPreItemDtl.PreChkFlag = 1
                                                        oOutPreItemDtl.PreChkDate = Now
                                                        oOutPreItemDtl.PreChkPersonNo = oDataRecv.UID
                                                        oOutPreItemDtl.PreChkQty = oOutPreItemDtl.PreItemDtlQty

                                                        oOutPreItemDtl.SaveToDB()
                                                    End If
                                                    objOutPreRec.MoveNext()
                                                End While
                                            End If
                                        End If
                                        objRec.MoveNext()
                                    End While

                                    ' Uses the IDs captured at the start rather than a barcode
                                    ' lookup, because at this point both pallet records carry the
                                    ' scanned barcode.
                                    For Each strBarCodelabel As String In strPalletIDs.Split(",")
                                        Dim iPalletID As Integer
                                        ' CInt cannot fail here, because the list was built from
                                        ' numeric PalletID values.
                                        iPalletID = CInt(strBarCodelabel)
                                        If oPalletNew.LoadFromDB(iPalletID) Then
                                            strLogChg = "出库换托：PalletID=" & iPalletID & " |原托盘码=" & oPalletNew.PalletBarCode & " |原库位=" & oPalletNew.LocationNo & " |新托盘码=" & strBarCodeSwap & " |新库位=" & strLocationChg & " |操作时间=" & Now & " |操作人=" & oDataRecv.UID

                                            ' Gives the scanned pallet the partner's former
                                            ' barcode and location, completing the exchange of the
                                            ' two records.
                                            oPalletNew.PalletBarCode = strBarCodeSwap
                                            oPalletNew.LocationNo = strLocationChg

                                            If oPalletNew.SaveToDB Then
                                                G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogChg, -1, -1, -1, iOutPreMainID, -1, iPalletID, -1, -1, -1, -1, -1, "", "", oDataRecv.UID)
                                            End If
                                        End If
                                    Next
                                    ' The swap confirmation goes into strRetFail(0), the second
                                    ' array passed to SubGetHTMLRet, while the call itself is
                                    ' still reported as a success.
                                    strRetFail(0) = strRetFail(0) & UCase(oDataRecv.BarCode1Array(0)) & "和" & strBarCodeSwap & "换托成功！<BR>"
                                    SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet("", strRetSucc, strRetFail))
                                    Return True

                                End If
                                ' Reached when no allocated pallet in this order has the same
                                ' goods and the same remaining quantity.
                                SubMakeRetData(oDataRet, False, "已配货物中未找到符合匹配条件的换托托盘！")
                                Return False

                            Else
                                SubMakeRetData(oDataRet, False, "此托盘为混储不允许换托！PalletID=" & strPalletIDs)
                                Return False
                            End If
                        Else
                            SubMakeRetData(oDataRet, False, "此托盘无库存数据！PalletID=" & strPalletIDs)
                            Return False
                        End If
                    Else
                        SubMakeRetData(oDataRet, False, "PalletID错误!")
                        Return False
                    End If
                End If

            End If
        End If

        ' Only reached when an aggregate query returns no row at all; it reports success with
        ' "OK!" and checks nothing.
        SubMakeRetData(oDataRet, True, "OK!")

        Return True
    End Function

End Class
