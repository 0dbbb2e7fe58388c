' Stores, deletes, totals and advances truck order bills, extending the whole-bill base class and
' doing all database work through G_objService with hand-built SQL. SaveToDB fills in defaults and
' missing province numbers before the base save. After the first save of a new bill it creates two
' TrkStock rows, one for the transit site and one for the sign-out site. MakeTotal later finds
' those same two rows by their StockSiteNo system values and copies their amounts into
' SvcOrderQuantity. Each MakeStatus function checks the bill's current StatusOrderBillType against
' its target and then hands off to SubMakeOrderBillStatusChg, which writes the status, logs it and
' stamps the matching OPn columns in SvcOrderOperate. Every Boolean method that returns False has
' set ErrorMessage first, except SaveToDB, which leaves that to the base save.
Imports ADODB
Imports CalvoBex

Public Class TrkOrderBill
    Inherits AWSvcMain.SvcCBWholeBill

    ''' <summary>
    ''' Prepares the bill, saves it through the base class, and on a first save adds the two stock
    ''' rows. Returns the base save's result.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim lOldStatus As SysConst.SysObjStatusConstants
        Dim rs As Recordset

        ' The status is captured before MyBase.SaveToDB runs, so the new-bill test after the save
        ' sees the state the object had on entry rather than whatever the save leaves behind.
        lOldStatus = ObjStatus
        ' Defaults apply only to an object that was never loaded, that is, a new bill. An
        ' OrderBillCode the caller already set is kept; a flow number is generated only when the
        ' code is empty.
        If ObjStatus = SysConst.SysObjStatusConstants.SS_OBJSTATUS_NOTLOAD Then
            If Obj_OrderBill.OrderBillCode.Length = 0 Then
                Obj_OrderBill.OrderBillCode = G_objService.FL_GenerateFlowNo(SysConst.GWHOrderNo, "")
            End If
            Obj_OrderBill.WholePartType = TMSOrderType.TMSOT_WHOLE
            Obj_OrderBill.AirSeaType = 40 'AirSeaType
        End If

        ' The province is looked up only when it is blank and a city number exists. A
        ' caller-supplied province is never overwritten. If MTCity has no row for the city, the
        ' province stays blank and the save goes on. Single quotes in the city number are doubled
        ' so it stays one SQL literal; for example, A'B is sent as 'A''B'.
        If Obj_Port.LoadProvinceNo.Length = 0 AndAlso Obj_Port.LoadCityNo.Length > 0 Then
            rs = G_objService.DB_ExecSelectSQL("Select ProvinceNo From MTCity Where CityNo='" & Replace(Obj_Port.LoadCityNo, "'", "''") & "'", False)
            If Not rs.EOF Then
                Obj_Port.LoadProvinceNo = G_objService.SB_MyTrim(rs.Fields.Item("ProvinceNo").Value)
            End If
        End If
        ' Same lookup for the destination side, reusing rs. Load and destination are resolved
        ' independently, so either one can stay blank.
        If Obj_Port.DestProvinceNo.Length = 0 AndAlso Obj_Port.DestCityNo.Length > 0 Then
            rs = G_objService.DB_ExecSelectSQL("Select ProvinceNo From MTCity Where CityNo='" & Replace(Obj_Port.DestCityNo, "'", "''") & "'", False)
            If Not rs.EOF Then
                Obj_Port.DestProvinceNo = G_objService.SB_MyTrim(rs.Fields.Item("ProvinceNo").Value)
            End If
        End If

        ' When the base save fails, no stock rows are created and False is returned.
        If MyBase.SaveToDB Then
            ' Only the first save of a new bill creates stock rows; later saves of the same bill
            ' skip this block. MakeTotal depends on these rows, because it matches TrkStock by the
            ' same two system values used for StockSiteNo here.
            If lOldStatus = SysConst.SysObjStatusConstants.SS_OBJSTATUS_NOTLOAD Then
                ' New Tmp Stock Record
                Dim objStock As New TrkStock
                ' The stock object must get the service before any field is set or saved, as each
                ' TrkStock call below runs against it.
                objStock.SetService(Me.G_objService)
                objStock.OrderBillID = Obj_OrderBill.OrderBillID
                objStock.StockSiteIdx = -1
                ' The transit row's site number comes from the TrkStockTreadNo system value, and
                ' it is the only one of the two rows that also gets a StockInDate.
                objStock.StockSiteNo = G_objService.DB_GetSystemValue(SysConst.GSysValue_TrkStockTreadNo)
                objStock.StockSiteType = SysConst.GStockSiteType_Transit
                objStock.StockCompanyNo = ""
                objStock.MakingPersonNo = G_objService.LG_GetParaStr(SysConst.LG_Const_NO)
                objStock.MakingDate = Now
                objStock.StockInDate = Now
                ' The return value of this save is not consulted; the second row is written
                ' regardless.
                objStock.SaveToDB()
                ' One TrkStock object is reused for both rows. ClearData(False) resets it between
                ' saves, which is why OrderBillID, the maker and the dates are assigned again
                ' below.
                objStock.ClearData(False)
                objStock.OrderBillID = Obj_OrderBill.OrderBillID
                objStock.StockSiteIdx = 1000
                ' The sign-out row's site number comes from the TrkStockSignNo system value, the
                ' second value MakeTotal filters on.
                objStock.StockSiteNo = G_objService.DB_GetSystemValue(SysConst.GSysValue_TrkStockSignNo)
                objStock.StockSiteType = SysConst.GStockSiteType_Signout
                objStock.StockCompanyNo = ""
                objStock.MakingPersonNo = G_objService.LG_GetParaStr(SysConst.LG_Const_NO)
                objStock.MakingDate = Now
                objStock.SaveToDB()
            End If
            ' True here means only that the bill itself saved; the results of the two stock saves
            ' do not affect it.
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Removes a bill together with its cargo items, but only if nothing has been picked up yet.
    ''' IDs below 1 are rejected before any query runs.
    ''' </summary>
    Public Function Delete(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rsItem As Recordset
        Dim objItem As TrkCargoItem
        Dim objOB As New AWSvcMain.SvcOrderBill

        If lMyOrderBillID < 1 Then
            ErrorMessage = "OrderBillID错误!"
            Return False
        End If
        ' One query feeds two passes: the first checks every item and the second deletes them.
        ' Nothing is deleted unless every item passes the check.
        strSQL = "Select TrkCargoItemID,CargoItemGetQty From TrkCargoItem Where OrderBillID=" & lMyOrderBillID
        rsItem = New Recordset
        ' A static, read-only cursor is requested because the second pass rewinds with MoveFirst,
        ' which needs a scrollable recordset.
        G_objService.DB_GetRecordSet(rsItem, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        If Not rsItem.EOF Then
            Do While Not rsItem.EOF
                ' Any item with CargoItemGetQty above zero blocks the whole delete. For example,
                ' quantities 0, 0 and 2.5 stop the loop at the third item and return False with no
                ' rows removed.
                If G_objService.SB_MyVal(rsItem.Fields.Item("CargoItemGetQty").Value) > 0.0 Then
                    ErrorMessage = "此订单已有提货，不可删除!"
                    rsItem.Close()
                    Return False
                End If
                rsItem.MoveNext()
            Loop
            ' Rewinds to the first item for the delete pass. This runs only inside the non-empty
            ' branch, since there is nothing to rewind on an empty result.
            rsItem.MoveFirst()
            objItem = New TrkCargoItem
            objItem.SetService(G_objService)
            ' Items are deleted one at a time through TrkCargoItem.Delete. On the first failure
            ' the loop stops, so items already deleted stay deleted while the bill and the later
            ' items remain.
            Do While Not rsItem.EOF
                ' A failed item delete is written to the debug log, and the order itself is then
                ' not deleted.
                If objItem.Delete(G_objService.SB_MyVal(rsItem.Fields.Item("TrkCargoItemID").Value)) = False Then
                    ' The debug entry records the item's error together with both IDs, so a
                    ' partial delete can be traced afterwards.
                    G_objService.Sys_WriteDebug("OrderBill Delete TrkCargoItem Error", objItem.ErrorMessage & " OrderBillID=" & lMyOrderBillID & " TrkCargoItemID=" & G_objService.SB_MyVal(rsItem.Fields.Item("TrkCargoItemID").Value))
                    ErrorMessage = objItem.ErrorMessage
                    rsItem.Close()
                    Return False
                End If
                rsItem.MoveNext()
            Loop
        End If
        ' Reached both when the bill had no cargo items and when every item was deleted. In both
        ' cases the recordset is closed before the bill row is touched.
        rsItem.Close()

        objOB.SetService(G_objService)
        ' The bill row goes last, after all of its items are gone. The log text reads
        ' OrderBillCode and OrderBillID from objOB after Delete has returned.
        If objOB.Delete(lMyOrderBillID) Then
            G_MakeLogTMS(G_objService, SysLogType.Log_TMS_OrderBill, "订单删除！订单流水=" & objOB.OrderBillCode & "(ID=" & objOB.OrderBillID & ")", lMyOrderBillID, -1, -1, -1)
            Return True
        End If

        ' The bill's own delete failed after its items were already removed, so the item deletes
        ' above are not undone.
        ErrorMessage = objOB.ErrorMessage
        Return False
    End Function

    ''' <summary>
    ''' Recomputes the bill's quantity counters from its cargo items and its two stock rows. It
    ''' returns nothing: a bad ID or a failed load simply ends the sub without any update.
    ''' </summary>
    Public Sub MakeTotal(ByVal lMyOrderBillID As Integer)
        Dim strSQL As String
        Dim rs As ADODB.Recordset

        If lMyOrderBillID < 1 Then Return
        Dim objOB As New AWSvcMain.SvcOrderBill
        objOB.SetService(G_objService)

        Dim objQty As New AWSvcMain.SvcOrderQuantity
        objQty.SetService(G_objService)

        strSQL = ""
        ' objOB supplies the two target rows, OrderQuantityID for the whole-order figures and
        ' OrderSubQtyID for the transit figures. Without a successful load, neither is known and
        ' nothing is written.
        If objOB.LoadFromDB(lMyOrderBillID) Then
            ' Whole Amount Stock
            strSQL = "Select SUM(CargoItemQty) AS TotalQty,SUM(CargoItemWT) AS TotalWT, SUM(CargoItemVol) AS TotalVol From TrkCargoItem Where TrkCargoItem.OrderBillID=" & lMyOrderBillID

            rs = G_objService.DB_ExecSelectSQL(strSQL, False)

            If Not rs.EOF Then
                ' Example: items with quantity 10 and 5, weight 2.0 and 1.5, and volume 0.3 and
                ' 0.2 write QuantityCount=15, WeightCount=3.5 and VolumnCount=0.5 to the main
                ' quantity row.
                strSQL = "Update SvcOrderQuantity Set QuantityCount=" & G_objService.SB_MyVal(rs.Fields("TotalQty").Value) & ",WeightCount=" & G_objService.SB_MyVal(rs.Fields("TotalWT").Value) & ",VolumnCount=" & G_objService.SB_MyVal(rs.Fields("TotalVol").Value) & " Where OrderQuantityID=" & objOB.OrderQuantityID

                G_objService.DB_ExecUpdateSQL(strSQL, False)
            End If

            ' Site1 Amount
            strSQL = "Select * From TrkStock Where (OrderBillID=" & lMyOrderBillID & ") And (TrkStock.StockSiteNo='" & Replace(G_objService.DB_GetSystemValue(SysConst.GSysValue_TrkStockTreadNo), "'", "''") & "' Or TrkStock.StockSiteNo='" & Replace(G_objService.DB_GetSystemValue(SysConst.GSysValue_TrkStockSignNo), "'", "''") & "')"

            rs = G_objService.DB_ExecSelectSQL(strSQL, False)

            Do While Not rs.EOF
                ' The transit row's stock-out amounts go to the sub-quantity row (OrderSubQtyID),
                ' overwriting its counts. The database value is trimmed before comparison; the
                ' system value is not.
                If G_objService.SB_MyTrim(rs.Fields.Item("StockSiteNo").Value) = G_objService.DB_GetSystemValue(SysConst.GSysValue_TrkStockTreadNo) Then
                    strSQL = "Update SvcOrderQuantity Set QuantityCount=" & G_objService.SB_MyVal(rs.Fields("StockOutQty").Value) & ",WeightCount=" & G_objService.SB_MyVal(rs.Fields("StockOutWT").Value) & ",VolumnCount=" & G_objService.SB_MyVal(rs.Fields("StockOutVol").Value) & " Where OrderQuantityID=" & objOB.OrderSubQtyID
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                End If
                ' The sign-out row's stock-in quantity goes to ConQtyCount on the main quantity
                ' row, leaving the counts set from the cargo item sums unchanged.
                If G_objService.SB_MyTrim(rs.Fields.Item("StockSiteNo").Value) = G_objService.DB_GetSystemValue(SysConst.GSysValue_TrkStockSignNo) Then
                    strSQL = "Update SvcOrderQuantity Set ConQtyCount=" & G_objService.SB_MyVal(rs.Fields("StockInQty").Value) & " Where OrderQuantityID=" & objOB.OrderQuantityID
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                End If
                ' If several rows share a site number, each one overwrites the previous update, so
                ' the last row read wins.
                rs.MoveNext()
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Moves the bill to OrderCommit; its trace slot in SubMakeOrderBillStatusChg is OP1. The same
    ''' read, check and hand-off pattern repeats in every MakeStatus function below.
    ''' </summary>
    Public Function MakeStatusCommit(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' A missing bill row gives the load-error message and no update.
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            ' Status only moves forward: a bill already at or beyond the target is refused, and
            ' the message names its current status. The check compares only with the target, so a
            ' bill whose value is lower can skip intermediate statuses.
            If lOldType >= SysConst.TMSOrderStatus.OrderCommit Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            ' The date and trace arguments are passed as empty and False; the result of the status
            ' update becomes this function's result.
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderCommit, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderPickStowage, trace slot OP2.
    ''' </summary>
    Public Function MakeStatusPickStowage(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderPickStowage Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderPickStowage, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderPickDepart, trace slot OP3.
    ''' </summary>
    Public Function MakeStatusPickDepart(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderPickDepart Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderPickDepart, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderPickArri, trace slot OP4.
    ''' </summary>
    Public Function MakeStatusPickArri(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderPickArri Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderPickArri, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderPickLoad, trace slot OP5.
    ''' </summary>
    Public Function MakeStatusPickLoad(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderPickLoad Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderPickLoad, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderPickOver, trace slot OP6. It also stamps the bill's SvcOrderStock.StockDate.
    ''' </summary>
    Public Function MakeStatusPickOver(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderPickOver Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            ' The UPDATE ... FROM join reaches the stock row through the bill's OrderStockID. It
            ' runs before the status update, so StockDate is written even if the status change
            ' that follows fails.
            strSQL = "Update SvcOrderStock Set StockDate='" & G_objService.SB_GetTimeNow() & "' From SvcOrderBill,SvcOrderStock Where SvcOrderBill.OrderStockID=SvcOrderStock.OrderStockID And SvcOrderBill.OrderBillID=" & lMyOrderBillID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderPickOver, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderPickStkIn, trace slot OP7.
    ''' </summary>
    Public Function MakeStatusPickStkIn(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderPickStkIn Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderPickStkIn, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderLongStowage, trace slot OP8.
    ''' </summary>
    Public Function MakeStatusLongStowage(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderLongStowage Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderLongStowage, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderLongDepart, trace slot OP9.
    ''' </summary>
    Public Function MakeStatusLongDepart(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderLongDepart Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderLongDepart, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderTransArri, trace slot OP10.
    ''' </summary>
    Public Function MakeStatusTransArri(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderTransArri Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderTransArri, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Target OrderTransStowage. This status has no trace slot, so only the status and the log are
    ''' written.
    ''' </summary>
    Public Function MakeStatusTransStowage(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderTransStowage Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderTransStowage, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderTransDepart, which also has no trace slot.
    ''' </summary>
    Public Function MakeStatusTransDepart(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderTransDepart Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderTransDepart, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderLongArriPart, trace slot OP11.
    ''' </summary>
    Public Function MakeStatusLongArriPart(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderLongArriPart Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderLongArriPart, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderLongArriAll, trace slot OP12.
    ''' </summary>
    Public Function MakeStatusLongArriAll(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderLongArriAll Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderLongArriAll, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderSendStkIn, trace slot OP13.
    ''' </summary>
    Public Function MakeStatusSendStkIn(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderSendStkIn Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendStkIn, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderSendStowage, trace slot OP14.
    ''' </summary>
    Public Function MakeStatusSendStowage(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderSendStowage Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendStowage, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderSendDepart, trace slot OP15.
    ''' </summary>
    Public Function MakeStatusSendDepart(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderSendDepart Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendDepart, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderSendArri, trace slot OP16.
    ''' </summary>
    Public Function MakeStatusSendArri(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderSendArri Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendArri, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderSendUnload, trace slot OP17.
    ''' </summary>
    Public Function MakeStatusSendUnload(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderSendUnload Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendUnload, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderSendUnloadOver, trace slot OP18. It also stamps SvcOrderStock.StockOutDate.
    ''' </summary>
    Public Function MakeStatusSendUnloadOver(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderSendUnloadOver Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            ' Same join as the pick-over stamp, but it fills StockOutDate, again before the status
            ' update.
            strSQL = "Update SvcOrderStock Set StockOutDate='" & G_objService.SB_GetTimeNow() & "' From SvcOrderBill,SvcOrderStock Where SvcOrderBill.OrderStockID=SvcOrderStock.OrderStockID And SvcOrderBill.OrderBillID=" & lMyOrderBillID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendUnloadOver, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderSendSignPart, trace slot OP19.
    ''' </summary>
    Public Function MakeStatusSendSignPart(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderSendSignPart Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendSignPart, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderSendSignAll, trace slot OP20.
    ''' </summary>
    Public Function MakeStatusSendSignAll(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderSendSignAll Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendSignAll, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Target OrderOver, which has no trace slot.
    ''' </summary>
    Public Function MakeStatusOver(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        Dim lOldType As Integer

        strSQL = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            lOldType = G_objService.SB_MyVal(rs.Fields.Item("StatusOrderBillType").Value)
            If lOldType >= SysConst.TMSOrderStatus.OrderOver Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lOldType) & ",不可操作!"
                Return False
            End If
            Return SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderOver, "", False)
        Else
            ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Shared tail of every MakeStatus function. It writes the new status, logs it, then records
    ''' who reached it and when in one numbered column group of SvcOrderOperate. It returns False
    ''' only when the status update fails; the trace update's outcome does not change the result.
    ''' </summary>
    Private Function SubMakeOrderBillStatusChg(ByVal lMyOrderBillID As Integer, ByVal lMyStatus As SysConst.TMSOrderStatus, ByVal strDate As String, ByVal bMakeTrace As Boolean) As Boolean
        Dim strSQL As String

        'Update Order
        strSQL = "Update SvcOrderBill Set StatusOrderBillType=" & lMyStatus & " Where OrderBillID=" & lMyOrderBillID
        ' Logging and the trace are attempted only after the status row update reports success.
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then

            G_MakeLogTMS(G_objService, SysLogType.Log_TMS_OrderBill, "订单状态操作至" & G_objService.CO_ConvertToString(SysConst.AllConstants.CO_TMSOrderStatus, lMyStatus), lMyOrderBillID, -1, -1, -1)

            ' Save Trace
            Dim lFieldNo As Integer

            ' -1 means no trace slot. OrderInit, OrderTransStowage, OrderTransDepart, OrderOver,
            ' OrderCancel and any status not listed keep it. Numbering goes straight from 10
            ' (OrderTransArri) to 11 (OrderLongArriPart) because the two Trans statuses in between
            ' have no slot.
            lFieldNo = -1
            Select Case lMyStatus
                Case SysConst.TMSOrderStatus.OrderInit
                Case SysConst.TMSOrderStatus.OrderCommit
                    lFieldNo = 1
                Case SysConst.TMSOrderStatus.OrderPickStowage
                    lFieldNo = 2
                Case SysConst.TMSOrderStatus.OrderPickDepart
                    lFieldNo = 3
                Case SysConst.TMSOrderStatus.OrderPickArri
                    lFieldNo = 4
                Case SysConst.TMSOrderStatus.OrderPickLoad
                    lFieldNo = 5
                Case SysConst.TMSOrderStatus.OrderPickOver
                    lFieldNo = 6
                Case SysConst.TMSOrderStatus.OrderPickStkIn
                    lFieldNo = 7
                Case SysConst.TMSOrderStatus.OrderLongStowage
                    lFieldNo = 8
                Case SysConst.TMSOrderStatus.OrderLongDepart
                    lFieldNo = 9
                Case SysConst.TMSOrderStatus.OrderTransArri
                    lFieldNo = 10
                Case SysConst.TMSOrderStatus.OrderTransStowage
                Case SysConst.TMSOrderStatus.OrderTransDepart
                Case SysConst.TMSOrderStatus.OrderLongArriPart
                    lFieldNo = 11
                Case SysConst.TMSOrderStatus.OrderLongArriAll
                    lFieldNo = 12
                Case SysConst.TMSOrderStatus.OrderSendStkIn
                    lFieldNo = 13
                Case SysConst.TMSOrderStatus.OrderSendStowage
                    lFieldNo = 14
                Case SysConst.TMSOrderStatus.OrderSendDepart
                    lFieldNo = 15
                Case SysConst.TMSOrderStatus.OrderSendArri
                    lFieldNo = 16
                Case SysConst.TMSOrderStatus.OrderSendUnload
                    lFieldNo = 17
                Case SysConst.TMSOrderStatus.OrderSendUnloadOver
                    lFieldNo = 18
                Case SysConst.TMSOrderStatus.OrderSendSignPart
                    lFieldNo = 19
                Case SysConst.TMSOrderStatus.OrderSendSignAll
                    lFieldNo = 20
                Case SysConst.TMSOrderStatus.OrderOver
                    lFieldNo = -1
                Case SysConst.TMSOrderStatus.OrderCancel
                    lFieldNo = -1
            End Select

            ' The slot number is spliced into the column names. For example, OrderPickArri gives 4
            ' and sets OP4Flag=1, OP4Date=GetDate() and OP4PersonNo to the logged-in person
            ' number, with quotes doubled. The date comes from the database server's clock.
            If lFieldNo >= 1 Then
                strSQL = "Update SvcOrderOperate Set OP" & lFieldNo & "Flag=1,OP" & lFieldNo & "Date=GetDate(),OP" & lFieldNo & "PersonNo='" & Replace(G_objService.LG_GetParaStr(SysConst.LG_Const_NO), "'", "''") & "'"
                ' The SvcOrderOperate row is found through the bill's OrderOperateID, so a bill
                ' not linked to an operate row updates nothing.
                strSQL = strSQL & " From SvcOrderOperate,SvcOrderBill Where SvcOrderOperate.OrderOperateID=SvcOrderBill.OrderOperateID"
                strSQL = strSQL & " And SvcOrderBill.OrderBillID=" & lMyOrderBillID
                G_objService.DB_ExecUpdateSQL(strSQL, False)
            End If
        Else
            ' The service's own error text is passed on, and no log or trace is written for the
            ' failed change.
            ErrorMessage = G_objService.ErrorMessage
            Return False
        End If
        Return True
    End Function
End Class
