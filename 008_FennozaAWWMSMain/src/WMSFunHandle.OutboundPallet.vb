' Handles four outbound-order requests from scanners. Each reads the OutPreMainID attribute and
' barcode arrays from oDataRecv and answers through SubMakeRetData, with HTML detail built by
' SubGetHTMLRet from arrRetInfo and arrReturnMsg. Packing matches scanned goods to open order
' lines and writes box details. Shelving, checking and pallet conversion then look boxes or stored
' pallets up by barcode, limited to the same order, so shelving and checking only reach boxes
' already tied to that order. The class-level strErrorMsg is shared by these handlers and the
' lookup helpers.
Option Strict Off
Option Explicit On

Imports ADODB

Imports CalvoBex
Imports LanleTec
Imports SysPrtTemplet


Partial Public Class WMSFunHandle
    Inherits SysBaseCargo

	'************************************************************************************************
	Public Function HandleOPMakeOutPallet(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
		Dim arrRetInfo(10) As String
		Dim arrReturnMsg(10) As String
		Dim strHeadText As String
		
		Dim i As Integer

        Dim strBarCode As String
        Dim blnExists As Boolean
        Dim objRec As Recordset
        Dim oPallet As WMSOutPallet
		Dim arrCargoInfo(,) As String
		Dim lngCargoCount As Integer
		
		Dim lngScanCount As Decimal
        Dim lngOutPreMainID As Integer
        Dim intCargoIndex As Integer
		
		Dim lngCargoTotal As Decimal
        Dim strBoxBarCode As String
        Dim lngBoxID As Integer
        Dim dcCargoNewQty As Decimal
        Dim j As Integer
        Dim dcLineScanQty As Decimal

        strHeadText = ""
        ' The message slots are cleared so the later concatenations start from empty strings; slot
        ' 0 of arrRetInfo holds the summary, slot 1 the per-barcode lines, and slot 0 of
        ' arrReturnMsg the errors.
        For i = 0 To arrReturnMsg.GetLength(0) - 1
            arrReturnMsg(i) = ""
            arrRetInfo(i) = ""
        Next
		
		
		' Each row is one distinct barcode. Column 0 is the barcode, 1 the scanned quantity, 2 the
		' material number, 3 the OutPreItemID (-1 if there is no open line) and 4 the quantity
		' still open on that line. There is one row for every entry in BarCode1Array.
		ReDim arrCargoInfo(oDataRecv.BarCode1Array.Length, 4)
		lngCargoCount = 0
		
        ' An order id below 1 stops the request before any barcode is read.
        lngOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))

        If lngOutPreMainID < 1 Then
            SubMakeRetData(oDataRet, False, "OutPreMainID" & "不能为空!")
            Return False
        End If
        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "商品条码不能为空!")
            Return False
        End If
        If oDataRecv.BarCode2Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "箱子条码不能为空!")
            Return False
        End If

		strBarCode = ""
        lngScanCount = G_objService.SB_MyVal(oDataRecv.ScanCount)

        ' A ScanCount of 0 means every entry in BarCode1Array is one piece. Entries are
        ' uppercased, empty ones skipped, and repeats counted, so A, a, B and "" give rows A with
        ' 2 and B with 1.
        If lngScanCount = 0 Then
            For i = 0 To oDataRecv.BarCode1Array.Length - 1
                blnExists = False

                strBarCode = oDataRecv.BarCode1Array(i).ToUpper

                If strBarCode.Length > 0 Then

                    For intCargoIndex = 0 To lngCargoCount - 1
                        If arrCargoInfo(intCargoIndex, 0) = strBarCode Then
                            blnExists = True
                            Exit For
                        End If
                    Next

                    If blnExists = False Then
                        arrCargoInfo(lngCargoCount, 0) = strBarCode
                        arrCargoInfo(lngCargoCount, 1) = 1
                        lngCargoCount = lngCargoCount + 1
                    Else
                        ' Exit For leaves intCargoIndex on the matching row, so this adds one to
                        ' that barcode's count.
                        arrCargoInfo(intCargoIndex, 1) = G_objService.SB_MyVal(arrCargoInfo(intCargoIndex, 1)) + 1
                    End If
                End If

            Next
        Else
            ' With a nonzero ScanCount only one goods barcode is accepted, and it takes the whole
            ' quantity.
            If oDataRecv.BarCode1Array.Length <> 1 Then
                SubMakeRetData(oDataRet, False, "商品条码只能一种!")
                Return False
            End If

            lngCargoCount = 1
            ' This barcode is stored as sent, without the uppercasing applied in the counting
            ' branch.
            arrCargoInfo(0, 0) = oDataRecv.BarCode1Array(0)
            arrCargoInfo(0, 1) = lngScanCount
		End If
		
        ' This happens only when every scanned goods barcode was empty.
        If lngCargoCount < 1 Then
            SubMakeRetData(oDataRet, False, "扫描商品合计数量错误!")
            Return False
        End If

		For i = 0 To lngCargoCount - 1
			strBarCode = arrCargoInfo(i, 0)
            ' An empty material number is reported below as an unmatched barcode.
            arrCargoInfo(i, 2) = SubCvtBarCodeToMaterialNo(G_objService, strBarCode)
			
            ' Only lines of this order for this material that still have open quantity are
            ' returned, and quotes in the material number are doubled to keep the SQL literal
            ' intact.
            objRec = G_objService.DB_ExecSelectSQL("Select OutPreItemID,OutPreItemQty,OutPreItemOutQty From WMSOutPreItem Where (OutPreItemQty-OutPreItemOutQty)>0 And " & "OutPreMainID" & "=" & CStr(lngOutPreMainID) & " And OutPreItemCargoNo='" & Replace(arrCargoInfo(i, 2), "'", "''") & "'")
			If objRec.EOF = True Then
                arrCargoInfo(i, 3) = -1
                arrCargoInfo(i, 4) = 0
            Else
                arrCargoInfo(i, 3) = G_objService.SB_MyVal(objRec.Fields("OutPreItemID").Value)
                arrCargoInfo(i, 4) = G_objService.SB_MyVal(objRec.Fields("OutPreItemQty").Value) - G_objService.SB_MyVal(objRec.Fields("OutPreItemOutQty").Value)

                ' The SQL already filters on open quantity, so the first row normally passes and
                ' is the line used, in whatever order the database returns rows.
                Do While Not objRec.EOF
                    If G_objService.SB_MyVal(objRec.Fields("OutPreItemQty").Value) - G_objService.SB_MyVal(objRec.Fields("OutPreItemOutQty").Value) > 0 Then
                        arrCargoInfo(i, 3) = G_objService.SB_MyVal(objRec.Fields("OutPreItemID").Value)
                        arrCargoInfo(i, 4) = G_objService.SB_MyVal(objRec.Fields("OutPreItemQty").Value) - G_objService.SB_MyVal(objRec.Fields("OutPreItemOutQty").Value)
                        Exit Do
                    End If
                    objRec.MoveNext()
                Loop
            End If
        Next

        ' strErrorMsg is a class-level field, so it is reset before this handler's messages are
        ' collected.
        strErrorMsg = ""
        For i = 0 To lngCargoCount - 1
            If arrCargoInfo(i, 2).Length = 0 Then
                strErrorMsg = strErrorMsg & "条码" & arrCargoInfo(i, 0) & "未匹配到对应商品!<BR>"
            End If
            If G_objService.SB_MyVal(arrCargoInfo(i, 3)) < 1 Then
                strErrorMsg = strErrorMsg & "条码" & arrCargoInfo(i, 0) & "出库货物未匹配到!<BR>"
            End If
            ' Example: a line with OutPreItemQty 10 and OutPreItemOutQty 7 leaves 3 open. Scanning
            ' 4 fails, and scanning 3 passes. Barcodes on the same line are summed.
            dcLineScanQty = 0
            For j = 0 To lngCargoCount - 1
                ' Rows are grouped by the OutPreItemID held as text in column 3, so two barcodes
                ' of one material share the same line total.
                If arrCargoInfo(j, 3) = arrCargoInfo(i, 3) Then
                    dcLineScanQty += G_objService.SB_MyVal(arrCargoInfo(j, 1))
                End If
            Next
            If dcLineScanQty > G_objService.SB_MyVal(arrCargoInfo(i, 4)) Then
                strErrorMsg = strErrorMsg & "条码" & arrCargoInfo(i, 0) & "扫描数量" & CStr(dcLineScanQty) _
                              & "不能大于出库数量" & CStr(G_objService.SB_MyVal(arrCargoInfo(i, 4))) & "!<BR>"
            End If
            
        Next

        ' Every barcode is checked before anything is written, so the operator sees all problems
        ' at once and no box is created for a bad scan.
        If strErrorMsg.Length > 0 Then
            arrReturnMsg(0) = strErrorMsg

            SubMakeRetData(oDataRet, False, "扫描商品错误!", , SubGetHTMLRet(strHeadText, arrRetInfo, arrReturnMsg))
            Return False
        End If


        strBoxBarCode = oDataRecv.BarCode2Array(0).ToUpper
        ' An existing box with this barcode is reused when it belongs to this order. Otherwise a
        ' new outbound pallet is created for this order with AddType 1.
        lngBoxID = SubCvtOutPalletBoxBarCodeToID(G_objService, strBoxBarCode, "", "")
        ' The first lookup has no filter and the second adds the order condition. A barcode found
        ' by the first but not the second already belongs to another order and is rejected.
        If lngBoxID > 0 Then
            If SubCvtOutPalletBoxBarCodeToID(G_objService, strBoxBarCode, " And WMSOutPallet." & "OutPreMainID" & "=" & lngOutPreMainID, "") < 1 Then
                SubMakeRetData(oDataRet, False, "箱子条码" & strBoxBarCode & "已属于其他出库单!")
                Return False
            End If
        End If

        If lngBoxID < 1 Then
            oPallet = New WMSOutPallet
            oPallet.SetService(G_objService)
            oPallet.OutPreMainID = lngOutPreMainID
            oPallet.OutPalletBoxBarCode = strBoxBarCode
            oPallet.AddType = 1
            oPallet.MakingDate = Now
            oPallet.MakingPersonNo = G_objService.LG_GetParaStr(101)
            ' On a failed save the pallet's ErrorMessage is carried into the reply below.
            If oPallet.SaveToDB = True Then
                lngBoxID = oPallet.OutPalletID
            Else
                strErrorMsg = oPallet.ErrorMessage
            End If
        End If

        If lngBoxID < 1 Then
            ' The message starts with the first goods barcode.
            SubMakeRetData(oDataRet, False, arrCargoInfo(0, 0) & "装托错误!" & strErrorMsg)
            Return False
        End If

        Dim oBoxDtl As WMSOutBoxDtl
        ' One detail object is reused, and ClearData resets it before each row so values from the
        ' previous barcode do not carry over.
        oBoxDtl = New WMSOutBoxDtl
        oBoxDtl.SetService(G_objService)
        For i = 0 To lngCargoCount - 1
            oBoxDtl.ClearData()
            oBoxDtl.OutPalletID = lngBoxID
            oBoxDtl.OutCargoNo = G_objService.SB_MyTrim(arrCargoInfo(i, 2))
            oBoxDtl.OutCargoQty = G_objService.SB_MyVal(arrCargoInfo(i, 1))
            oBoxDtl.OutCargoBarCode = G_objService.SB_MyTrim(arrCargoInfo(i, 0))
            oBoxDtl.MakingDate = Now
            oBoxDtl.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oBoxDtl.OutPreItemID = G_objService.SB_MyVal(arrCargoInfo(i, 3))
            ' Rows are saved one by one; a failure returns at that row, while rows already saved
            ' stay in the database.
            If oBoxDtl.SaveToDB() = False Then
                SubMakeRetData(oDataRet, False, arrCargoInfo(i, 0) & "装箱错误!")
                Return False
            End If
        Next

		lngCargoTotal = 0
		For i = 0 To lngCargoCount - 1
            lngCargoTotal += G_objService.SB_MyVal(arrCargoInfo(i, 1))


            ' The remainder is the line's open quantity minus this barcode's own count. With 3
            ' open and 2 scanned, the line reads 1 left.
            dcCargoNewQty = G_objService.SB_MyVal(arrCargoInfo(i, 4)) - G_objService.SB_MyVal(arrCargoInfo(i, 1))
            arrRetInfo(1) = arrRetInfo(1) & "条码" & arrCargoInfo(i, 0) & "已操作" & arrCargoInfo(i, 1) & "件，还有" & CStr(dcCargoNewQty) & "件" & "<BR>"

        Next

        ' The total is the sum of scanned quantities over all distinct barcodes.
        arrRetInfo(0) = "共入库" & CStr(lngCargoTotal) & "件"
		SubMakeRetData(oDataRet, True, , , SubGetHTMLRet(strHeadText, arrRetInfo, arrReturnMsg))
		HandleOPMakeOutPallet = True
	End Function
	
	'************************************************************************************************
	Public Function HandleOPMakeOutPltShelve(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
		Dim arrRetInfo(10) As String
		Dim arrReturnMsg(10) As String
		Dim strHeadText As String
		
		Dim i As Integer

        Dim strBarCode As String

        Dim blnReturn As Boolean
        Dim oLoc As MTLocation
        Dim strLocationNo As String

        Dim lngOutPreMainID As Integer

        Dim lngCargoCount As Integer

        strHeadText = ""
        For i = 0 To arrReturnMsg.GetLength(0) - 1
            arrReturnMsg(i) = ""
            arrRetInfo(i) = ""
        Next
		
        lngOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If lngOutPreMainID < 1 Then
            SubMakeRetData(oDataRet, False, "OutPreMainID" & "不能为空!")
            Return False
        End If
		
        ' Exactly one location barcode is required, since every scanned box goes to that one
        ' location.
        If oDataRecv.BarCode2Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "库位条码不能为空!")
            Return False
        ElseIf oDataRecv.BarCode2Array.Length > 1 Then
            SubMakeRetData(oDataRet, False, "库位条码只能一个!")
            Return False
		End If

        ' BarCode1Array holds the box barcodes to shelve.
        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "请扫描需要上架的托盘或箱子条码!")
            Return False
        End If

		strLocationNo = ""
		blnReturn = True
        
		oLoc = New MTLocation
        oLoc.SetService(G_objService)

		lngCargoCount = 0
        strBarCode = oDataRecv.BarCode2Array(0)
        ' The location barcode is resolved through MTLocation; if it is not found, that object's
        ' ErrorMessage becomes the reply.
        If oLoc.LoadFromDBByBarCode(strBarCode) = True Then
            Dim ooutBox As WMSOutPallet
            ooutBox = New WMSOutPallet
            ooutBox.SetService(G_objService)

            Dim lngOutPalletID As Integer = -1

            For i = 0 To oDataRecv.BarCode1Array.Length - 1
                ' The lookup is limited to boxes of this order, so a box of another order counts
                ' as not found; the helper is handed strErrorMsg.
                lngOutPalletID = SubCvtOutPalletBoxBarCodeToID(G_objService, oDataRecv.BarCode1Array(i), " And WMSOutPallet." & "OutPreMainID" & "=" & lngOutPreMainID, strErrorMsg)

                If lngOutPalletID > 0 Then
                    ' One WMSOutPallet object is reused, and LoadFromDB refills it for each box.
                    ooutBox.LoadFromDB(lngOutPalletID)
                    ooutBox.LocationNo = oLoc.LocationNo
                    ' The first entry of BarCode3Array, when present, becomes the pallet barcode
                    ' of every box in this request.
                    If oDataRecv.BarCode3Array.Length > 0 Then
                        ooutBox.OutPalletBarCode = oDataRecv.BarCode3Array(0)
                    End If
                    ooutBox.SaveToDB()
                    arrRetInfo(0) = arrRetInfo(0) & "条码" & oDataRecv.BarCode1Array(i) & "上架成功!<BR>"
                Else
                    arrReturnMsg(0) = arrReturnMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "未找到对应箱子信息!<BR>"
                    blnReturn = False
                End If
            Next

            ' Partial success is possible: found boxes are already saved while failures are listed
            ' in the reply.
            If blnReturn = True Then
                SubMakeRetData(oDataRet, blnReturn, , , SubGetHTMLRet(strHeadText, arrRetInfo, arrReturnMsg))
            Else
                SubMakeRetData(oDataRet, blnReturn, "上架错误!", , SubGetHTMLRet(strHeadText, arrRetInfo, arrReturnMsg))
            End If
            ' Once the location is valid the function returns True even if some boxes failed; the
            ' failure reaches the client only through blnReturn in the reply.
            Return True

        Else
            SubMakeRetData(oDataRet, False, oLoc.ErrorMessage)
            Return False
        End If
	End Function
	
	'************************************************************************************************
	Public Function HandleOPMakeOutPltCheck(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
		Dim arrRetInfo(10) As String
		Dim arrReturnMsg(10) As String
		Dim strHeadText As String
		
		Dim i As Integer

        Dim blnReturn As Boolean
        Dim oWMSOutPallet As WMSOutPallet
        Dim strLocationNo As String

        Dim lngOutPreMainID As Integer

        Dim lngCargoCount As Integer

        strHeadText = ""
        For i = 0 To arrReturnMsg.GetLength(0) - 1
            arrReturnMsg(i) = ""
            arrRetInfo(i) = ""
        Next

        lngOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If lngOutPreMainID < 1 Then
            SubMakeRetData(oDataRet, False, "OutPreMainID" & "不能为空!")
            Return False
        End If

        ' BarCode1Array holds the box barcodes to be checked out.
        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "请扫描需要上架的托盘或箱子条码!")
            Return False
        End If

        strLocationNo = ""
        blnReturn = True


        lngCargoCount = 0

        oWMSOutPallet = New WMSOutPallet
        oWMSOutPallet.SetService(G_objService)

        Dim lngOutPalletID As Integer = -1

        For i = 0 To oDataRecv.BarCode1Array.Length - 1
            ' As in shelving, only boxes of this order are found.
            lngOutPalletID = SubCvtOutPalletBoxBarCodeToID(G_objService, oDataRecv.BarCode1Array(i), " And WMSOutPallet." & "OutPreMainID" & "=" & lngOutPreMainID, strErrorMsg)

            If lngOutPalletID > 0 Then
                oWMSOutPallet.LoadFromDB(lngOutPalletID)
                ' OverFlag 0 marks a box not yet checked. Setting it to 1 with time and operator
                ' makes a second scan of the same box fall into the repeat branch.
                If oWMSOutPallet.OverFlag = 0 Then
                    oWMSOutPallet.OverFlag = 1
                    oWMSOutPallet.OverDate = Now()
                    oWMSOutPallet.OverPersonNo = G_objService.LG_GetParaStr(101)
                    oWMSOutPallet.SaveToDB()
                    arrRetInfo(0) = arrRetInfo(0) & "条码" & oDataRecv.BarCode1Array(i) & "校验成功!<BR>"
                Else
                    ' The repeat message goes to the info slot rather than the error slot, but
                    ' still marks the request as failed.
                    arrRetInfo(0) = arrRetInfo(0) & "条码" & oDataRecv.BarCode1Array(i) & "不可重复出库!<BR>"
                    blnReturn = False
                End If
            Else
                arrReturnMsg(0) = arrReturnMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "未找到对应信息!<BR>"
                blnReturn = False
            End If
        Next

        If blnReturn = True Then
            SubMakeRetData(oDataRet, blnReturn, , , SubGetHTMLRet(strHeadText, arrRetInfo, arrReturnMsg))
        Else
            SubMakeRetData(oDataRet, blnReturn, "校验错误!", , SubGetHTMLRet(strHeadText, arrRetInfo, arrReturnMsg))
        End If
        ' After the opening checks the function always returns True, and per-box failures are
        ' reported only through blnReturn in the reply.
        Return True
	End Function

    '************************************************************************************************
    Public Function HandleOPMakeFromPallet(ByVal oDataRecv As SysHandle.SysHandleRecv, ByVal oDataRet As SysHandle.SysHandleSend) As Boolean
        Dim arrRetInfo(10) As String
        Dim arrReturnMsg(10) As String
        Dim strHeadText As String

        Dim i As Integer

        Dim blnReturn As Boolean
        Dim oOutPallet As WMSOutPallet

        Dim lngOutPreMainID As Integer

        Dim lngCargoCount As Integer

        Dim strsql As String

        strHeadText = ""
        For i = 0 To arrReturnMsg.GetLength(0) - 1
            arrReturnMsg(i) = ""
            arrRetInfo(i) = ""
        Next

        lngOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If lngOutPreMainID < 1 Then
            SubMakeRetData(oDataRet, False, "OutPreMainID" & "不能为空!")
            Return False
        End If

        ' Here BarCode1Array holds stored pallet barcodes, which are resolved against WMSPallet
        ' rather than outbound boxes.
        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "请扫描箱子条码!")
            Return False
        End If

        blnReturn = True

        oOutPallet = New WMSOutPallet
        oOutPallet.SetService(G_objService)

        lngCargoCount = 0

        Dim lngOutPalletID As Integer

        ' The filter accepts only pallets with a detail row referenced, through PrePalletDtlID, by
        ' a WMSOutPreItemDtl row of one of this order's lines.
        strsql = " And WMSPallet.PalletID IN (Select WMSPalletDtl.PalletID From WMSOutPreItemDtl,WMSPalletDtl,WMSOutPreItem  Where WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID "
        strsql = strsql & " And WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And (WMSOutPreItem.OutPreMainID =" & lngOutPreMainID & "))"

        For i = 0 To oDataRecv.BarCode1Array.Length - 1
            ' SubCvtPalletBarCodeToID resolves a stored pallet, not an outbound box, so the
            ' resulting id is passed to MakeFromPallet as the source pallet.
            lngOutPalletID = SubCvtPalletBarCodeToID(G_objService, oDataRecv.BarCode1Array(i), strsql, strErrorMsg)

            If lngOutPalletID > 0 Then
                ' MakeFromPallet receives the order and source pallet; on failure its ErrorMessage
                ' is added to that barcode's error line.
                If oOutPallet.MakeFromPallet(lngOutPreMainID, lngOutPalletID) = True Then
                    arrRetInfo(0) = arrRetInfo(0) & "托盘条码" & oDataRecv.BarCode1Array(i) & "扫描成功!<BR>"
                    lngCargoCount = lngCargoCount + 1
                Else
                    arrReturnMsg(0) = arrReturnMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "错误!" & oOutPallet.ErrorMessage & "<BR>"
                    blnReturn = False
                End If
            Else
                arrReturnMsg(0) = arrReturnMsg(0) & "条码" & oDataRecv.BarCode1Array(i) & "未找到对应托盘信息!<BR>"
                blnReturn = False
            End If
        Next

        ' Unlike shelving and checking, this returns False when any barcode failed, though pallets
        ' converted earlier in the loop are kept.
        If blnReturn = True Then
            SubMakeRetData(oDataRet, blnReturn, , , SubGetHTMLRet(strHeadText, arrRetInfo, arrReturnMsg))
            Return True
        Else
            SubMakeRetData(oDataRet, blnReturn, "操作失败!", , SubGetHTMLRet(strHeadText, arrRetInfo, arrReturnMsg))
            Return False
        End If
    End Function


End Class
