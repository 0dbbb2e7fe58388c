' Sums stock and pre-allocated quantities for one fully specified item in one customer's
' warehouse, and lists the pallet detail rows still open for allocation. Each function builds a
' SQL string with implicit joins over inbound, pallet, location and material tables, or over the
' pre-out order tables. It adds an exact match on every item attribute, passes the caller's filter
' text through SB_AddSQLString, then runs the query on the shared SysServer. The stock queries
' match WMSInItem attribute columns, while the pre-out queries match the same attributes on
' WMSOutPreItem. Their totals therefore describe the same item key and can be set against each
' other.
Imports ADODB

Module modWMSQty
    ''' <summary>
    ''' Totals the remaining pieces on pallets for confirmed inbound orders. lType 0 subtracts
    ''' shipped pieces (OutPcsQty), and any other value subtracts AllocateQty. Example: a pallet
    ''' detail with PalletInCount 50, OutPcsQty 20 and AllocateQty 30 counts 30 under type 0 and 20
    ''' otherwise.
    ''' </summary>
    Public Function SubWMSGetQtyStock(ByVal G_objService As CalvoBex.SysServer, ByVal lType As Integer, ByVal strCustomerNo As String, ByVal strWareHouseNo As String, ByVal strCargoNo As String, ByVal strItemStyleNo As String, ByVal strItemCodeNo As String, ByVal strItemMatch1No As String, ByVal strItemMatch2No As String, ByVal strItemMatch3No As String, ByVal strItemMatch4No As String, ByVal strItemMatch5No As String, ByVal strItemMatch6No As String, ByVal strItemMatch7No As String, ByVal lInItemMatch1Type As Integer, ByVal lInItemMatch2Type As Integer, ByVal strAttSQL As String) As Decimal
        Dim objRecordset As Recordset
        Dim strSQL As String
        If lType = 0 Then
            strSQL = "Select SUM(WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)"
        Else
            strSQL = "Select SUM(WMSPalletDtl.PalletInCount-WMSPalletDtl.AllocateQty)"
        End If
        ' The joins require a matching inbound item, inbound order, pallet, location and material
        ' row, so a pallet detail missing any of these is left out of the sum.
        strSQL = strSQL & " From WMSPalletDtl,WMSInItem,WMSInMain,WMSPallet,MTLocation,MTMaterial Where  WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID"
        strSQL = strSQL & " And WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSPallet.LocationNo=MTLocation.LocationNo And WMSInItem.InItemCargoNo=MTMaterial.MaterialNo"
        strSQL = strSQL & " And WMSInMain.ConfirmFlag=1"
        ' Every attribute is compared for equality, so an empty argument matches only rows whose
        ' column is empty, not all rows.
        strSQL = strSQL & " And WMSInMain.InCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSInMain.WareHouseNo='" & Replace(strWareHouseNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemCargoNo='" & Replace(strCargoNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemStyleNo='" & Replace(strItemStyleNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemCodeNo='" & Replace(strItemCodeNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch1No='" & Replace(strItemMatch1No, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch2No='" & Replace(strItemMatch2No, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch3No='" & Replace(strItemMatch3No, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch4No='" & Replace(strItemMatch4No, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch5No='" & Replace(strItemMatch5No, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch6No='" & Replace(strItemMatch6No, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch7No='" & Replace(strItemMatch7No, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch1Type=" & lInItemMatch1Type
        strSQL = strSQL & " And WMSInItem.InItemMatch2Type=" & lInItemMatch2Type
        ' The extra filter is combined after all the fixed conditions, so it can refer to any of
        ' the joined tables.
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        strSQL = strSQL
        objRecordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' A SUM over no matching rows still returns one row holding NULL, so an empty match does
        ' not show up as EOF; that NULL is handed to SB_MyVal.
        If Not (objRecordset.EOF) Then
            Return G_objService.SB_MyVal(objRecordset.Fields(0).Value)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Totals PreItemDtlQty over pre-out orders that have not yet become an outbound order
    ''' (OutMainID below 1), matched on the pre-out item's attribute columns. The join through
    ''' WMSPalletDtl, WMSInItem and WMSInMain counts only details whose pre-assigned pallet detail
    ''' row still exists, and it lets strAttSQL filter on inbound data.
    ''' </summary>
    Public Function SubWMSGetQtyYPWC(ByVal G_objService As CalvoBex.SysServer, ByVal lType As Integer, ByVal strCustomerNo As String, ByVal strWareHouseNo As String, ByVal strCargoNo As String, ByVal strItemStyleNo As String, ByVal strItemCodeNo As String, ByVal strItemMatch1No As String, ByVal strItemMatch2No As String, ByVal strItemMatch3No As String, ByVal strItemMatch4No As String, ByVal strItemMatch5No As String, ByVal strItemMatch6No As String, ByVal strItemMatch7No As String, ByVal lInItemMatch1Type As Integer, ByVal lInItemMatch2Type As Integer, ByVal lExceptOutPreItemID As Integer, ByVal strAttSQL As String) As Decimal
        Dim objRecordset As Recordset
        Dim strSQL As String
        strSQL = "Select Sum(PreItemDtlQty) From WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain,WMSPalletDtl,WMSInItem,WMSInMain"
        strSQL = strSQL & " Where  WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID and WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID"
        strSQL = strSQL & " And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID"
        strSQL = strSQL & " And (WMSOutPreMain.OutMainID<1)"
        ' A positive lExceptOutPreItemID drops that one pre-out line from the total, while 0 or
        ' less keeps all lines.
        If lExceptOutPreItemID > 0 Then
            strSQL = strSQL & " And WMSOutPreItem.OutPreItemID !=" & lExceptOutPreItemID
        End If
        strSQL = strSQL & " And WMSOutPreMain.PreOutCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreMain.WareHouseNo='" & Replace(strWareHouseNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemCargoNo='" & Replace(strCargoNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemStyleNo='" & Replace(strItemStyleNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemCodeNo='" & Replace(strItemCodeNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch1No='" & Replace(strItemMatch1No, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch2No='" & Replace(strItemMatch2No, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch3No='" & Replace(strItemMatch3No, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch4No='" & Replace(strItemMatch4No, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch5No='" & Replace(strItemMatch5No, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch6No='" & Replace(strItemMatch6No, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch7No='" & Replace(strItemMatch7No, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch1Type=" & lInItemMatch1Type
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch2Type=" & lInItemMatch2Type
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        objRecordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not (objRecordset.EOF) Then
            Return G_objService.SB_MyVal(objRecordset.Fields(0).Value)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Variant of the pre-out sum narrowed to one inbound item and one pre-assigned location. Both
    ''' are read from the detail row's own InItemID and PreLocationNo, so no pallet or inbound
    ''' tables are joined. lInItemID is inserted as a number, so 0 matches only details stored with
    ''' InItemID 0.
    ''' </summary>
    Public Function SubWMSGetQtyYPWCPlane(ByVal G_objService As CalvoBex.SysServer, ByVal lType As Integer, ByVal strCustomerNo As String, ByVal strWareHouseNo As String, ByVal strCargoNo As String, ByVal strItemStyleNo As String, ByVal strItemCodeNo As String, ByVal strItemMatch1No As String, ByVal strItemMatch2No As String, ByVal strItemMatch3No As String, ByVal strItemMatch4No As String, ByVal strItemMatch5No As String, ByVal strItemMatch6No As String, ByVal strItemMatch7No As String, ByVal lInItemMatch1Type As Integer, ByVal lInItemMatch2Type As Integer, ByVal strLocationNo As String, ByVal lInItemID As Integer, ByVal strAttSQL As String) As Decimal
        Dim objRecordset As Recordset
        Dim strSQL As String
        strSQL = "Select Sum(PreItemDtlQty) From WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain"
        strSQL = strSQL & " Where  WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID and WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID"
        strSQL = strSQL & " And (WMSOutPreMain.OutMainID<1)"
        strSQL = strSQL & " And (WMSOutPreItemDtl.InItemID=" & lInItemID & ")"
        strSQL = strSQL & " And (WMSOutPreItemDtl.PreLocationNo='" & Replace(strLocationNo, "'", "''") & "')"
        strSQL = strSQL & " And WMSOutPreMain.PreOutCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreMain.WareHouseNo='" & Replace(strWareHouseNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemCargoNo='" & Replace(strCargoNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemStyleNo='" & Replace(strItemStyleNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemCodeNo='" & Replace(strItemCodeNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch1No='" & Replace(strItemMatch1No, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch2No='" & Replace(strItemMatch2No, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch3No='" & Replace(strItemMatch3No, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch4No='" & Replace(strItemMatch4No, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch5No='" & Replace(strItemMatch5No, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch6No='" & Replace(strItemMatch6No, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch7No='" & Replace(strItemMatch7No, "'", "''") & "'"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch1Type=" & lInItemMatch1Type
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemMatch2Type=" & lInItemMatch2Type
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        objRecordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not (objRecordset.EOF) Then
            Return G_objService.SB_MyVal(objRecordset.Fields(0).Value)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns pallet detail rows of confirmed inbound stock that still have unallocated pieces
    ''' (PalletInCount above AllocateQty), together with the location, counts and package figures
    ''' needed to allocate from each row. The filters are the same as in SubWMSGetQtyStock, so these
    ''' rows are the ones that sum contributes to with a positive remainder.
    ''' </summary>
    Public Function SubWMSGetAllocateRS(ByVal G_objService As CalvoBex.SysServer, ByVal lType As Integer, ByVal strCustomerNo As String, ByVal strWareHouseNo As String, ByVal strCargoNo As String, ByVal strItemStyleNo As String, ByVal strItemCodeNo As String, ByVal strItemMatch1No As String, ByVal strItemMatch2No As String, ByVal strItemMatch3No As String, ByVal strItemMatch4No As String, ByVal strItemMatch5No As String, ByVal strItemMatch6No As String, ByVal strItemMatch7No As String, ByVal lInItemMatch1Type As Integer, ByVal lInItemMatch2Type As Integer, ByVal strAttSQL As String, ByVal strOrderBy As String) As ADODB.Recordset
        Dim strSQL As String
        Dim objRecordset As Recordset
        strSQL = "Select WMSInMain.OrderBillID,WMSInMain.InMainID,WMSInItem.InItemID,WMSPalletDtl.PalletDtlID,MTLocation.LocationNo,MTLocation.LocationType,WMSPalletDtl.PalletInCount,WMSPalletDtl.OutPcsQty,WMSPalletDtl.AllocateQty,WMSInItem.InItemBarCodeQty,WMSPalletDtl.PackageQty"
        strSQL = strSQL & " From WMSPalletDtl,WMSInItem,WMSInMain,WMSPallet,MTLocation,MTMaterial Where  WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID"
        strSQL = strSQL & " And WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSPallet.LocationNo=MTLocation.LocationNo And WMSInItem.InItemCargoNo=MTMaterial.MaterialNo"
        strSQL = strSQL & " And WMSInMain.ConfirmFlag=1 And (PalletInCount-AllocateQty)>0"
        strSQL = strSQL & " And WMSInMain.InCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSInMain.WareHouseNo='" & Replace(strWareHouseNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemCargoNo='" & Replace(strCargoNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemStyleNo='" & Replace(strItemStyleNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemCodeNo='" & Replace(strItemCodeNo, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch1No='" & Replace(strItemMatch1No, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch2No='" & Replace(strItemMatch2No, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch3No='" & Replace(strItemMatch3No, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch4No='" & Replace(strItemMatch4No, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch5No='" & Replace(strItemMatch5No, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch6No='" & Replace(strItemMatch6No, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch7No='" & Replace(strItemMatch7No, "'", "''") & "'"
        strSQL = strSQL & " And WMSInItem.InItemMatch1Type=" & lInItemMatch1Type
        strSQL = strSQL & " And WMSInItem.InItemMatch2Type=" & lInItemMatch2Type
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        ' strOrderBy is appended after all filters, so it must hold the whole ORDER BY clause, or
        ' be empty to leave the row order to the database.
        strSQL = strSQL & " " & strOrderBy
        ' The recordset is opened static and read-only, so the caller can scroll back and forth
        ' and read RecordCount, but cannot write allocations back through it.
        objRecordset = New Recordset
        Call G_objService.DB_GetRecordSet(objRecordset, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        Return objRecordset
    End Function

    ''' <summary>
    ''' Sums PalletInCount across pallet details. The base query has no conditions of its own, so
    ''' strAttSQL alone decides which rows count, and an empty filter totals the whole table.
    ''' </summary>
    Public Function SubWMSGetQtyPalletDtl(ByVal G_objService As CalvoBex.SysServer, ByVal strAttSQL As String) As Decimal
        Dim objRecordset As Recordset
        objRecordset = G_objService.DB_ExecSelectSQL(G_objService.SB_AddSQLString("Select Sum(PalletInCount) from WMSPalletDtl", strAttSQL), False)
        If Not (objRecordset.EOF) Then
            Return G_objService.SB_MyVal(objRecordset.Fields(0).Value)
        Else
            Return 0
        End If
    End Function

End Module
