' These handlers serve warehouse scan requests. Each one reads barcodes and attribute parameters
' from a SysHandleRecv, checks them against the pallet, inventory-count or express tables, and
' then either allocates stock, updates a status or redirects. The result goes into the
' SysHandleSend, either through SubMakeRetData or by setting its URL and status fields directly.
' The pallet handlers find the pallet by the first 12 characters of the first scanned barcode.
' Plane-store allocation spreads a scanned quantity over pallet details and prep item details
' through WMSOutPreItem and WMSOutPreItemDtl, while whole-pallet allocation hands off to
' WMSOutPreMain. Error text collects in the strErrorMsg member, which the two uniqueness checks
' also overwrite.
Imports AWFinMain.AWCostInterface
Imports AWFinMain.AWFINInterface
Imports CalvoBex.AWConst
Imports CalvoBex.AWInterface
Imports CalvoBex.AWSysLogInterface
Imports CalvoBex.AWSysBillInterface
Imports AWSysPrevlige.AWSysUserInterface
Imports AWSvcMain.AWSYSInterface
Imports LanleTec.AWFMSConst
Imports LanleTec.AWFMSInterface
Imports AWWMSMain
Imports AWWMSMain.AWWMSInterface
Imports AWTruckBase.AWTRKInterface
Imports AWTruckBase.AWTRKConst
Imports Fennoza.AWSysScript
Imports SysPrtTemplet
Imports SysPrtTemplet.SysHandle
Imports Fennoza.AWWeiXin


