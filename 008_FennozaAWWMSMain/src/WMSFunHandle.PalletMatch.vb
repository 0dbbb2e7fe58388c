' Handlers for pallet work during outbound picking. They exchange barcodes between a scanned
' pallet and an allocated pallet of identical goods, add checked allocated quantities to outbound
' item quantities by container code, and tag checked express parcels with a scanned pallet code.
' Each handler reads the request from oDataRecv (attribute parameters and barcode arrays) and
' builds SQL text run through G_objService. Single quotes in scanned or database values are
' doubled before they go into literals. Results go back through SubMakeRetData on oDataRet, or
' through strErrorMsg when ChangePltMatch returns False.
Imports Fennoza.CalvoBex

Partial Public Class WMSFunHandle
    Inherits SysBaseCargo

    ''' <summary>
    ''' Concatenating with an empty string turns the field value into text before each single quote
    ''' is doubled, so ab'c becomes ab''c inside a quoted SQL literal.
    ''' </summary>
    Private Function SqlQuoteText(ByVal oValue As Object) As String
        Return Replace("" & oValue, "'", "''")
    End Function

    ''' <summary>
    ''' lPalletID is the scanned stock pallet and lOutPreMainID the outbound order whose allocation
    ''' is searched. The first entry of oDataRecv.BarCode1Array is the barcode the allocated pallet
    ''' takes over. True is returned only after both pallets are saved, their barcode exchange is
    ''' logged and the success reply is written to oDataRet.
    ''' </summary>
    Public Function ChangePltMatch(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend, ByRef oArrMsgNormal() As String, ByRef oArrMsgError() As String, _
                            ByVal lPalletID As Integer, ByVal lOutPreMainID As Integer) As Boolean

        Dim oRs As ADODB.Recordset
        Dim strSQL As String = ""
        Dim strSQLMatch As String = ""
        Dim dblStockQty As Decimal
        Dim lNewPalletID As Integer
        Dim oPallet As WMSPallet
        Dim oNewPallet As WMSPallet
        Dim strSrcPltNo As String
        Dim strLogText As String

        ' Both IDs must be positive; otherwise nothing is queried.
        If lPalletID > 0 And lOutPreMainID > 0 Then
            ' Groups the pallet's remaining stock (PalletInCount minus OutPcsQty, only lines still
            ' above zero) by its full goods identity: customer, inbound order, warehouse,
            ' location, cargo number and name, code, style and seven match fields.
            strSQL = strSQL & vbCrLf & "Select WMSInMain.CustomerCode,WMSInMain.InMainCode,WMSInMain.WareHouseNo,WMSPallet.LocationNo,InItemCargoNo,InItemCargoName,InItemCodeNo,InItemStyleNo," & _
                                                    "InItemMatch1No,InItemMatch2No,InItemMatch3No,InItemMatch4No,InItemMatch5No,InItemMatch6No,InItemMatch7No,SUM(PalletInCount-WMSPalletDtl.OutPcsQty) As StockQty "
            strSQL = strSQL & vbCrLf & "From WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain Where WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID " & _
                                    "And (PalletInCount-WMSPalletDtl.OutPcsQty)>0 And WMSPallet.PalletID='" & lPalletID & "'"
            strSQL = strSQL & vbCrLf & "Group By  WMSInMain.CustomerCode,WMSInMain.InMainCode,WMSInMain.WareHouseNo,WMSPallet.LocationNo,InItemCargoNo,InItemCargoName,InItemCodeNo,InItemStyleNo," & _
                                    "InItemMatch1No,InItemMatch2No,InItemMatch3No,InItemMatch4No,InItemMatch5No,InItemMatch6No,InItemMatch7No"
            oRs = G_objService.DB_ExecSelectSQL(strSQL, False)

            ' No row means every line on the pallet is already fully shipped.
            If Not oRs.EOF Then
                ' A single group means all remaining lines share one identity, and StockQty is
                ' their total. For example, lines of 30 and 20 of the same goods give one row of
                ' 50, while a second style on the pallet gives two rows and the swap is refused as
                ' mixed storage.
                If oRs.RecordCount = 1 Then
                    dblStockQty = G_objService.SB_MyVal(oRs.Fields("StockQty").Value)

                    ' strSQLMatch is an AND-only fragment that pins this outbound order and every
                    ' identity value from the stock row. It is reused by the next two queries so
                    ' both look at the same goods.
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSOutPreItem.OutPreMainID=" & lOutPreMainID
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSInMain.CustomerCode='" & SqlQuoteText(oRs.Fields("CustomerCode").Value) & "'"
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSInMain.InMainCode='" & SqlQuoteText(oRs.Fields("InMainCode").Value) & "'"
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSInMain.WareHouseNo='" & SqlQuoteText(oRs.Fields("WareHouseNo").Value) & "'"
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSPallet.LocationNo='" & SqlQuoteText(oRs.Fields("LocationNo").Value) & "'"
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSInItem.InItemCargoNo='" & SqlQuoteText(oRs.Fields("InItemCargoNo").Value) & "'"
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSInItem.InItemCargoName='" & SqlQuoteText(oRs.Fields("InItemCargoName").Value) & "'"
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSInItem.InItemCodeNo='" & SqlQuoteText(oRs.Fields("InItemCodeNo").Value) & "'"
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSInItem.InItemStyleNo='" & SqlQuoteText(oRs.Fields("InItemStyleNo").Value) & "'"
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSInItem.InItemMatch1No='" & SqlQuoteText(oRs.Fields("InItemMatch1No").Value) & "'"
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSInItem.InItemMatch2No='" & SqlQuoteText(oRs.Fields("InItemMatch2No").Value) & "'"
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSInItem.InItemMatch3No='" & SqlQuoteText(oRs.Fields("InItemMatch3No").Value) & "'"
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSInItem.InItemMatch4No='" & SqlQuoteText(oRs.Fields("InItemMatch4No").Value) & "'"
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSInItem.InItemMatch5No='" & SqlQuoteText(oRs.Fields("InItemMatch5No").Value) & "'"
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSInItem.InItemMatch6No='" & SqlQuoteText(oRs.Fields("InItemMatch6No").Value) & "'"
                    strSQLMatch = strSQLMatch & vbCrLf & " And WMSInItem.InItemMatch7No='" & SqlQuoteText(oRs.Fields("InItemMatch7No").Value) & "'"

                    ' Looks for allocated detail rows (PREITEMTYPE=0) on pallet lines with the
                    ' same identity. The *= joins are old-style left outer joins, so a missing
                    ' material or check-person row does not drop a detail. Without ORDER BY, the
                    ' first PalletID the database returns is taken.
                    strSQL = "SELECT WMSPALLETDTL.PALLETID FROM WMSOUTPREITEMDTL,WMSPALLET,MTMATERIAL AS INCGOITEM,WMSINITEM,WMSPALLETDTL,MTOBJECT AS PRECHKPSN,WMSOUTPREITEM,WMSINMAIN"
                    strSQL = strSQL & vbCrLf & "WHERE  WMSINITEM.INITEMCARGONO *= INCGOITEM.MATERIALNO AND WMSOUTPREITEMDTL.PRECHKPERSONNO *= PRECHKPSN.OBJECTNO AND WMSOUTPREITEMDTL.PREPALLETDTLID=WMSPALLETDTL.PALLETDTLID "
                    strSQL = strSQL & vbCrLf & "AND WMSPALLETDTL.PALLETID=WMSPALLET.PALLETID AND WMSOUTPREITEMDTL.INITEMID=WMSINITEM.INITEMID  AND WMSOUTPREITEM.OUTPREITEMID=WMSOUTPREITEMDTL.OUTPREITEMID AND WMSINITEM.INMAINID=WMSINMAIN.INMAINID AND WMSOUTPREITEMDTL.PREITEMTYPE=0"
                    strSQL = strSQL & vbCrLf & G_objService.SB_FormatSQLString(strSQLMatch)
                    oRs = G_objService.DB_ExecSelectSQL(strSQL, False)

                    If Not oRs.EOF Then
                        lNewPalletID = G_objService.SB_MyVal(oRs.Fields("PalletID").Value)

                        ' Totals the allocated quantity on the chosen pallet under the same
                        ' conditions. ISNULL(SUM(...),0) returns 0 rather than NULL when nothing
                        ' matches.
                        strSQL = "SELECT ISNULL(SUM(PreItemDtlQty),0) As PreItemDtlQty FROM WMSOUTPREITEMDTL,WMSPALLET,MTMATERIAL AS INCGOITEM,WMSINITEM,WMSPALLETDTL,MTOBJECT AS PRECHKPSN,WMSOutPreItem,WMSInMain " & _
                                 "WHERE  WMSINITEM.INITEMCARGONO *= INCGOITEM.MATERIALNO AND WMSOUTPREITEMDTL.PRECHKPERSONNO *= PRECHKPSN.OBJECTNO AND WMSOUTPREITEMDTL.PREPALLETDTLID" & _
                                 "=WMSPALLETDTL.PALLETDTLID AND WMSPALLETDTL.PALLETID=WMSPALLET.PALLETID AND WMSOUTPREITEMDTL.INITEMID=WMSINITEM.INITEMID And WMSInItem.InMainID=WMSInMain.InMainID AND WMSOUTPREITEMDTL.PREITEMTYPE=0 " & _
                                 " And WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID  "
                        strSQL = strSQL & vbCrLf & strSQLMatch & " And WMSPALLET.PalletID=" & lNewPalletID
                        oRs = G_objService.DB_ExecSelectSQL(strSQL, False)

                        If Not oRs.EOF Then
                            ' The amounts must be exactly equal. For example, 50 in stock against
                            ' 50 allocated proceeds, while 50 against 40 is rejected with the
                            ' not-found message.
                            If dblStockQty <> G_objService.SB_MyVal(oRs.Fields("PreItemDtlQty").Value) Then
                                strErrorMsg = "已配货物中未找到符合条件的换托托盘！PalletID=" & lPalletID
                                Return False
                            End If
                            strSrcPltNo = ""
                            strLogText = ""
                            ' Two pallet objects are needed: oPallet holds the allocated pallet
                            ' and oNewPallet the scanned one, despite the names.
                            oPallet = New WMSPallet
                            oPallet.SetService(G_objService)
                            oNewPallet = New WMSPallet
                            oNewPallet.SetService(G_objService)

                            ' The allocated pallet is loaded first so its current barcode can be
                            ' logged and kept in strSrcPltNo before it is overwritten.
                            If oPallet.LoadFromDB(lNewPalletID) Then
                                strLogText = "出库换托：PalletID=" & lNewPalletID & " |原托盘码=" & oPallet.PalletBarCode & " |新托盘码=" & UCase(oDataRecv.BarCode1Array(0)) & _
                                                " |操作时间=" & Now() & " |操作人=" & oDataRecv.UID

                                strSrcPltNo = oPallet.PalletBarCode

                                ' The allocated pallet takes the scanned barcode in upper case.
                                oPallet.PalletBarCode = UCase(oDataRecv.BarCode1Array(0))

                                If oPallet.SaveToDB(-1) Then
                                    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogText, -1, -1, -1, lOutPreMainID, -1, lNewPalletID, -1, -1, -1, -1, -1, "", "", oDataRecv.UID)

                                    ' The scanned pallet receives the allocated pallet's former
                                    ' barcode, so the two pallets end up exchanging codes. Each
                                    ' change gets its own log entry tied to the outbound order and
                                    ' pallet ID.
                                    If oNewPallet.LoadFromDB(lPalletID) Then
                                        strLogText = "出库换托：PalletID=" & lPalletID & " |原托盘码=" & oNewPallet.PalletBarCode & " |新托盘码=" & strSrcPltNo & _
                                                       " |操作时间=" & Now() & " |操作人=" & oDataRecv.UID

                                        oNewPallet.PalletBarCode = strSrcPltNo

                                        If oNewPallet.SaveToDB(-1) Then
                                            G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogText, -1, -1, -1, lOutPreMainID, -1, lPalletID, -1, -1, -1, -1, -1, "", "", oDataRecv.UID)

                                            ' The success text is appended to the first element of
                                            ' the caller's oArrMsgError array, which must already
                                            ' have at least one element. It then reaches
                                            ' SubGetHTMLRet as that function's third argument.
                                            oArrMsgError(0) = oArrMsgError(0) & UCase(oDataRecv.BarCode1Array(0)) & "和" & strSrcPltNo & "换托成功！<BR>"

                                            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet("", oArrMsgNormal, oArrMsgError), "", -1)
                                            Return True
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Reached only when the sum query returns no row at all.
                            strErrorMsg = "获取已配托盘剩余库存错误！PalletID=" & lPalletID
                            Return False
                        End If
                    Else
                        strErrorMsg = "已配货物中未找到符合条件的换托托盘！PalletID=" & lPalletID
                        Return False
                    End If
                Else
                    strErrorMsg = "此托盘为混储不允许换托！PalletID=" & lPalletID
                    Return False
                End If
            Else
                strErrorMsg = "此托盘无库存数据！PalletID=" & lPalletID
                Return False
            End If
        Else
            strErrorMsg = "PalletID错误！"
            Return False
        End If
    End Function

