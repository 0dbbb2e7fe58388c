' Drives the warehouse inbound and outbound status steps for one order bill id: confirming,
' finishing and undoing them. Each method first rejects ids below 1 and sets strErrorMsg. It then
' loads the bill, either as a SvcOrderBill or as a SvcCBWholeBill that exposes the bill, customer
' and quantity. Forward steps check a flag and pass the change to OverOBL, copying its
' ErrorMessage back on failure. Cancel steps reset the flags with a direct UPDATE and then write
' an access-log row and a service log entry, all through G_objService.
Partial Public Class SvcOrderBill
    Inherits CalvoBex.SysBaseCargo

    
    ''' <summary>
    ''' Undoes a lock. It fails when the loaded bill's MBLCloseFlag is 0, and otherwise clears the
    ''' flag, date and person and logs the change. It also returns True, with nothing changed, when
    ''' the bill cannot be loaded.
    ''' </summary>
    Public Function MakeWMSInConfirmCancel(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim strContent As String
        Dim strDep1No As String
        Dim objSvcOrderBill As SvcOrderBill
        Dim sSNAccessSQL As String
        strSQL = ""
        strContent = ""
        strDep1No = ""
        sSNAccessSQL = ""
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Return False
        End If
        objSvcOrderBill = New SvcOrderBill
        objSvcOrderBill.SetService(G_objService)
        If objSvcOrderBill.LoadFromDB(lMyOrderBillID) Then
            ' Only a flag of exactly 0 is rejected here. The UPDATE below matches only
            ' MBLCloseFlag=1, so any other nonzero value passes this check and changes no row, yet
            ' both log entries are still written.
            If objSvcOrderBill.MBLCloseFlag = 0 Then
                strErrorMsg = "托单号：" & objSvcOrderBill.OrderBillCode & "未锁单，不用取消！"
                Return False
            End If
            strSQL = strSQL & "Update SvcOrderBill Set MBLCloseFlag=0,MBLCloseDate='1900-01-01',MBLClosePersonNo='' Where MBLCloseFlag=1 And (OrderBillID=" & lMyOrderBillID & ")" & vbCrLf
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            ' The same text, the caption from DB_GetFieldCaption(1045) plus a fixed cancel suffix,
            ' feeds both the access-log row and LG_WriteToLog.
            strContent = G_objService.DB_GetFieldCaption(1045) & ":取消锁单" & vbCrLf
            ' The action code 301 goes with bill codes taken from this instance's own fields, not
            ' from objSvcOrderBill, so the log carries whatever this object currently holds.
            sSNAccessSQL = GetAccLogSQL(G_objService, lMyOrderBillID, 301, strContent, strOrderBillCode, strDRCode, strSubOrderBillCode, strOPNo, 1, 0, "", "")
            G_objService.DB_ExecUpdateSQL(sSNAccessSQL, False)
            G_objService.LG_WriteToLog(strContent, lMyOrderBillID)
        End If
        Return True
    End Function

    

    ''' <summary>
    ''' Marks the bill finished by calling OverOBL with 2 as its first argument. A bill whose
    ''' OverFlag is already above 0 is refused, and a load or OverOBL failure copies that object's
    ''' ErrorMessage into strErrorMsg.
    ''' </summary>
    Public Function MakeWMSInOver(ByVal lMyOrderBillID As Integer) As Boolean
        Dim objCBWholeBill As SvcCBWholeBill
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Return False
        End If
        objCBWholeBill = New SvcCBWholeBill
        objCBWholeBill.SetService(G_objService)
        If objCBWholeBill.LoadFromDB(lMyOrderBillID) Then
            If objCBWholeBill.Obj_OrderBill.OverFlag > 0 Then
                strErrorMsg = "已完成，不可重复操作！"
                Return False
            End If
            If objCBWholeBill.Obj_OrderBill.OverOBL(2, 1, CStr(lMyOrderBillID), "1900-01-01") Then
                Return True
            Else
                strErrorMsg = objCBWholeBill.Obj_OrderBill.ErrorMessage
                Return False
            End If
        Else
            strErrorMsg = objCBWholeBill.ErrorMessage
            Return False
        End If
    End Function

    ''' <summary>
    ''' Undoes finishing by resetting OverFlag, OverDate and OverPersonNo where OverFlag=1, then
    ''' logs with caption 1048 and action code 302. Unlike the lock cancel, the flag is not checked
    ''' first, so a bill that is not finished still gets log entries and True.
    ''' </summary>
    Public Function MakeWMSInOverCancel(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim strContent As String
        Dim strDep1No As String
        Dim objSvcOrderBill As SvcOrderBill
        Dim sSNAccessSQL As String
        strSQL = ""
        strContent = ""
        strDep1No = ""
        sSNAccessSQL = ""
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Return False
        End If
        objSvcOrderBill = New SvcOrderBill
        objSvcOrderBill.SetService(G_objService)
        If objSvcOrderBill.LoadFromDB(lMyOrderBillID) Then
            strSQL = strSQL & "Update SvcOrderBill Set OverFlag=0,OverDate='1900-01-01',OverPersonNo='' Where OverFlag=1 And (OrderBillID=" & lMyOrderBillID & ")" & vbCrLf
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            strContent = G_objService.DB_GetFieldCaption(1048) & ":取消完成" & vbCrLf
            sSNAccessSQL = GetAccLogSQL(G_objService, lMyOrderBillID, 302, strContent, strOrderBillCode, strDRCode, strSubOrderBillCode, strOPNo, 1, 0, "", "")
            G_objService.DB_ExecUpdateSQL(sSNAccessSQL, False)
            G_objService.LG_WriteToLog(strContent, lMyOrderBillID)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Confirms an outbound bill only after three gates pass: it is not already locked, its items
    ''' match the ExpressID 10 rows, and its stock stays above the customer's floor. Only then does
    ''' it call OverOBL with 1 as the first argument.
    ''' </summary>
    Public Function MakeWMSOutConfirm(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rsTemp As ADODB.Recordset
        Dim objvalue As Object
        Dim mco_Cus As SvcCustomer
        Dim objCBWholeBill As SvcCBWholeBill
        Dim objMTCus As MTObject
        Dim dbCPreStockQty As Decimal

        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Return False
        End If
        objCBWholeBill = New SvcCBWholeBill
        objCBWholeBill.SetService(G_objService)
        If objCBWholeBill.LoadFromDB(lMyOrderBillID) Then
            If objCBWholeBill.Obj_OrderBill.MBLCloseFlag > 0 Then
                strErrorMsg = "已审核，不可重复操作！"
                Return False
            End If


            '判断是否和复核的是一致的
            strSQL = "select count(*),PackageName,OutPreItemQty,OutPrePackageQty,OutPreItemCargoNo,OutPreItemCodeNo,OutPreItemHSCode from WMSOutPreItem where WMSOutPreItem.ExpressID<>10 and OrderBillid=" & lMyOrderBillID
            strSQL = strSQL & " group by OutPreItemCargoNo,OutPreItemQty,OutPreItemCodeNo,OutPreItemHSCode,PackageName,OutPreItemQty,OutPrePackageQty except "
            strSQL = strSQL & " select count(*),PackageName,OutPreItemQty,OutPrePackageQty,OutPreItemCargoNo,OutPreItemCodeNo,OutPreItemHSCode from WMSOutPreItem where WMSOutPreItem.ExpressID=10 and OrderBillid=" & lMyOrderBillID
            strSQL = strSQL & "  group by OutPreItemCargoNo,OutPreItemQty,OutPreItemCodeNo,OutPreItemHSCode,PackageName,OutPreItemQty,OutPrePackageQty"
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not rsTemp.EOF Then
                strErrorMsg = "与复核信息不一致，不能审核通过！"
                Return False
            End If
            objMTCus = New MTObject
            objMTCus.SetService(G_objService)
            ' The stock floor applies only when an MTObject loads for the customer number and its
            ' FreeStockDays is above 0. Otherwise the check is skipped.
            If objMTCus.LoadFromDB(objCBWholeBill.Obj_Customer.CustomerNo) AndAlso objMTCus.FreeStockDays > 0 Then
                dbCPreStockQty = 0
                ' Sums the unallocated quantity over every confirmed inbound item of this
                ' customer, across all of its inbound bills.
                strSQL = "Select SUM(InItemQty-InItemAllocateQty) AS StkQty From WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInMain.ConfirmFlag=1 And WMSInMain.InCustomerNo='" & G_objService.SB_FormatSQLString(objCBWholeBill.Obj_Customer.CustomerNo) & "'"
                rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
                If Not rsTemp.EOF Then
                    dbCPreStockQty = G_objService.SB_MyVal(rsTemp.Fields("StkQty").Value)
                End If
                ' For example, stock 50000 and QuantityCount 10000 give (50000-10000)/1000 = 40.
                ' With FreeStockDays 30 the check passes; with 50 it fails.
                If (dbCPreStockQty - objCBWholeBill.Obj_Quantity.QuantityCount) / 1000 < objMTCus.FreeStockDays Then
                    strErrorMsg = "当前可配库存已经小于保底库存，审核未通过！"
                    Return False
                End If
            End If
            If objCBWholeBill.Obj_OrderBill.OverOBL(1, 1, CStr(lMyOrderBillID), "1900-01-01") Then
                Return True
            Else
                strErrorMsg = objCBWholeBill.Obj_OrderBill.ErrorMessage
                Return False
            End If
        Else
            strErrorMsg = objCBWholeBill.ErrorMessage
            Return False
        End If

    End Function
    Public Function MakeWMSOutConfirmCancel(ByVal lMyOrderBillID As Integer) As Boolean
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same steps as MakeWMSInOver, including the OverflOBL first argument of 2, so both directions
    ''' finish a bill in the same way.
    ''' </summary>
    Public Function MakeWMSOutOver(ByVal lMyOrderBillID As Integer) As Boolean
        Dim objCBWholeBill As SvcCBWholeBill
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Return False
        End If
        objCBWholeBill = New SvcCBWholeBill
        objCBWholeBill.SetService(G_objService)
        If objCBWholeBill.LoadFromDB(lMyOrderBillID) Then
            If objCBWholeBill.Obj_OrderBill.OverFlag > 0 Then
                strErrorMsg = "已完成，不可重复操作！"
                Return False
            End If
            If objCBWholeBill.Obj_OrderBill.OverOBL(2, 1, CStr(lMyOrderBillID), "1900-01-01") Then
                Return True
            Else
                strErrorMsg = objCBWholeBill.Obj_OrderBill.ErrorMessage
                Return False
            End If
        Else
            strErrorMsg = objCBWholeBill.ErrorMessage
            Return False
        End If

    End Function
    ''' <summary>
    ''' Same reset and logging as MakeWMSInOverCancel, with caption 1048 and action code 302, so
    ''' inbound and outbound finish cancels write identical log entries.
    ''' </summary>
    Public Function MakeWMSOutOverCancel(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim strContent As String
        Dim strDep1No As String
        Dim objSvcOrderBill As SvcOrderBill
        Dim sSNAccessSQL As String
        strSQL = ""
        strContent = ""
        strDep1No = ""
        sSNAccessSQL = ""
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Return False
        End If
        objSvcOrderBill = New SvcOrderBill
        objSvcOrderBill.SetService(G_objService)
        If objSvcOrderBill.LoadFromDB(lMyOrderBillID) Then
            strSQL = strSQL & "Update SvcOrderBill Set OverFlag=0,OverDate='1900-01-01',OverPersonNo='' Where OverFlag=1 And (OrderBillID=" & lMyOrderBillID & ")" & vbCrLf
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            strContent = G_objService.DB_GetFieldCaption(1048) & ":取消完成" & vbCrLf
            sSNAccessSQL = GetAccLogSQL(G_objService, lMyOrderBillID, 302, strContent, strOrderBillCode, strDRCode, strSubOrderBillCode, strOPNo, 1, 0, "", "")
            G_objService.DB_ExecUpdateSQL(sSNAccessSQL, False)
            G_objService.LG_WriteToLog(strContent, lMyOrderBillID)
        End If
        Return True
    End Function
End Class