Partial Public Class WMSFunHandle
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' 在平面库内拣配发货单明细
    ''' </summary>
    ''' <param name="oDataRecv">接收数据</param>
    ''' <param name="oDataRet">返回数据</param>
    ''' <returns>true:成功 false:失败</returns>
    ''' <remarks></remarks>
    Public Function HandleOPAllocPlane(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        Dim strHTML, tmp_Sql As String
        ' The arrays have 11 slots (0 to 10) for SubGetHTMLRet, but only slot 0 is ever written.
        Dim ArrOKInfo(10) As String
        Dim ArrErrInfo(10) As String
        Dim intDtlIndex As Integer
        Dim ScanCount As Decimal
        Dim intPalletID As Integer
        Dim intOutPreItemDtl, intOutPreItemID As Integer
        Dim ScanCountRemain As Decimal
        Dim intMaxAviQty As Integer
        Dim PalletCanAllocateTotal As Integer
        Dim objItem As WMSOutPreItem
        Dim objItemDtl As WMSOutPreItemDtl
        ' Keyed by PalletDtlID, this records how much this call has already taken from each pallet
        ' detail. The recordset is never re-read after an allocation, so later rows for the same
        ' detail must subtract it. The summing pass also uses it to count each detail only once.
        Dim dicPalletDtlUsed As New System.Collections.Generic.Dictionary(Of Integer, Decimal)
        Dim Rs_Ck As ADODB.Recordset

        '初始化界面输出变量
        strHTML = ""
        For intDtlIndex = 0 To ArrErrInfo.GetLength(0) - 1
            ArrOKInfo(intDtlIndex) = ""
            ArrErrInfo(intDtlIndex) = ""
        Next

        ' Only element 0 of the barcode array is used below, so an empty array is rejected here.
        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
            Return False
        End If

        '初始化处理参数
        ScanCount = G_objService.SB_MyVal(oDataRecv.ScanCount)
        ' This keeps the requested quantity for the success message, because ScanCount is reduced
        ' as rows are allocated.
        ScanCountRemain = ScanCount

        '提交
        If ScanCount <= 0 Then
            ' SB_MyVal turns a blank or non-numeric count into a value that is not positive, so
            ' such input stops here.
            SubMakeRetData(oDataRet, False, "配货数量不能为空!", "", "", "", -1)
            Return False
        End If

        ' The prep item header to allocate against comes from the request's attribute parameters.
        ' Anything below 1 is rejected before any database work.
        intOutPreItemID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreItemID"))
        If intOutPreItemID < 1 Then
            SubMakeRetData(oDataRet, False, "OutPreItemID不能为空!", "", "", "", -1)
            Return False
        End If

        '校验输入
        Rs_Ck = G_objService.DB_ExecSelectSQL("Select * From WMSPallet where  PalletBarCode='" & Replace(Left(oDataRecv.BarCode1Array(0), 12), "'", "''") & "' ", False)
        ' The barcode is cut to 12 characters before the lookup. If several pallets share that
        ' prefix, the first row returned supplies the PalletID.
        If Rs_Ck.EOF Then
            SubMakeRetData(oDataRet, False, "未找到条码为" & Left(oDataRecv.BarCode1Array(0), 12) & "的托盘信息！", "", "", "", -1)
            Return False
        Else
            intPalletID = G_objService.SB_MyVal(Rs_Ck.Fields("PalletID").Value) '取PalletID
        End If

        '初始化平面库配货单
        objItem = New WMSOutPreItem()
        ' Both helper objects need the service before they run any database call in the loop
        ' below.
        objItem.SetService(G_objService)

        '初始化订单明细
        objItemDtl = New WMSOutPreItemDtl()
        objItemDtl.SetService(G_objService)

        '判断可配货数量是否大于 实际扫描数量
        '掂量一下，这个可配数量 就不能直接使用，而是统计所有配货单 这次创单 以及上一次创单 未出库完毕的 每一个发货单明细，该发货单明细有效库存-本发货单明细已分配数量 的总和了。
        tmp_Sql = "Select WMSPalletDtl.*,WMSOutPreItemDtl.* From WMSPalletDtl,WMSPallet,WMSOutPreItemDtl Where"
        ' The joins link each pallet detail to the prep details of this OutPreItemID that have the
        ' same inbound item and a preassigned location equal to the pallet's location. Only rows
        ' of type 1, with free pallet units and with a remaining PreItemDtlQty, are kept. A pallet
        ' detail can appear once for each prep detail it matches. The ORDER BY fills prep details
        ' in ascending ID order.
        tmp_Sql = tmp_Sql & " WMSPalletDtl.PalletID = WMSPallet.PalletID"
        tmp_Sql = tmp_Sql & " And WMSPalletDtl.InItemID=WMSOutPreItemDtl.InItemID "
        tmp_Sql = tmp_Sql & " And WMSPallet.LocationNo=WMSOutPreItemDtl.PreLocationNo"
        tmp_Sql = tmp_Sql & " And WMSOutPreItemDtl.PreItemType=1"
        tmp_Sql = tmp_Sql & " And (WMSPalletDtl.PalletInCount-WMSPalletDtl.AllocateQty)>0"
        tmp_Sql = tmp_Sql & " And WMSOutPreItemDtl.PreItemDtlQty>0"
        tmp_Sql = tmp_Sql & " And WMSOutPreItemDtl.OutPreItemID=" & intOutPreItemID
        tmp_Sql = tmp_Sql & " And WMSPallet.PalletID=" & intPalletID
        tmp_Sql = tmp_Sql & " Order By WMSOutPreItemDtl.OutPreItemDtlID,WMSOutPreItemDtl.InItemID "

        Rs_Ck = New ADODB.Recordset
        ' A static cursor is required because the recordset is read twice, and MoveFirst rewinds
        ' it after the summing pass.
        G_objService.DB_GetRecordSet(Rs_Ck, tmp_Sql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)

        ' No row means this pallet holds nothing that this prep item can take at its planned
        ' location.
        If Rs_Ck.EOF Then
            SubMakeRetData(oDataRet, False, "此托盘不符合配货规则，请检查!", "", "", "", -1)
            Return False
        Else
            Dim totalPlaneCount As Integer = 0
            While Not Rs_Ck.EOF
                ' Each pallet detail adds PalletInCount minus AllocateQty once, so the total is the
                ' pallet's free units across all matched rows.
                Dim intSumDtlID As Integer = G_objService.SB_MyVal(Rs_Ck.Fields("PalletDtlID").Value)
                ' Example: a detail with PalletInCount 10 and AllocateQty 4 that matches two prep
                ' details adds 6 once, not 12. It is also seeded with 0 for the allocation loop.
                If Not dicPalletDtlUsed.ContainsKey(intSumDtlID) Then
                    dicPalletDtlUsed.Add(intSumDtlID, 0)
                    totalPlaneCount = totalPlaneCount + G_objService.SB_MyVal(Rs_Ck.Fields("PalletInCount").Value) - G_objService.SB_MyVal(Rs_Ck.Fields("AllocateQty").Value)
                End If
                Rs_Ck.MoveNext()
            End While
            ' Example: free units of 6 and 3 on two details give 9, so a scan of 10 is refused
            ' here.
            If ScanCount > totalPlaneCount Then
                SubMakeRetData(oDataRet, False, "数量大于托盘可配件数(" & totalPlaneCount & ")", "", "", "", -1)
                Return False
            End If

            ' Rewind so that the allocation loop starts again from the first joined row.
            Rs_Ck.MoveFirst()

            ' This checks only the first row's remaining quantity, which belongs to the lowest
            ' OutPreItemDtlID. If that detail still needs 5, a scan of 8 is refused even if a
            ' later detail could take the rest.
            intMaxAviQty = G_objService.SB_MyVal(Rs_Ck.Fields("PreItemDtlQty").Value)
            If ScanCount > intMaxAviQty Then
                SubMakeRetData(oDataRet, False, "数量不能超过平面库配货数!", "", "", "", -1)
                Return False
            End If
        End If
        '获取到了所有可执行的分配关系数据
        Dim AllocOK As Boolean = True
        ' Each row allocates the smallest of three amounts: the pallet detail's free units less
        ' this call's usage, the prep detail's remaining quantity, and the unallocated scan. The
        ' loop always runs to EOF.
        While Not Rs_Ck.EOF
            Dim objAllocRet As Boolean
            Dim PalletDtlID As Integer

            intOutPreItemDtl = G_objService.SB_MyVal(Rs_Ck.Fields("OutPreItemDtlID").Value)
            PalletDtlID = G_objService.SB_MyVal(Rs_Ck.Fields("PalletDtlID").Value) '托盘明细编号，也可按照Inventoryid处理分配
            ' These quantities come from the snapshot read before the loop, less what earlier
            ' iterations allocated from the same pallet detail.
            PalletCanAllocateTotal = G_objService.SB_MyVal(Rs_Ck.Fields("PalletInCount").Value) - G_objService.SB_MyVal(Rs_Ck.Fields("AllocateQty").Value) - CInt(dicPalletDtlUsed(PalletDtlID))
            ' The prep detail is reloaded on every row so that PreItemDtlQty includes SaveToDB
            ' calls made by earlier rows for the same detail.
            objItemDtl.LoadFromDB(intOutPreItemDtl)
            ' Worked example: free 6 minus 2 already used gives 4, and a prep detail needing 3
            ' caps it at 3. With 5 scanned, the full branch allocates 3 and leaves 2.
            If PalletCanAllocateTotal > objItemDtl.PreItemDtlQty Then
                PalletCanAllocateTotal = CInt(objItemDtl.PreItemDtlQty)
            End If
            ' Rows are skipped once the scan is used up or the capped amount is zero.
            If ScanCount > 0 AndAlso PalletCanAllocateTotal > 0 Then
                '如果还有剩余可分配数量
                If PalletCanAllocateTotal <= ScanCount Then
                    '如果可分配数量全部小于等于分配数量，分配全部 MakeItemAllocatePalletDtl各分配数量应该根据订单明细未被配足的数量 进行调整。
                    objAllocRet = objItem.MakeItemAllocatePalletDtl(intOutPreItemID, PalletDtlID, PalletCanAllocateTotal, intOutPreItemDtl, -1, True)
                    ' On success, the scan remainder, this call's usage and the prep detail's
                    ' remaining quantity are all updated, so later rows see the reduced amounts.
                    If objAllocRet Then
                        '分配成功
                        ScanCount = ScanCount - PalletCanAllocateTotal
                        dicPalletDtlUsed(PalletDtlID) = dicPalletDtlUsed(PalletDtlID) + PalletCanAllocateTotal
                        '把发货单明细中的未配完数量减少
                        objItemDtl.PreItemDtlQty = objItemDtl.PreItemDtlQty - PalletCanAllocateTotal
                        objItemDtl.SaveToDB()
                    Else
                        ' On failure the message is appended with a line break and AllocOK turns
                        ' false. ScanCount is not reduced, so later rows can still try to place
                        ' the same quantity.
                        strErrorMsg = strErrorMsg & objItem.ErrorMessage & "<BR>"
                        AllocOK = False
                        G_objService.Sys_WriteDebug("严重错误，平面库配货 HandleOPPlaneScan", objItem.ErrorMessage & "(OutPreItemID=" & intOutPreItemID & " OutPreItemDtlID=" & intOutPreItemDtl & " PalletDtlID=" & PalletDtlID & " MaxAviQty=" & PalletCanAllocateTotal & ")")
                    End If
                Else
                    '如果可分配数量大于分配数量，则分配剩余的数量.
                    objAllocRet = objItem.MakeItemAllocatePalletDtl(intOutPreItemID, PalletDtlID, ScanCount, intOutPreItemDtl, -1, True)
                    ' This branch places the rest of the scan on this row, which is less than the
                    ' capped amount.
                    If objAllocRet Then
                        '分配成功
                        objItemDtl.PreItemDtlQty = objItemDtl.PreItemDtlQty - ScanCount
                        dicPalletDtlUsed(PalletDtlID) = dicPalletDtlUsed(PalletDtlID) + ScanCount
                        objItemDtl.SaveToDB()
                        ' A zero scan count makes every later row fail the check at the top of the
                        ' loop.
                        ScanCount = 0
                    Else
                        strErrorMsg = strErrorMsg & objItem.ErrorMessage & "<BR>"
                        AllocOK = False
                        G_objService.Sys_WriteDebug("严重错误，平面库配货 HandleOPPlaneScan", objItem.ErrorMessage & "(OutPreItemID=" & intOutPreItemID & " OutPreItemDtlID=" & intOutPreItemDtl & " PalletDtlID=" & PalletDtlID & " MaxAviQty=" & PalletCanAllocateTotal & ")")
                    End If
                End If
            End If

            Rs_Ck.MoveNext()
        End While

        ' The success text reports the originally requested quantity. Any failed row makes the
        ' whole call report an error, although rows already allocated and saved stay in place.
        If AllocOK Then
            ArrOKInfo(0) = ArrOKInfo(0) & "托盘条码" & Left(oDataRecv.BarCode1Array(0), 12) & "配货成功!（PCS:" & ScanCountRemain & ")<BR>"
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strHTML, ArrOKInfo, ArrErrInfo), "", -1)
        Else
            ArrErrInfo(0) = strErrorMsg
            SubMakeRetData(oDataRet, False, "托盘条码" & Left(oDataRecv.BarCode1Array(0), 12) & "配货错误!", "", "", "", -1)
        End If
    End Function
	'''<summary>
	''' 托盘内按照整托操作，将托盘内物料都迁移到复核区. HD_WMS_OPAllocPalletCon
	''' </summary>
	''' <param name="oDataRecv">接收数据</param>
	''' <param name="oDataRet">返回数据</param>
	''' <returns>true:成功 false:失败</returns>
	''' <remarks></remarks>
	Public Function HandleOPAllocPalletCon(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
		Dim strHTML As String
        Dim ArrOKInfo(10) As String
		Dim ArrErrInfo(10) As String
		Dim intDtlIndex As Integer
        Dim ScanCount As Decimal
        Dim intOutPreMainID, intPalletID As Integer
		Dim objItem As WMSOutPreMain
        Dim Rs_Ck, Rs_Pd As ADODB.Recordset
        ' This stays False unless MakeAllocatePalletDtlCon succeeds, so every path that does not
        ' return early ends in the error branch.
        Dim ObjRetOK As Boolean
        Dim ScanCk As Boolean

        '初始化界面输出变量
		strHTML = ""
        ObjRetOK = False
		For intDtlIndex = 0 To ArrErrInfo.GetLength(0) - 1
			ArrOKInfo(intDtlIndex) = ""
			ArrErrInfo(intDtlIndex) = ""
		Next

		If oDataRecv.BarCode1Array.Length < 1 Then
			SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
			Return False
        End If

        '初始化处理参数
        ScanCount = G_objService.SB_MyVal(oDataRecv.ScanCount)

        ' The outbound main record to allocate to is required and must be at least 1.
        intOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
		If intOutPreMainID < 1 Then
			SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!", "", "", "", -1)
			Return False
		End If

        '校验输入
        Rs_Ck = G_objService.DB_ExecSelectSQL("Select * From WMSPallet where  PalletBarCode='" & Replace(Left(oDataRecv.BarCode1Array(0), 12), "'", "''") & "' ", False)
		' The same 12-character prefix lookup as in HandleOPAllocPlane. The first matching pallet
		' is used.
		If Rs_Ck.EOF Then
			SubMakeRetData(oDataRet, False, "未找到条码为" & Left(oDataRecv.BarCode1Array(0), 12) & "的托盘信息！", "", "", "", -1)
			Return False
        Else
            intPalletID = G_objService.SB_MyVal(Rs_Ck.Fields("PalletID").Value)

            Dim intPltDtlID As Integer = -1
            objItem = New WMSOutPreMain()
            objItem.SetService(G_objService)

            ' The number of detail rows on the pallet decides the path: none is an error, one is
            ' allocated directly, and more than one hands off to a selection page.
            Rs_Pd = G_objService.DB_ExecSelectSQL("Select COUNT(*) From WMSPalletDtl Where PalletID=" & intPalletID, False)

            If Not Rs_Pd.EOF Then
                Dim intDtlCnt As Integer = G_objService.SB_MyVal(Rs_Pd.Fields(0).Value)

                If intDtlCnt = 0 Then
                    SubMakeRetData(oDataRet, False, "未找到条码为" & Left(oDataRecv.BarCode1Array(0), 12) & "的托盘明细信息！", "", "", "", -1)
                    Return False
                End If

                ' With several details, nothing is allocated here. The caller is sent to
                ' HD_WMS_OutPreMainPallet.aspx with the pallet, the main record and the UID. The
                ' method returns True with RetCode set to the trimmed pallet barcode.
                If intDtlCnt > 1 Then
                    Dim strUID As String = oDataRecv.MakeGetAttPara("UID")
                    oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_OutPreMainPallet.aspx?MainKey=" & intPalletID & "&OutPreMainID=" & intOutPreMainID & "&UID=" & strUID
                    oDataRet.ReturnID = intPalletID
                    oDataRet.RetCode = G_objService.SB_MyTrim(Rs_Ck.Fields("PalletBarCode").Value)
                    oDataRet.ErrorMessage = "OK!"
                    oDataRet.IsOK = True
                    Return True
                End If

                ' Exactly one detail exists at this point, so its ID is read. intPltDtlID stays -1
                ' if the row has vanished in the meantime.
                Rs_Pd = G_objService.DB_ExecSelectSQL("Select PalletDtlID From WMSPalletDtl Where PalletID=" & intPalletID, False)
                If Not Rs_Pd.EOF Then
                    intPltDtlID = G_objService.SB_MyVal(Rs_Pd.Fields(0).Value)
                End If

                ' The whole-pallet allocation of the single detail to the main record is done by
                ' WMSOutPreMain, which receives the scanned count unchanged.
                ScanCk = objItem.MakeAllocatePalletDtlCon(intOutPreMainID, intPltDtlID, ScanCount, -1)

                If ScanCk Then
                    ObjRetOK = True
                End If
            End If
        End If

		' The message echoes ScanCount as received, because this method never changes it.
		If ObjRetOK Then
            ArrOKInfo(0) = ArrOKInfo(0) & "托盘条码" & Left(oDataRecv.BarCode1Array(0), 12) & "配货成功!（PCS:" & ScanCount & ")<BR>"
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strHTML, ArrOKInfo, ArrErrInfo), "", -1)
        Else
            ArrErrInfo(0) = strErrorMsg
            SubMakeRetData(oDataRet, False, "托盘条码" & Left(oDataRecv.BarCode1Array(0), 12) & "配货错误!", "", "", "", -1)
        End If
    End Function

    '''<summary>
    ''' B2C校验出库 HandleB2CScanOut
    ''' </summary>
    ''' <param name="oDataRecv">接收数据</param>
    ''' <param name="oDataRet">返回数据</param>
    ''' <returns>true:成功 false:失败</returns>
    ''' <remarks></remarks>
    Public Function HandleB2CScanOut(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        Dim strHTML As String
        Dim ArrOKInfo(10) As String
        Dim ArrErrInfo(10) As String
        Dim intDtlIndex As Integer
        Dim Rs_Ck As ADODB.Recordset
        Dim intOKCount As Integer
        Dim intErrorCount As Integer
        Dim strSQL As String
        Dim strBarcodeSel As String

        '初始化界面输出变量
        strHTML = ""
        For intDtlIndex = 0 To ArrErrInfo.GetLength(0) - 1
            ArrOKInfo(intDtlIndex) = ""
            ArrErrInfo(intDtlIndex) = ""
        Next

        ' The emptiness check uses BarCode1, while the query below is built from every element of
        ' BarCode1Array.
        If oDataRecv.BarCode1.Length < 1 Then
            SubMakeRetData(oDataRet, False, "快递单条码不能为空!", "", "", "", -1)
            Return False
        End If

        strBarcodeSel = ""
        ' Example: with barcodes A and B, the loop builds " OR B2CExpress.B2CBarCode ='A' OR
        ' B2CExpress.B2CBarCode ='B'". Right then drops the leading four characters " OR " and the
        ' result is wrapped in parentheses.
        For intDtlIndex = 0 To oDataRecv.BarCode1Array.Length - 1
            strBarcodeSel = strBarcodeSel & " OR B2CExpress.B2CBarCode ='" & Replace(oDataRecv.BarCode1Array(intDtlIndex), "'", "''") & "'"
        Next

        If strBarcodeSel.Length > 0 Then
            strBarcodeSel = "(" & Right(strBarcodeSel, strBarcodeSel.Length - 4) & ")"
        End If

        intOKCount = 0              '成功包装单数量
        intErrorCount = 0           '失败包装单数量

        strSQL = "Select ExpressID,B2CBarCode,CurrOutDate,CurrOutPsn,B2CStatus From B2CExpress Where " & strBarcodeSel

        Rs_Ck = G_objService.DB_ExecSelectSQL(strSQL, False)
        While Not Rs_Ck.EOF
            ' Only parcels in status 20 move on to status 25. Each other matched parcel adds an
            ' error line. Scanned barcodes with no row produce no message at all.
            If G_objService.SB_MyVal(Rs_Ck.Fields("B2CStatus").Value) <> 20 Then
                '状态设置错误，发货无效
                ArrErrInfo(0) = ArrErrInfo(0) & "快递单" & G_objService.SB_MyTrim(Rs_Ck.Fields("B2CBarCode").Value) & "状态错误，必须为已称重状态！<BR>"
                intErrorCount = intErrorCount + 1               '失败
            Else
                '正确扫描到了快递单号码：开始处理出库操作：需要记录：签进时间、签进人员。
                '修改B2CExpress状态
                strSQL = "Update B2CExpress Set B2CStatus=25,CurrOutDate=GetDate(),CurrOutPsn='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' Where ExpressID=" & G_objService.SB_MyVal(Rs_Ck.Fields("ExpressID").Value)
                ' Rows are updated one at a time by ExpressID. The out date comes from the
                ' database server's GetDate(), and the operator comes from LG_GetParaStr(101).
                G_objService.DB_ExecUpdateSQL(strSQL, False)
                ArrOKInfo(0) = ArrOKInfo(0) & "快递单" & G_objService.SB_MyTrim(Rs_Ck.Fields("B2CBarCode").Value) & "成功出库！<BR>"
                intOKCount = intOKCount + 1                 '成功
            End If
            Rs_Ck.MoveNext()
        End While

        ' The call succeeds if at least one parcel shipped. Both message lists are rendered in
        ' either case.
        If intOKCount > 0 Then
            '结果处理
            SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strHTML, ArrOKInfo, ArrErrInfo), "", -1)
        Else
            '结果处理
            SubMakeRetData(oDataRet, False, "", "", SubGetHTMLRet(strHTML, ArrOKInfo, ArrErrInfo), "", -1)
        End If
    End Function
	''' <summary>
	''' Finds the inventory-count record by the first 12 characters of the first barcode, then
	''' points the front end at its handling page with the caller's UID.
	''' </summary>
	Public Function HandleQryInvent(oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
		Dim InventoryID As Integer = -1
		If oDataRecv.BarCode1Array.Length > 0 Then
            Dim tmp_Sql As String
            Dim Rs_Qt As ADODB.Recordset

			tmp_Sql = "Select InventoryID From WMSInventory Where InventoryBarCode='" & Replace(Left(oDataRecv.BarCode1Array(0), 12), "'", "''") & "'"
            Rs_Qt = G_objService.DB_ExecSelectSQL(tmp_Sql, False)

			' If the query returns Nothing, oDataRet is left as the caller passed it.
			If Not Rs_Qt Is Nothing Then
				If Not Rs_Qt.EOF Then
                    InventoryID = G_objService.SB_MyVal(Rs_Qt.Fields(0).Value)
                    '处理前端显示
                    Dim strUID As String = oDataRecv.MakeGetAttPara("UID")
                    oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HandleMainWMSInventory.aspx?InventoryID=" & InventoryID & "&UID=" & strUID
                    oDataRet.ErrorMessage = "OK!"
                    oDataRet.IsOK = True
                Else
					SubMakeRetData(oDataRet, False, "盘点条码 " & oDataRecv.BarCode1Array(0) & " 不存在", "", "", "", -1)
                End If
			End If
        Else
            ' An empty barcode array fails without any lookup.
            SubMakeRetData(oDataRet, False, "盘点条码不能为空 ！", "", "", "", -1)
			'结果处理
			oDataRet.IsOK = False
        End If
    End Function

    '----| 校验托盘条码必须唯一 |
    Private Function SubCheckPalletBarCodeUnique(ByVal ArrPltBarCode() As String) As Boolean
        Dim intLpA As Integer
        Dim Rs_Exits As ADODB.Recordset
        Dim strSQL As String

        strSQL = 0
        ' Each barcode adds an OR clause on PalletBarCode, with single quotes doubled. The clause
        ' group is then trimmed and wrapped in parentheses as in HandleB2CScanOut.
        For intLpA = 0 To ArrPltBarCode.Length - 1
            strSQL = strSQL & " OR PalletBarCode='" & Replace(ArrPltBarCode(intLpA), "'", "''") & "'"
        Next

        If strSQL.Length > 0 Then
            strSQL = "(" & Right(strSQL, strSQL.Length - 4) & ")"
        End If

        strSQL = "Select PalletBarCode From WMSPallet Where " & strSQL

        Rs_Exits = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Any existing row fails the check. All matching barcodes are listed, separated by spaces,
        ' in strErrorMsg. The method returns True only when the query finds nothing.
        If Not Rs_Exits.EOF Then
            ' strErrorMsg is cleared first, so earlier error text is replaced and not appended to.
            strErrorMsg = ""
            While Not Rs_Exits.EOF
                strErrorMsg = strErrorMsg & G_objService.SB_MyTrim(Rs_Exits.Fields("PalletBarCode").Value) & " "
                Rs_Exits.MoveNext()
            End While
            strErrorMsg = "托盘条码" & strErrorMsg & "重复!"
            Return False
        Else
            Return True
        End If
    End Function

    '----| 校验箱子条码必须唯一 |
    Private Function SubCheckDtlBarCodeUnique(ByVal ArrDtlBarCode() As String) As Boolean
        Dim intLpA As Integer
        Dim Rs_Exits As ADODB.Recordset
        Dim strSQL As String

        strSQL = 0
        For intLpA = 0 To ArrDtlBarCode.Length - 1
            ' The same OR-chain construction as the pallet check, here against DtlBarCode of
            ' inbound item details.
            strSQL = strSQL & " OR DtlBarCode='" & Replace(ArrDtlBarCode(intLpA), "'", "''") & "'"
        Next

        If strSQL.Length > 0 Then
            strSQL = "(" & Right(strSQL, strSQL.Length - 4) & ")"
        End If

        strSQL = "Select DtlBarCode From WMSInItemDtl Where " & strSQL

        Rs_Exits = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Any box barcode already present in WMSInItemDtl fails the check, and every duplicate is
        ' listed in strErrorMsg.
        If Not Rs_Exits.EOF Then
            strErrorMsg = ""
            While Not Rs_Exits.EOF
                strErrorMsg = strErrorMsg & G_objService.SB_MyTrim(Rs_Exits.Fields("DtlBarCode").Value) & " "
                Rs_Exits.MoveNext()
            End While
            strErrorMsg = "箱子条码" & strErrorMsg & "重复!"
            Return False
        Else
            Return True
        End If
    End Function

End Class