'    OP验货时按托盘条码把已验货的已配货物数量累加到出库数量
    Public Function HandleOPCheckNewPalletBarCode(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        Dim I As Integer, lOutPreMainID As Integer
        Dim strArrPara1Msg(10) As String, strArrPara2Msg(10) As String

        Dim oRs As ADODB.Recordset
        Dim strSQL As String, strOutMsg As String = ""
        Dim lOutPreItemDtlID As Integer
        Dim oPreItemDtl As WMSOutPreItemDtl
        Dim lOutPreItemID As Integer
        Dim oOutPreItem As WMSOutPreItem

        ' Dim x(10) gives eleven elements (indices 0 to 10). Each one starts as an empty string,
        ' not Nothing, before messages are appended.
        For I = 0 To strArrPara1Msg.GetLength(0) - 1
            strArrPara1Msg(I) = ""
            strArrPara2Msg(I) = ""
        Next

        ' The outbound order ID comes from the request attribute and passes through SB_MyVal.
        ' Anything below 1 is rejected.
        lOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))

        If lOutPreMainID < 1 Then
            SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!", "", "", "", -1)
            Return False
        Else
            ' Only the first scanned barcode is used below.
            If oDataRecv.BarCode1Array.Length < 1 Then
                SubMakeRetData(oDataRet, False, "请扫托盘条码!", "", "", "", -1)
                Return False
            Else
                oPreItemDtl = New WMSOutPreItemDtl
                oPreItemDtl.SetService(G_objService)

                ' Selects allocated detail rows (PreItemType=0) that are already checked
                ' (PreChkFlag=1), belong to this outbound order and carry the scanned code as
                ' PreContainerCode. The join to WMSPalletDtl keeps only details that point at an
                ' existing pallet line.
                strSQL = "Select * From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And" & _
                           " WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag=1 And WMSOutPreItem.OutPreMainID =" & lOutPreMainID & _
                           " And WMSOutPreItemDtl.PreContainerCode='" & Replace(oDataRecv.BarCode1Array(0), "'", "''") & "'"

                oRs = G_objService.DB_ExecSelectSQL(strSQL, False)
                If Not oRs.EOF Then

                    ' For each matching detail, its quantity is added to the parent outbound
                    ' item's OutPreItemOutQty. Details or items that fail to load are skipped
                    ' without a message.
                    While Not oRs.EOF

                        If oPreItemDtl.LoadFromDB(CInt(oRs.Fields("OutPreItemDtlID").Value)) Then

                            ' A fresh item object is loaded for every row, so two details of 10
                            ' and 5 under the same item raise its out quantity by 15 in total. The
                            ' second pass sees the first pass's saved value.
                            oOutPreItem = New WMSOutPreItem
                            oOutPreItem.SetService(G_objService)

                            If oOutPreItem.LoadFromDB(oPreItemDtl.OutPreItemID) Then
                                oOutPreItem.OutPreItemOutQty = oOutPreItem.OutPreItemOutQty + oPreItemDtl.PreItemDtlQty
                                oOutPreItem.SaveToDB()
                            End If

                        End If

                        oRs.MoveNext()
                    End While

                    ' Success is reported whenever the query matched at least one row, and only
                    ' the first barcode is named.
                    strArrPara2Msg(0) = "条码" & oDataRecv.BarCode1Array(0) & "验货成功！"
                    SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOutMsg, strArrPara2Msg, strArrPara1Msg), "", -1)
                    Return True
                Else
                    SubMakeRetData(oDataRet, False, "已配货物中，条码" & oDataRecv.BarCode1Array(0) & "未找到对应托盘信息!!", "", "", "", -1)
                    Return False

                End If
            End If
        End If

    End Function

