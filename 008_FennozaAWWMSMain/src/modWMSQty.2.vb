' Computes warehouse quantities by building SQL text over the inbound, pallet and pre-outbound
' tables and running it through the CalvoBex.SysServer object the caller passes in. Each function
' puts together a join, fixed equality filters on customer, warehouse, cargo, style, code, the
' seven match numbers and the two match types, then the caller's extra condition text. The
' quantity functions read the first column of the first row and convert it with SB_MyVal, so each
' returns a Decimal. SubWMSGetAllocateRS instead returns the matching pallet-detail rows as a
' recordset for the caller to walk. The functions share no state, so they can be called in any
' order.
Imports ADODB

Module modWMSQty
    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a quoted SQL literal without ending it
    ''' early: O'Neil becomes O''Neil, which the database reads back as O'Neil. Every string filter
    ''' below goes through this, but strAttSQL and strOrderBy do not.
    ''' </summary>
    Private Function SQLStr(ByVal strValue As String) As String
        Return Replace(strValue, "'", "''")
    End Function


    Public Function SubWMSGetQtyStock(ByVal G_objService As CalvoBex.SysServer, _
                                      ByVal lType As Integer, _
                                      ByVal strCustomerNo As String, _
                                      ByVal strWareHouseNo As String, _
                                      ByVal strCargoNo As String, _
                                      ByVal strItemStyleNo As String, _
                                      ByVal strItemCodeNo As String, _
                                            ByVal strItemMatch1No As String, _
                                            ByVal strItemMatch2No As String, _
                                            ByVal strItemMatch3No As String, _
                                            ByVal strItemMatch4No As String, _
                                            ByVal strItemMatch5No As String, _
                                            ByVal strItemMatch6No As String, _
                                            ByVal strItemMatch7No As String, _
                                            ByVal lInItemMatch1Type As Integer, _
                                            ByVal lInItemMatch2Type As Integer, _
                                      ByVal strAttSQL As String) As Decimal
        'lType 0 实物库存
        '  1 可以分配库存
        Dim objRecordSet As Recordset
        Dim strSQL As String

        ' Any lType other than 0 takes the second branch. With PalletInCount 10, OutPcsQty 3 and
        ' AllocateQty 7, type 0 gives 10-3=7 and type 1 gives 10-7=3.
        If lType = 0 Then
            strSQL = "Select SUM(WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)"
        Else
            strSQL = "Select SUM(WMSPalletDtl.PalletInCount-WMSPalletDtl.AllocateQty)"
        End If
        ' The comma joins are inner joins, so a pallet-detail row is counted only if its item,
        ' inbound main, pallet, location and material rows all exist. MTLocation and MTMaterial
        ' add no selected columns; they act as existence filters, and their columns can be used by
        ' the strAttSQL condition.
        strSQL = strSQL + " From WMSPalletDtl,WMSInItem,WMSInMain,WMSPallet,MTLocation,MTMaterial Where  WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID"
        strSQL = strSQL + " And WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSPallet.LocationNo=MTLocation.LocationNo And WMSInItem.InItemCargoNo=MTMaterial.MaterialNo"
        ' Only item lines with ConfirmFlag equal to 1 contribute stock.
        strSQL = strSQL + " And WMSInItem.ConfirmFlag=1"
        ' Every key field below is compared with =, so no parameter is optional and a blank
        ' argument does not widen the match. All twelve string keys and both match types must line
        ' up with the inbound item for its pallets to be summed.
        strSQL = strSQL + " And WMSInMain.InCustomerNo='" & SQLStr(strCustomerNo) & "'"
        strSQL = strSQL + " And WMSInMain.WareHouseNo='" & SQLStr(strWareHouseNo) & "'"
        strSQL = strSQL + " And WMSInItem.InItemCargoNo='" & SQLStr(strCargoNo) & "'"
        strSQL = strSQL + " And WMSInItem.InItemStyleNo='" & SQLStr(strItemStyleNo) & "'"
        strSQL = strSQL + " And WMSInItem.InItemCodeNo='" & SQLStr(strItemCodeNo) & "'"
        strSQL = strSQL + " And WMSInItem.InItemMatch1No='" & SQLStr(strItemMatch1No) & "'"
        strSQL = strSQL + " And WMSInItem.InItemMatch2No='" & SQLStr(strItemMatch2No) & "'"
        strSQL = strSQL + " And WMSInItem.InItemMatch3No='" & SQLStr(strItemMatch3No) & "'"
        strSQL = strSQL + " And WMSInItem.InItemMatch4No='" & SQLStr(strItemMatch4No) & "'"
        strSQL = strSQL + " And WMSInItem.InItemMatch5No='" & SQLStr(strItemMatch5No) & "'"
        strSQL = strSQL + " And WMSInItem.InItemMatch6No='" & SQLStr(strItemMatch6No) & "'"
        strSQL = strSQL + " And WMSInItem.InItemMatch7No='" & SQLStr(strItemMatch7No) & "'"
        ' The integer match types are joined into the text without quotes, as numeric comparisons.
        strSQL = strSQL + " And WMSInItem.InItemMatch1Type=" & lInItemMatch1Type
        strSQL = strSQL + " And WMSInItem.InItemMatch2Type=" & lInItemMatch2Type
        ' The caller's extra condition is added only after all fixed filters, so it must be
        ' written to follow them.
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        objRecordSet = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' An aggregate query with no matching rows still returns one row whose value is NULL, so
        ' the zero branch covers only a recordset with no rows at all. Turning a NULL sum into a
        ' number is left to SB_MyVal.
        If Not objRecordSet.EOF Then
            SubWMSGetQtyStock = G_objService.SB_MyVal(objRecordSet.Fields(0).Value)
        Else
            SubWMSGetQtyStock = 0#
        End If
    End Function


    ''' <summary>
    ''' Sums the detail quantities of pre-outbound lines for the same customer, warehouse and item
    ''' keys. It reads only the pre-out tables and never the pallet stock.
    ''' </summary>
    Public Function SubWMSGetQtyYPWC(ByVal G_objService As CalvoBex.SysServer, _
                                      ByVal lType As Integer, _
                                      ByVal strCustomerNo As String, _
                                      ByVal strWareHouseNo As String, _
                                      ByVal strCargoNo As String, _
                                      ByVal strItemStyleNo As String, _
                                      ByVal strItemCodeNo As String, _
                                      ByVal strItemMatch1No As String, _
                                            ByVal strItemMatch2No As String, _
                                            ByVal strItemMatch3No As String, _
                                            ByVal strItemMatch4No As String, _
                                            ByVal strItemMatch5No As String, _
                                            ByVal strItemMatch6No As String, _
                                            ByVal strItemMatch7No As String, _
                                            ByVal lInItemMatch1Type As Integer, _
                                            ByVal lInItemMatch2Type As Integer, _
                                            ByVal lExceptOutPreItemID As Integer, _
                                            ByVal strAttSQL As String) As Decimal
        Dim objRecordSet As Recordset
        Dim strSQL As String

        strSQL = "Select Sum(PreItemDtlQty) From WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain"
        strSQL = strSQL + " Where  WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID and WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID"

        ' Counts only pre-out documents whose OutMainID is below 1.
        strSQL = strSQL + " And (WMSOutPreMain.OutMainID<1)"
        ' A positive lExceptOutPreItemID leaves that one pre-out item's details out of the total,
        ' and 0 or less keeps every item. With item 5 holding 4 and item 6 holding 3, passing 5
        ' gives 3 and passing 0 gives 7.
        If lExceptOutPreItemID > 0 Then
            strSQL = strSQL + " And WMSOutPreItem.OutPreItemID !=" & lExceptOutPreItemID
        End If

        ' The keys match the same parameters as the stock functions, but against the OutPreItem
        ' columns, so a stock total and a pre-out total built from the same arguments describe the
        ' same goods.
        strSQL = strSQL + " And WMSOutPreMain.PreOutCustomerNo='" & SQLStr(strCustomerNo) & "'"
        strSQL = strSQL + " And WMSOutPreMain.WareHouseNo='" & SQLStr(strWareHouseNo) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemCargoNo='" & SQLStr(strCargoNo) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemStyleNo='" & SQLStr(strItemStyleNo) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemCodeNo='" & SQLStr(strItemCodeNo) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch1No='" & SQLStr(strItemMatch1No) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch2No='" & SQLStr(strItemMatch2No) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch3No='" & SQLStr(strItemMatch3No) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch4No='" & SQLStr(strItemMatch4No) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch5No='" & SQLStr(strItemMatch5No) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch6No='" & SQLStr(strItemMatch6No) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch7No='" & SQLStr(strItemMatch7No) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch1Type=" & lInItemMatch1Type
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch2Type=" & lInItemMatch2Type
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        objRecordSet = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not objRecordSet.EOF Then
            SubWMSGetQtyYPWC = G_objService.SB_MyVal(objRecordSet.Fields(0).Value)
        Else
            SubWMSGetQtyYPWC = 0#
        End If
    End Function


    ''' <summary>
    ''' Works like SubWMSGetQtyYPWC without the excluded item, but also narrows the sum to detail
    ''' rows for one inbound item line at one location.
    ''' </summary>
    Public Function SubWMSGetQtyYPWCPlane(ByVal G_objService As CalvoBex.SysServer, _
                                      ByVal lType As Integer, _
                                      ByVal strCustomerNo As String, _
                                      ByVal strWareHouseNo As String, _
                                      ByVal strCargoNo As String, _
                                      ByVal strItemStyleNo As String, _
                                      ByVal strItemCodeNo As String, _
                                      ByVal strItemMatch1No As String, _
                                      ByVal strItemMatch2No As String, _
                                      ByVal strItemMatch3No As String, _
                                      ByVal strItemMatch4No As String, _
                                      ByVal strItemMatch5No As String, _
                                      ByVal strItemMatch6No As String, _
                                      ByVal strItemMatch7No As String, _
                                      ByVal lInItemMatch1Type As Integer, _
                                      ByVal lInItemMatch2Type As Integer, _
                                      ByVal strLocationNo As String, _
                                      ByVal lInItemID As Integer, _
                                      ByVal strAttSQL As String) As Decimal
        Dim objRecordSet As Recordset
        Dim strSQL As String

        strSQL = "Select Sum(PreItemDtlQty) From WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain"
        strSQL = strSQL + " Where  WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID and WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID"

        strSQL = strSQL + " And (WMSOutPreMain.OutMainID<1)"
        ' lInItemID and strLocationNo filter on the detail row, not the item, so one pre-out item
        ' whose details span several locations contributes only the part planned at strLocationNo.
        strSQL = strSQL + " And (WMSOutPreItemDtl.InItemID=" & lInItemID & ")"
        strSQL = strSQL + " And (WMSOutPreItemDtl.PreLocationNo='" & SQLStr(strLocationNo) & "')"
        strSQL = strSQL + " And WMSOutPreMain.PreOutCustomerNo='" & SQLStr(strCustomerNo) & "'"
        strSQL = strSQL + " And WMSOutPreMain.WareHouseNo='" & SQLStr(strWareHouseNo) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemCargoNo='" & SQLStr(strCargoNo) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemStyleNo='" & SQLStr(strItemStyleNo) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemCodeNo='" & SQLStr(strItemCodeNo) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch1No='" & SQLStr(strItemMatch1No) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch2No='" & SQLStr(strItemMatch2No) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch3No='" & SQLStr(strItemMatch3No) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch4No='" & SQLStr(strItemMatch4No) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch5No='" & SQLStr(strItemMatch5No) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch6No='" & SQLStr(strItemMatch6No) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch7No='" & SQLStr(strItemMatch7No) & "'"
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch1Type=" & lInItemMatch1Type
        strSQL = strSQL + " And WMSOutPreItem.OutPreItemMatch2Type=" & lInItemMatch2Type
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        objRecordSet = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not objRecordSet.EOF Then
            SubWMSGetQtyYPWCPlane = G_objService.SB_MyVal(objRecordSet.Fields(0).Value)
        Else
            SubWMSGetQtyYPWCPlane = 0#
        End If
    End Function


    ''' <summary>
    ''' Returns each pallet-detail row that still has unallocated quantity for the given keys, along
    ''' with its order, inbound main, item, location and the three quantity columns, so the caller
    ''' can work out allocation row by row.
    ''' </summary>
    Public Function SubWMSGetAllocateRS(ByVal G_objService As CalvoBex.SysServer, _
                                      ByVal lType As Integer, _
                                      ByVal strCustomerNo As String, _
                                      ByVal strWareHouseNo As String, _
                                      ByVal strCargoNo As String, _
                                      ByVal strItemStyleNo As String, _
                                      ByVal strItemCodeNo As String, _
                                           ByVal strItemMatch1No As String, _
                                           ByVal strItemMatch2No As String, _
                                           ByVal strItemMatch3No As String, _
                                           ByVal strItemMatch4No As String, _
                                           ByVal strItemMatch5No As String, _
                                           ByVal strItemMatch6No As String, _
                                           ByVal strItemMatch7No As String, _
                                           ByVal lInItemMatch1Type As Integer, _
                                           ByVal lInItemMatch2Type As Integer, _
                                      ByVal strAttSQL As String, _
                                      ByVal strOrderBy As String) As Recordset
        Dim objRecordSet As Recordset
        Dim strSQL As String

        strSQL = "Select WMSInMain.OrderBillID,WMSInMain.InMainID,WMSInItem.InItemID,WMSPalletDtl.PalletDtlID,MTLocation.LocationNo,MTLocation.LocationType,WMSPalletDtl.PalletInCount,WMSPalletDtl.OutPcsQty,WMSPalletDtl.AllocateQty,WMSInItem.InItemBarCodeQty"
        strSQL = strSQL + " From WMSPalletDtl,WMSInItem,WMSInMain,WMSPallet,MTLocation,MTMaterial Where  WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID"
        strSQL = strSQL + " And WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSPallet.LocationNo=MTLocation.LocationNo And WMSInItem.InItemCargoNo=MTMaterial.MaterialNo"
        ' Rows whose AllocateQty has reached PalletInCount are dropped. A row with 10 in and 10
        ' allocated is left out, and one with 10 in and 6 allocated stays with 4 still free.
        strSQL = strSQL + " And WMSInItem.ConfirmFlag=1 And (PalletInCount-AllocateQty)>0"
        strSQL = strSQL + " And WMSInMain.InCustomerNo='" & SQLStr(strCustomerNo) & "'"
        strSQL = strSQL + " And WMSInMain.WareHouseNo='" & SQLStr(strWareHouseNo) & "'"
        strSQL = strSQL + " And WMSInItem.InItemCargoNo='" & SQLStr(strCargoNo) & "'"
        strSQL = strSQL + " And WMSInItem.InItemStyleNo='" & SQLStr(strItemStyleNo) & "'"
        strSQL = strSQL + " And WMSInItem.InItemCodeNo='" & SQLStr(strItemCodeNo) & "'"
        strSQL = strSQL + " And WMSInItem.InItemMatch1No='" & SQLStr(strItemMatch1No) & "'"
        strSQL = strSQL + " And WMSInItem.InItemMatch2No='" & SQLStr(strItemMatch2No) & "'"
        strSQL = strSQL + " And WMSInItem.InItemMatch3No='" & SQLStr(strItemMatch3No) & "'"
        strSQL = strSQL + " And WMSInItem.InItemMatch4No='" & SQLStr(strItemMatch4No) & "'"
        strSQL = strSQL + " And WMSInItem.InItemMatch5No='" & SQLStr(strItemMatch5No) & "'"
        strSQL = strSQL + " And WMSInItem.InItemMatch6No='" & SQLStr(strItemMatch6No) & "'"
        strSQL = strSQL + " And WMSInItem.InItemMatch7No='" & SQLStr(strItemMatch7No) & "'"
        strSQL = strSQL + " And WMSInItem.InItemMatch1Type=" & lInItemMatch1Type
        strSQL = strSQL + " And WMSInItem.InItemMatch2Type=" & lInItemMatch2Type
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)

        ' strOrderBy is added raw after the extra condition, so it must carry its own Order By
        ' keyword and must not contain anything that has to come before the filters.
        strSQL = strSQL & " " & strOrderBy

        ' A static, read-only cursor lets the caller scroll back and forth and read RecordCount,
        ' but not update rows through it. The recordset is handed back open, and closing it is up
        ' to the caller.
        objRecordSet = New Recordset
        G_objService.DB_GetRecordSet(objRecordSet, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        Return objRecordSet
    End Function


    ''' <summary>
    ''' Sums PalletInCount over WMSPalletDtl alone, with no joins or fixed filters. Which pallets
    ''' are counted depends only on the strAttSQL condition.
    ''' </summary>
    Public Function SubWMSGetQtyPalletDtl(ByVal G_objService As CalvoBex.SysServer, _
                                         ByVal strAttSQL As String) As Decimal

        Dim objRecordSet As Recordset


        objRecordSet = G_objService.DB_ExecSelectSQL(G_objService.SB_AddSQLString("Select Sum(PalletInCount) from WMSPalletDtl", strAttSQL), False)
        ' As in the other sums, an empty match gives one NULL row rather than no rows, and
        ' SB_MyVal does the conversion.
        If Not objRecordSet.EOF Then
            SubWMSGetQtyPalletDtl = G_objService.SB_MyVal(objRecordSet.Fields(0).Value)
        Else
            SubWMSGetQtyPalletDtl = 0#
        End If
    End Function


End Module
