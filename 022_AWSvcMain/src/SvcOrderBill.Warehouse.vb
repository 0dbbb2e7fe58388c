' Drives the warehouse stage changes of one order bill: inbound completion, outbound review,
' outbound completion, and their cancellations. Each action first rejects an ID below 1 and then
' loads the bill. The forward actions load it as a SvcCBWholeBill, refuse when the relevant flag
' is already set, and hand the change to OverOBL. The cancellations load a plain SvcOrderBill,
' reset the completion columns with direct SQL, and write an account-log row and a log entry.
' Failures put their text in the shared strErrorMsg field and return False, so callers read that
' field after a False result.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.modPublic
Imports AWSvcMain.modOrderBill
Imports AWSvcMain.modSysLog

Partial Public Class SvcOrderBill
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Returns True only when the bill loads, its OverFlag is not positive, and OverOBL succeeds.
    ''' OverOBL gets mode 2 here, the same arguments MakeWMSOutOver passes.
    ''' </summary>
    Public Function MakeWMSInOver(lMyOrderBillID As Integer) As Boolean
        '对货物，完成入库
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Return False
        End If
        Dim objOrderBill As SvcCBWholeBill
        objOrderBill = New SvcCBWholeBill
        objOrderBill.SetService(G_objService)
        If objOrderBill.LoadFromDB(lMyOrderBillID) Then
            If objOrderBill.Obj_OrderBill.OverFlag > 0 Then
                strErrorMsg = "已完成，不可重复操作！"
                Return False
            Else
                If objOrderBill.Obj_OrderBill.OverOBL(2,
                                                      1,
                                                      lMyOrderBillID, "1900-01-01") Then
                    Return True
                Else
                    strErrorMsg = objOrderBill.Obj_OrderBill.ErrorMessage
                    Return False
                End If
            End If
        Else
            strErrorMsg = objOrderBill.ErrorMessage
            Return False
        End If
    End Function
    ''' <summary>
    ''' The bill is loaded only to confirm it exists and to read its codes for the log row. No
    ''' OverFlag check is made in code; the Where clause limits the reset to a row whose OverFlag is
    ''' 1.
    ''' </summary>
    Public Function MakeWMSInOverCancel(lMyOrderBillID As Integer) As Boolean
        '对货物，取消完成入库
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Return False
        End If
        Dim strSQL As String
        strSQL = ""
        Dim objOrderBill As SvcOrderBill
        Dim strMsg As String
        strMsg = ""
        Dim strLog As String
        strLog = ""
        objOrderBill = New SvcOrderBill
        objOrderBill.SetService(G_objService)
        If objOrderBill.LoadFromDB(lMyOrderBillID) Then
            ' OverDate goes back to 1900-01-01, the same literal the forward actions pass to
            ' OverOBL, and OverPersonNo is emptied along with the flag.
            strSQL = strSQL & "Update SvcOrderBill Set OverFlag=0,OverDate='1900-01-01',OverPersonNo=''"
            strSQL = strSQL & " Where OverFlag=1 And (OrderBillID=" & lMyOrderBillID & ")" & vbCrLf
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = False Then
                strErrorMsg = "取消完成失败！"
                Return False
            End If
            strLog = G_objService.DB_GetFieldCaption(1048) & ":取消完成" & vbCrLf
            ' GetAccLogSQL builds the account-log statement with action code 302 and the bill's
            ' codes. Its execution result is not checked, so a failed log write still ends in
            ' True.
            strMsg = GetAccLogSQL(
                    G_objService, lMyOrderBillID, 302, strLog,
                    objOrderBill.strOrderBillCode, objOrderBill.strDRCode, objOrderBill.strSubOrderBillCode, objOrderBill.strOPNo, 1D, 0, "", ""
                )
            G_objService.DB_ExecUpdateSQL(strMsg, False)
            G_objService.LG_WriteToLog(strLog, lMyOrderBillID)
        Else
            strErrorMsg = objOrderBill.ErrorMessage
            Return False
        End If
        ' A bill that does not load returns False, and nothing is reset or logged.
        Return True
    End Function


    ''' <summary>
    ''' Outbound review runs three gates in order: MBLCloseFlag must not be set, the bill's
    ''' WMSOutPreItem groups with ExpressID other than 10 must each match a group with ExpressID 10,
    ''' and the customer's free stock must stay above its floor. Only then does OverOBL run.
    ''' </summary>
    Public Function MakeWMSOutConfirm(lMyOrderBillID As Integer) As Boolean
        '对货物，完成出库---审核
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Return False
        End If
        Dim objOrderBill As SvcCBWholeBill
        objOrderBill = New SvcCBWholeBill
        objOrderBill.SetService(G_objService)
        If objOrderBill.LoadFromDB(lMyOrderBillID) Then
            If objOrderBill.Obj_OrderBill.MBLCloseFlag > 0 Then
                strErrorMsg = "已审核，不可重复操作！"
                Return False
            Else


                Dim strSQL As String
                ' Both halves group the bill's rows by cargo number, quantity, code, HS code,
                ' package name and package quantity, with a row count. EXCEPT keeps any
                ' ExpressID<>10 group that has no identical ExpressID=10 group, count included.
                ' For example, three rows of one cargo with quantity 5 on one side against two on
                ' the other give counts 3 and 2, so the group survives and the review is refused.
                ' Groups found only on the ExpressID=10 side cause no refusal.
                strSQL = "select count(*),PackageName,OutPreItemQty,OutPrePackageQty,OutPreItemCargoNo,OutPreItemCodeNo,OutPreItemHSCode" &
                         " from WMSOutPreItem where WMSOutPreItem.ExpressID<>10 and OrderBillid=" & lMyOrderBillID
                strSQL = strSQL & " group by OutPreItemCargoNo,OutPreItemQty,OutPreItemCodeNo,OutPreItemHSCode,PackageName,OutPreItemQty,OutPrePackageQty except "
                strSQL = strSQL &
                         " select count(*),PackageName,OutPreItemQty,OutPrePackageQty,OutPreItemCargoNo,OutPreItemCodeNo,OutPreItemHSCode" &
                         " from WMSOutPreItem where WMSOutPreItem.ExpressID=10 and OrderBillid=" & lMyOrderBillID
                strSQL = strSQL & "  group by OutPreItemCargoNo,OutPreItemQty,OutPreItemCodeNo,OutPreItemHSCode,PackageName,OutPreItemQty,OutPrePackageQty"

                Dim rsTmp As Recordset
                rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
                ' Any returned row means a mismatch, so only EOF passes. The recordset is closed
                ' on both paths before it is reused below.
                If Not rsTmp.EOF Then
                    rsTmp.Close()
                    strErrorMsg = "与复核信息不一致，不能审核通过！"
                    Return False
                End If
                rsTmp.Close()

                '冻结的保底库存
                Dim objTmpO As MTObject
                objTmpO = New MTObject
                objTmpO.SetService(G_objService)
                ' The stock floor applies only when an MTObject loads for the bill's customer and
                ' its FreeStockDays is positive; otherwise the check is skipped.
                If objTmpO.LoadFromDB(objOrderBill.Obj_Customer.CustomerNo) Then
                    If objTmpO.FreeStockDays > 0 Then
                        Dim dblTmp As Decimal = 0
                        ' Sums unallocated quantity over this customer's confirmed inbound lines.
                        ' With no GROUP BY, the aggregate yields a single row.
                        strSQL =
                            "Select SUM(InItemQty-InItemAllocateQty) AS StkQty From WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInMain.ConfirmFlag=1 And WMSInMain.InCustomerNo='" &
                            G_objService.SB_FormatSQLString(objOrderBill.Obj_Customer.CustomerNo) & "'"
                        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
                        If Not rsTmp.EOF Then dblTmp = G_objService.SB_MyVal(rsTmp.Fields("StkQty").Value)
                        rsTmp.Close()
                        ' Stock left after this bill, divided by 1000, is compared with
                        ' FreeStockDays. With 50000 in stock, a bill of 20000 and FreeStockDays
                        ' 40, the result is (50000-20000)/1000 = 30, which is below 40, so the
                        ' review is refused. With 60000 in stock the result is 40 and the review
                        ' passes.
                        If (dblTmp - CDec(objOrderBill.Obj_Quantity.QuantityCount)) / 1000 < CDec(objTmpO.FreeStockDays) Then
                            strErrorMsg = "当前可配库存已经小于保底库存，审核未通过！"
                            Return False
                        End If
                    End If
                End If

                ' Mode 1 here against mode 2 in the completion methods, after a test of
                ' MBLCloseFlag rather than OverFlag.
                If objOrderBill.Obj_OrderBill.OverOBL(1,
                                                      1,
                                                      lMyOrderBillID, "1900-01-01") Then
                    Return True
                Else
                    strErrorMsg = objOrderBill.Obj_OrderBill.ErrorMessage
                    Return False
                End If
            End If
        Else
            strErrorMsg = objOrderBill.ErrorMessage
            Return False
        End If
    End Function

    Public Function MakeWMSOutConfirmCancel(lMyOrderBillID As Integer) As Boolean
        '对货物，完成出库取消--审核取消
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same steps and OverOBL arguments as MakeWMSInOver, rejected once OverFlag is positive.
    ''' </summary>
    Public Function MakeWMSOutOver(lMyOrderBillID As Integer) As Boolean
        '对货物，完成出库---完成
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Return False
        End If
        Dim objOrderBill As SvcCBWholeBill
        objOrderBill = New SvcCBWholeBill
        objOrderBill.SetService(G_objService)
        If objOrderBill.LoadFromDB(lMyOrderBillID) Then
            If objOrderBill.Obj_OrderBill.OverFlag > 0 Then
                strErrorMsg = "已完成，不可重复操作！"
                Return False
            Else
                If objOrderBill.Obj_OrderBill.OverOBL(2,
                                                      1,
                                                      lMyOrderBillID, "1900-01-01") Then
                    Return True
                Else
                    strErrorMsg = objOrderBill.Obj_OrderBill.ErrorMessage
                    Return False
                End If
            End If
        Else
            strErrorMsg = objOrderBill.ErrorMessage
            Return False
        End If
    End Function

    ''' <summary>
    ''' Identical to MakeWMSInOverCancel down to the log text and action code 302, so the log does
    ''' not show which of the two cancellations ran.
    ''' </summary>
    Public Function MakeWMSOutOverCancel(lMyOrderBillID As Integer) As Boolean
        '对货物，完成出库取消---完成取消
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Return False
        End If
        Dim strSQL As String
        strSQL = ""
        Dim objOrderBill As SvcOrderBill
        Dim strMsg As String
        strMsg = ""
        Dim strLog As String
        strLog = ""
        objOrderBill = New SvcOrderBill
        objOrderBill.SetService(G_objService)
        If objOrderBill.LoadFromDB(lMyOrderBillID) Then
            strSQL = strSQL & "Update SvcOrderBill Set OverFlag=0,OverDate='1900-01-01',OverPersonNo=''"
            strSQL = strSQL & " Where OverFlag=1 And (OrderBillID=" & lMyOrderBillID & ")" & vbCrLf
            ' An update failure returns before any log row or log entry is written.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = False Then
                strErrorMsg = "取消完成失败！"
                Return False
            End If
            strLog = G_objService.DB_GetFieldCaption(1048) & ":取消完成" & vbCrLf
            strMsg = GetAccLogSQL(
                    G_objService, lMyOrderBillID, 302, strLog,
                    objOrderBill.strOrderBillCode, objOrderBill.strDRCode, objOrderBill.strSubOrderBillCode, objOrderBill.strOPNo, 1D, 0, "", ""
                )
            G_objService.DB_ExecUpdateSQL(strMsg, False)
            G_objService.LG_WriteToLog(strLog, lMyOrderBillID)
        Else
            strErrorMsg = objOrderBill.ErrorMessage
            Return False
        End If
        Return True
    End Function

End Class