Public Function HandleB2CScanPallet(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        Dim I As Integer, lRsCount As Integer, lZSRsCount As Integer

        Dim strArrPara1Msg(10) As String, strArrPara2Msg(10) As String
        Dim oRs As ADODB.Recordset, strOutMsg As String = ""
        Dim strSQL As String, strBarCodeWhere As String = ""
        Dim strSQL2 As String

        For I = 0 To strArrPara1Msg.GetLength(0) - 1
            strArrPara1Msg(I) = ""
            strArrPara2Msg(I) = ""
        Next

        ' BarCode1Array holds the express parcel barcodes and BarCode2Array the pallet barcode;
        ' only its first entry is used.
        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "快递单条码不能为空!", "", "", "", -1)
            Return False
        End If
        If oDataRecv.BarCode2Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
            Return False
        End If


        strBarCodeWhere = ""
        ' Builds one OR condition per parcel barcode. For barcodes A and B this gives " OR ...='A'
        ' OR ...='B'". Right then drops the leading four-character " OR " and the result is
        ' wrapped in brackets.
        For I = 0 To oDataRecv.BarCode1Array.Length - 1
            strBarCodeWhere = strBarCodeWhere & " OR " & "B2CExpress.B2CBarCode ='" & Replace(oDataRecv.BarCode1Array(I), "'", "''") & "'"

        Next I
        If strBarCodeWhere.Length > 0 Then strBarCodeWhere = "(" & Right(strBarCodeWhere, strBarCodeWhere.Length - 4) & ")"

        lRsCount = 0
        lZSRsCount = 0

        strSQL = "Select ExpressID,B2CBarCode,CurrOutDate,CurrOutPsn,B2CStatus From B2CExpress Where " & strBarCodeWhere
        oRs = G_objService.DB_ExecSelectSQL(strSQL, False)

        While Not oRs.EOF
            ' Parcels with B2CStatus below 15 are refused and listed in the error messages
            ' (strArrPara1Msg). The others get the pallet barcode written into B2CAirCarrierCode
            ' by ExpressID and are listed as loaded.
            If G_objService.SB_MyVal(oRs.Fields("B2CStatus").Value) < 15 Then
                strArrPara1Msg(0) = strArrPara1Msg(0) & ("快递单" & G_objService.SB_MyTrim(oRs.Fields("B2CBarCode").Value) & "必须为已验货状态！" & "<BR>")

                lZSRsCount = lZSRsCount + 1

            Else
                strSQL2 = "Update B2CExpress Set B2CAirCarrierCode='" & Replace(oDataRecv.BarCode2Array(0), "'", "''") & "' Where ExpressID=" & G_objService.SB_MyVal(oRs.Fields("ExpressID").Value)
                G_objService.DB_ExecUpdateSQL(strSQL2, False)

                strArrPara2Msg(0) = strArrPara2Msg(0) & ("快递单" & G_objService.SB_MyTrim(oRs.Fields("B2CBarCode").Value) & "成功装托！" & "<BR>")

                lRsCount = lRsCount + 1
            End If
            oRs.MoveNext()
        End While

        ' Full success requires the number of updated rows to equal the number of scanned
        ' barcodes. A barcode with no B2CExpress row adds no message but still leaves the count
        ' short. A barcode scanned twice matches its rows only once, so scanning A twice gives
        ' length 2 against a count of 1.
        If lRsCount = oDataRecv.BarCode1Array.Length Then
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strOutMsg, strArrPara2Msg, strArrPara1Msg), "", -1)
        Else
            ' Zero updates is reported as a failed loading and any other shortfall as a partial
            ' one. Both outcomes still pass the per-parcel messages to SubGetHTMLRet.
            If lRsCount = 0 Then
                SubMakeRetData(oDataRet, False, "装托失败!", "", SubGetHTMLRet(strOutMsg, strArrPara2Msg, strArrPara1Msg), "", -1)
            Else
                SubMakeRetData(oDataRet, False, "装托没完全成功!", "", SubGetHTMLRet(strOutMsg, strArrPara2Msg, strArrPara1Msg), "", -1)
            End If
        End If

    End Function
End Class
