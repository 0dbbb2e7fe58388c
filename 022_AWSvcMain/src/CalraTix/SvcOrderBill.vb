' Groups a master bill's unassigned fees into accounts, merges several master bills into one
' consolidated bill, spreads house-bill quantities over container bills, and locks a bill for
' warehouse-in confirmation. The methods share the private fields below with the rest of the
' partial class, and run all SQL through G_objService. Every helper object (SvcAccount,
' SvcOrderFee, SvcCBWholeBill, SvcConDetail) is handed that service with SetService before use.
' Failures are reported by setting strErrorMsg and returning -1, False or 0, so callers should
' read strErrorMsg after such a return.
Option Strict Off
Option Explicit On

Imports AWSvcMain
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Namespace Global.CalraTix
Partial Public Class SvcOrderBill
    Inherits SysBaseCargo

    ''' <summary>
    ''' Text of the last failure, filled either from ErrorToString in an error handler or from a
    ''' fixed message; it is not cleared on success.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Transport mode; SetCarrierByAirCarrierCode acts only when it equals 1, and CombineOBL reads
    ''' it after LoadFromDB to type the new consolidated bill.
    ''' </summary>
    Private lAirSeaType As Integer
    Private lImExType As Integer
    ''' <summary>
    ''' Passed to IsPartType in CombineOBL to decide whether a detached bill's HBillID is reset.
    ''' </summary>
    Private lWholePartType As Integer
    ''' <summary>
    ''' Voyage, carrier number and air carrier code are read and filled together by
    ''' SetCarrierByAirCarrierCode.
    ''' </summary>
    Private strVoyage As String
    Private strCarrierNo As String
    Private strAirCarrierCode As String

    '按照公司代码自动生成子帐号，如果已经有相同帐号类型、相同帐号对象的子帐号，则返回已有的子帐号ID,==============================
    '如果没有，则按照指定的帐号类型、帐号对象，建立一个子帐号，放入相同对象的费用，并返回新的子帐号ID=====================
    Private Function OrderBillMakingAccountQuareVia(Optional ByVal lCurrOrderBillID As Integer = -1, Optional ByVal AttachstrSQL As String = "") As Integer
        ' Rows are read sorted by AccountType then FeeObjectNo, so each type/object group is
        ' contiguous and one account is opened per group. Every fee is converted to the account
        ' currency and linked to it. Only the last account's ID is returned, or -1 on an error.
        Dim objAccount As SvcAccount
        Dim objOrderFee As SvcOrderFee
        Dim rs1 As Recordset
        Dim strSign As String
        Dim strSQL As String
        Dim lMyAccountID As Integer

        On Error GoTo OrderBillMakingAccountQuareVia_ERR


        lMyAccountID = -1
        ' Only fees still without an account (AccountID < 0) are taken. The *= join is a left
        ' outer join, so a fee with no MTObject row still appears with an empty name. TaxAmount is
        ' in the sort but not in the group key, so a group takes the tax rate of its first row.
        ' Example: rows (1,A,0),(1,A,6),(2,A,0) give two accounts, type 1/A with rate 0 and type
        ' 2/A.
        strSQL = "Select " & _
            "SvcOrderFee.OrderFeeID," & _
            "SvcOrderFee.AccountType," & _
            "SvcOrderFee.FeeObjectNo," & _
            "SvcOrderFee.HBillID," & _
            "MTObject.ObjectNameC," & _
            "SvcOrderFee.TaxAmount " & _
            "From SvcOrderFee,MTObject " & _
            "Where (SvcOrderFee.OrderBillID=" & lCurrOrderBillID & ") And (AccountID < 0) " & _
            "And SvcOrderFee.FeeObjectNo *= MTObject.ObjectNo " & _
            "Order By AccountType,FeeObjectNo,CurrencyType,TaxAmount"
        ' An extra condition from the caller is merged in to narrow which fees are grouped.
        If AttachstrSQL <> "" Then
            strSQL = G_objService.SB_AddSQLString(strSQL, AttachstrSQL)
        End If
        rs1 = G_objService.DB_ExecSelectSQL(strSQL, False)

        objAccount = New SvcAccount
        objAccount.SetService(G_objService)

        objOrderFee = New SvcOrderFee
        objOrderFee.SetService(G_objService)

        ' -5 acts as a starting key so the first row opens an account, unless a fee itself carries
        ' type -5.
        objAccount.AccountType = -5

        strSign = "001"
        lMyAccountID = -1
        While rs1.EOF = False
            ' Despite its name, lMyAccountID holds the first row's HBillID, and it is written onto
            ' every finished account whose HBillID differs.
            If lMyAccountID < 0 Then
                lMyAccountID = G_objService.SB_MyVal((rs1("HBillID").Value))
            End If
            ' A change in type or object closes the current account and opens the next one.
            If (Val(rs1("AccountType").Value) <> objAccount.AccountType) Or (G_objService.SB_MyTrim((rs1("FeeObjectNo").Value)) <> objAccount.AccountObjectNo) Then
                ' The ObjStatus test skips the object while it is still in its new state, so only
                ' a real, finished account is patched and checked.
                If objAccount.ObjStatus <> SysObjStatusConstants.SysObjStatusNew And objAccount.HBillID <> lMyAccountID Then
                    G_objService.DB_ExecSelectSQL("Update SvcAccount Set HBillID=" & lMyAccountID & " Where AccountID=" & objAccount.AccountID, False)
                End If
                If objAccount.ObjStatus <> SysObjStatusConstants.SysObjStatusNew Then
                    objAccount.CheckAccountTotalFee(objAccount.AccountID)
                End If
                objAccount.ClearData(False)

                objAccount.OrderBillID = lCurrOrderBillID
                objAccount.HBillID = G_objService.SB_MyVal(rs1("HBillID").Value)
                objAccount.AccountType = G_objService.SB_MyVal(rs1("AccountType").Value)
                objAccount.AccountObjectNo = G_objService.SB_MyTrim(rs1("FeeObjectNo").Value)
                objAccount.ObjectName = G_objService.SB_MyTrim(rs1("ObjectNameC").Value)
                objAccount.TaxRate = G_objService.SB_MyTrim(rs1("TaxAmount").Value)
                objAccount.MakingDate = Today
                objAccount.MakingPersonNo = G_objService.LG_GetParaStr(101)
                objAccount.LatestDate = Today
                objAccount.LatestPersonNo = G_objService.LG_GetParaStr(101)
                objAccount.DepartmentNo = G_objService.LG_GetParaStr(100)
                ' Account type 1 uses currency type 1 and every other type uses 0; each fee is
                ' converted into that currency when it is attached.
                If objAccount.AccountType = 1 Then
                    objAccount.CurrencyType = 1
                Else
                    objAccount.CurrencyType = 0
                End If
                objAccount.SaveToDB()
            End If
            ' Once saved with the account's ID, the fee no longer matches the AccountID < 0 filter
            ' on a later call, as long as that ID is not negative.
            objOrderFee.ConvertCurrency(objAccount.CurrencyType, G_objService.SB_MyVal(rs1("OrderFeeID").Value))
            objOrderFee.AccountID = objAccount.AccountID
            objOrderFee.SaveToDB()
            rs1.MoveNext()
        End While
        ' Closes the last group, which the loop never reaches because key changes are only
        ' detected on the following row.
        If objAccount.ObjStatus <> SysObjStatusConstants.SysObjStatusNew And objAccount.HBillID <> lMyAccountID Then
            Dim cmdUpd As New ADODB.Command
            cmdUpd.ActiveConnection = G_objService.DBConnection
            cmdUpd.CommandText = "Update SvcAccount Set HBillID=? Where AccountID=?"
            cmdUpd.Parameters.Append(cmdUpd.CreateParameter("@HBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lMyAccountID))
            cmdUpd.Parameters.Append(cmdUpd.CreateParameter("@AccountID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objAccount.AccountID))
            cmdUpd.Execute()
        End If
        If objAccount.ObjStatus <> SysObjStatusConstants.SysObjStatusNew Then
            objAccount.CheckAccountTotalFee(objAccount.AccountID)
        End If
        OrderBillMakingAccountQuareVia = objAccount.AccountID
        Exit Function

' Accounts and fees saved before the error stay in the database; only the return value signals
' failure.
OrderBillMakingAccountQuareVia_ERR:
        strErrorMsg = ErrorToString()
        OrderBillMakingAccountQuareVia = -1
    End Function

    ''' <summary>
    ''' Runs only for air shipments (type 1) that have an air carrier code but no carrier number. It
    ''' looks the code up in MTObject.StandarCode, takes ObjectNo as the carrier number, and fills
    ''' the voyage from RemberCode only if the voyage is still empty. Example: code set, carrier
    ''' empty, voyage empty gives both filled. If a carrier number is already set, nothing is
    ''' queried.
    ''' </summary>
    Private Sub SetCarrierByAirCarrierCode()
        Dim rs1 As Recordset

        If Len(strAirCarrierCode) > 0 And Len(strCarrierNo) = 0 And lAirSeaType = 1 Then
            ' Single quotes are doubled so the code stays one SQL literal; only the first matching
            ' row is used.
            rs1 = G_objService.DB_ExecSelectSQL("Select * From MTObject Where StandarCode='" & Replace(strAirCarrierCode, "'", "''") & "'", False)
            If rs1.EOF = False Then
                strCarrierNo = G_objService.SB_MyTrim(rs1("ObjectNo").Value)
                If Len(strVoyage) = 0 Then
                    Voyage = G_objService.SB_MyTrim(rs1("RemberCode").Value)
                End If
            End If
        End If
    End Sub

    '这是一个修复数据的办法，传入的是一个要修复的内容的ID===============================================================
    Private Function AutoFix(ByVal lFixType As Integer) As Boolean
        AutoFix = False
        Exit Function

    End Function

    '将一些主单合并起来，产生一个集合单。===========================================================================
    '不能合并有帐的公共主单
    Function CombineOBL(ByVal strOBLIDs As String) As Integer
        ' Validates the list in order: count, characters, same transport and im/ex type, no
        ' account, not settled. It then detaches each bill's house bills, creates one consolidated
        ' bill with WholePartType 1, moves attachments onto it, deletes the old bills and
        ' reattaches the house bills. It returns the new OrderBillID, or -1.
        Dim I As Integer
        Dim lOBillID As Integer
        Dim lNewAirSeaType As Integer
        Dim lNewImExType As Integer
        Dim rs As Recordset
        Dim rsHBL As Recordset
        Dim lOBLCount As Integer
        Dim SQLSTR As String
        Dim objCBIBill As SvcCBWholeBill
        Dim strDetailID As String
        Dim strTemp As String
        Dim strHBLIDs As String
        Dim strDoneIDs As String

        CombineOBL = -1
        lOBLCount = G_objService.SB_SeperateGetCount(strOBLIDs, ",")
        If lOBLCount < 1 Then
            strErrorMsg = "应该至少有一个主单ID号!"
            CombineOBL = -1
            Exit Function
        End If

        ' The list is spliced straight into IN (...) clauses, so only digits, commas, spaces and
        ' minus signs pass. "12,15" is accepted and "12;15" is rejected.
        If strOBLIDs Like "*[!0-9, -]*" Then
            strErrorMsg = "主单ID号格式错误！"
            CombineOBL = -1
            Exit Function
        End If

        '检查运输方式
        SQLSTR = "Select AirSeaType,ImExType" & _
            " from SvcOrderBill Where OrderBillID in (" & strOBLIDs & ") Group By AirSeaType,ImExType"
        ' Group By returns one row per distinct type pair, so more than one row means the bills
        ' mix transport or import/export types.
        rs = G_objService.DB_ExecSelectSQL(SQLSTR, False)
        If Not rs.EOF Then
            If rs.RecordCount > 1 Then
                strErrorMsg = "部分主单的运输方式、进出口方式不同，不能合并！"
                CombineOBL = -1
                Exit Function
            End If
        End If

        '检查是否有总帐
        SQLSTR = "Select AccountID" & _
            " from SvcAccount Where OrderBillID in (" & strOBLIDs & ")"
        ' Any account on any listed bill blocks the whole merge.
        rs = G_objService.DB_ExecSelectSQL(SQLSTR, False)
        If Not rs.EOF Then
            strErrorMsg = "主单已开票，不能合并！"
            CombineOBL = -1
            Exit Function
        End If

        '检查是否有已锁单的
        SQLSTR = "Select OrderBillCode From SvcOrderBill Where OverFlag=1 And OrderBillID in (" & strOBLIDs & ")"
        ' The message names only the first settled bill found.
        rs = G_objService.DB_ExecSelectSQL(SQLSTR, False)
        If Not rs.EOF Then
            strErrorMsg = "主单" & G_objService.SB_MyTrim(rs("OrderBillCode").Value) & "已结算，不能合并！"
            CombineOBL = -1
            Exit Function
        End If

        '先将所有的子分单从主单上分离
        strTemp = ""
        strDoneIDs = ""
        ' Each bill's HBillIDs are collected as "id,id,". A bill counts as done, and its IDs join
        ' strTemp, only if it loads and RemoveHBL succeeds. Bills that fail stay as they are and
        ' are neither moved nor deleted below.
        For I = 1 To lOBLCount
            lOBillID = G_objService.SB_SeperateGetItem(strOBLIDs, I, ",")
            strHBLIDs = ""
            rsHBL = G_objService.DB_ExecSelectSQL("Select HBillID from SvcHBill Where OrderBillID=" & lOBillID, False)
            Do While rsHBL.EOF = False
                strHBLIDs = strHBLIDs & rsHBL("HBillID").Value & ","
                rsHBL.MoveNext()
            Loop
            Call ClearData(False)
            If LoadFromDB(lOBillID) Then
                If I = 1 Then
                    lNewAirSeaType = lAirSeaType
                    lNewImExType = lImExType
                End If
                ' The bill's DRCode is copied into MBLCode on its house bills before they are
                ' detached.
                If DRCode <> "" Then
                    G_objService.DB_ExecUpdateSQL("Update SvcHBill Set MBLCode='" & Replace(DRCode, "'", "''") & "' Where OrderBillID=" & lOBillID, False)
                End If
                If RemoveHBL(strHBLIDs) Then
                    '集货的运输单不回到主单因为已经删除
                    If IsPartType(lWholePartType) = False Then
                        ' For bills that are not a part type, the master's own HBillID is reset to
                        ' -1.
                        G_objService.DB_ExecUpdateSQL("Update SvcOrderBill Set HBillID=-1 Where OrderBillID=" & lOBillID, False)
                    End If
                    strTemp = strTemp & strHBLIDs
                    strDoneIDs = strDoneIDs & lOBillID & ","
                End If
            End If
        Next

        '再将所有已分离出来的分单添加到公共主单中去
        Call ClearData(False)

        ' The new bill takes the transport and im/ex types captured from the first listed bill,
        ' which the earlier Group By check made common to all.
        objCBIBill = New SvcCBWholeBill
        objCBIBill.SetService(G_objService)
        objCBIBill.Obj_OrderBill.AirSeaType = lNewAirSeaType
        objCBIBill.Obj_OrderBill.ImExType = lNewImExType
        objCBIBill.Obj_OrderBill.WholePartType = 1
        objCBIBill.Obj_OrderBill.MakingDate = G_objService.SB_GetTimeNow()
        objCBIBill.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objCBIBill.Obj_OrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
        If objCBIBill.SaveToDB Then
            '将所有主单上的附属对象更改
            For I = 1 To lOBLCount
                lOBillID = G_objService.SB_SeperateGetItem(strOBLIDs, I, ",")
                ' The leading comma keeps one ID from matching inside another. With strDoneIDs
                ' "11,5,", searching ",1," in ",11,5," finds nothing, so bill 1 is skipped.
                If InStr("," & strDoneIDs, "," & lOBillID & ",") = 0 Then Continue For
                'SvcOrderCustomDoc
                strDetailID = "Update SvcOrderCustomDoc Set OrderBillID=" & objCBIBill.Obj_OrderBill.OrderBillID & " Where HBillID=-1 And OrderBillID=" & lOBillID & vbCrLf
                'SvcConBill
                strDetailID = strDetailID & "Update SvcConBill Set OrderBillID=" & objCBIBill.Obj_OrderBill.OrderBillID & " Where OrderBillID=" & lOBillID & vbCrLf
                'SvcConDetail
                strDetailID = strDetailID & "Update SvcConDetail Set OrderBillID=" & objCBIBill.Obj_OrderBill.OrderBillID & " Where OrderBillID=" & lOBillID & vbCrLf
                'SvcOrderFee
                strDetailID = strDetailID & "Update SvcOrderFee Set OrderBillID=" & objCBIBill.Obj_OrderBill.OrderBillID & " Where HBillID=-1 And AccountID=-1 And OrderBillID=" & lOBillID & vbCrLf
                'SvcTruckBill
                strDetailID = strDetailID & "Update SvcTruckBill Set OrderBillID=" & objCBIBill.Obj_OrderBill.OrderBillID & " Where HBillID=-1 And OrderBillID=" & lOBillID & vbCrLf
                'SvcCusBill
                strDetailID = strDetailID & "Update SvcCusBill Set OrderBillID=" & objCBIBill.Obj_OrderBill.OrderBillID & " Where HBillID=-1 And OrderBillID=" & lOBillID & vbCrLf
                'SvcOrderContainer
                strDetailID = strDetailID & "Update SvcOrderContainer Set OrderBillID=" & objCBIBill.Obj_OrderBill.OrderBillID & " Where HBillID=-1 And OrderBillID=" & lOBillID & vbCrLf
                ' Records tied to a house bill (HBillID not -1) travel with that house bill
                ' instead. Container bills and details move whole, and fees move only while
                ' unassigned. All statements go as one CRLF-joined batch.
                G_objService.DB_ExecUpdateSQL(strDetailID, False)
                ' The old bill is deleted only after its records point at the new one.
                Call Delete(lOBillID)
            Next
            ' If reattaching fails, the return stays -1 even though the old bills are already
            ' merged and deleted.
            If objCBIBill.Obj_OrderBill.AddHBLToOBL(True, strTemp) = True Then
                CombineOBL = objCBIBill.Obj_OrderBill.OrderBillID
            Else
                strErrorMsg = objCBIBill.Obj_OrderBill.ErrorMessage
            End If
        End If
    End Function

    '按照海关确认的原则自动分摊CW号上的柜型及数量到BL上======================================================
    Public Function CWVanAuto(ByVal lOBillID As Integer) As Integer
        ' For each house bill on the master bill, creates one SvcConDetail per container bill.
        ' Quantity, weight and volume are split by that container's EqualToCount over the total
        ' EqualToCount of the bill's containers, rounded to two decimals. Details are then written
        ' to the container bills and the totals refreshed. An ID of zero or less returns 0.
        Dim rs1 As Recordset
        Dim rs2 As Recordset
        Dim rs3 As Recordset
        Dim rs4 As Recordset
        Dim rs5 As Recordset
        Dim k As Integer
        Dim n As Integer
        Dim iInt As Decimal
        Dim objConDetail As SvcConDetail
        Dim tmpBigQty As Decimal
        Dim tmpQty As Decimal
        Dim tmpWt As Decimal
        Dim tmpVol As Decimal
        Dim tmpSumQty As Decimal
        Dim tmpSumWt As Decimal
        Dim tmpSumVol As Decimal
        Dim tmpPrevQty As Decimal
        Dim I As Integer
        Dim j As Integer

        On Error GoTo Err
        If lOBillID <= 0 Then Exit Function

        rs1 = G_objService.DB_ExecSelectSQL("Select * from SvcOrderBill,SvcHBill where SvcHBill.OrderBillID=SvcOrderBill.OrderBillID and SvcOrderBill.OrderBillID=" & lOBillID, False)
        rs2 = G_objService.DB_ExecSelectSQL("Select * from SvcOrderBill,MTContainerType,SvcOrderContainer where  SvcOrderContainer.ContainerTypeNo = MTContainerType.ContainerTypeNo and SvcOrderContainer.OrderBillID=SvcOrderBill.OrderBillID and SvcOrderBill.OrderBillID=" & lOBillID, False)

        ' iInt sums the equivalent counts. Example: one container counting 2 and one counting 1
        ' give iInt = 3. A total of 0 makes the divisions below raise an error and jump to Err.
        If rs2.EOF = False Then
            For I = 1 To rs2.RecordCount
                iInt = iInt + rs2("EqualToCount").Value
                rs2.MoveNext()
            Next I
        End If

        ' With no house bills, False converts to a return of 0.
        If rs1.EOF = True Then
            CWVanAuto = False
        Else
            For n = 1 To rs1.RecordCount
                rs4 = G_objService.DB_ExecSelectSQL("Select SvcOrderQuantity.QuantityCount,SvcOrderQuantity.WeightCount,SvcOrderQuantity.VolumnCount,SvcOrderStock.StockCode,SvcHBill.BLCode, SvcOrderQuantity.PackageNo,SvcOrderCargoName.CargoName,SvcHBill.HBillNote,SvcOrderCargoName.Mark From SvcHBill,SvcOrderQuantity,SvcOrderStock,SvcOrderCargoName Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID and SvcHBill.OrderCargoNameID = SvcOrderCargoName.OrderCargoNameID and SvcHBill.OrderStockID = SvcOrderStock.OrderStockID  And SvcHBill.HBillID=" & rs1("HBillID").Value, False)
                rs3 = G_objService.DB_ExecSelectSQL("Select * from SvcOrderBill,SvcConBill where SvcConBill.OrderBillID=SvcOrderBill.OrderBillID and SvcOrderBill.OrderBillID=" & lOBillID, False)

                tmpPrevQty = 0
                If rs3.EOF = False Then
                    For k = 1 To rs3.RecordCount
                        If n = 1 Then
                            ' Old details are removed only during the first house bill, so details
                            ' from later house bills add up on the same container bill.
                            G_objService.DB_ExecUpdateSQL("Delete from SvcConDetail where ConBillID = " & rs3("ConBillID").Value, False)
                        End If

                        rs2 = G_objService.DB_ExecSelectSQL("Select MTContainerType.EqualToCount From MTContainerType,SvcConBill where MTContainerType.ContainerTypeNo = SvcConBill.ContainerTypeNo and SvcConBill.ConBillID =" & rs3("ConBillID").Value, False)
                        ' Example with QuantityCount 100 and shares 2 and 1 of 3. The first
                        ' container gets tmpQty 66.67 while tmpPrevQty becomes 66.67. The last
                        ' gets tmpBigQty = 100 - 66.67 = 33.33, so quantities sum exactly to 100.
                        ' Weight and volume are rounded per container without that correction.
                        tmpQty = CDec(Format(rs4("QuantityCount").Value * (rs2("EqualToCount").Value) / iInt, "0.00"))
                        tmpBigQty = rs4("QuantityCount").Value - tmpPrevQty
                        tmpPrevQty = tmpPrevQty + tmpQty
                        tmpWt = CDec(Format(rs4("WeightCount").Value * (rs2("EqualToCount").Value) / iInt, "0.00"))
                        tmpVol = CDec(Format(rs4("VolumnCount").Value * (rs2("EqualToCount").Value) / iInt, "0.00"))

                        objConDetail = New SvcConDetail
                        objConDetail.SetService(G_objService)
                        objConDetail.ConBLCode = rs4("BLCode").Value
                        objConDetail.PackageNo = rs4("PackageNo").Value
                        objConDetail.CargoNameC = rs4("CargoName").Value
                        objConDetail.ConDetailNote = rs4("HBillNote").Value
                        objConDetail.Mark = rs4("Mark").Value
                        objConDetail.ConStockCode = rs4("StockCode").Value
                        objConDetail.OrderBillID = lOBillID
                        objConDetail.HBillID = rs1("HBillID").Value

                        objConDetail.SaveToDB()
                        If objConDetail.SaveToDB = True Then
                            ' The reloaded detail's ConDetailID is used to set its container bill
                            ' and share; only the last container bill receives the remainder
                            ' quantity tmpBigQty.
                            If objConDetail.LoadFromDB(objConDetail.ConDetailID) Then
                                If k = rs3.RecordCount Then
                                    G_objService.DB_ExecUpdateSQL("Update SvcConDetail Set ConBillID = " & rs3("ConBillID").Value & ",ConQty=" & tmpBigQty & ",ConWt=" & tmpWt & ",ConVol=" & tmpVol & " where ConDetailID= " & objConDetail.ConDetailID, False)
                                    '修正四舍五入Begin 11/09/2007-------------------------------------------------------------
                                    G_objService.Sys_WriteDebug("11", objConDetail.ConDetailID)
                                    '修正四舍五入End 11/09/2007---------------------------------------------------------------
                                Else
                                    G_objService.DB_ExecUpdateSQL("Update SvcConDetail Set ConBillID = " & rs3("ConBillID").Value & ",ConQty=" & tmpQty & ",ConWt=" & tmpWt & ",ConVol=" & tmpVol & " where ConDetailID= " & objConDetail.ConDetailID, False)
                                End If
                            End If
                        End If

                        ' From the second house bill on, totals are re-summed from all details on
                        ' the container bill. On the first pass they are set straight from this
                        ' share.
                        If n >= 2 Then
                            tmpSumQty = 0
                            tmpSumVol = 0
                            tmpSumWt = 0
                            rs5 = G_objService.DB_ExecSelectSQL("Select SvcConDetail.ConQty,SvcConDetail.ConWt,SvcConDetail.ConVol from SvcConDetail,SvcConBill where SvcConDetail.ConBillID=SvcConBill.ConBillID and SvcConBill.ConBillID=" & rs3("ConBillID").Value, False)
                            If rs5.EOF = False Then
                                For j = 1 To rs5.RecordCount
                                    tmpSumQty = tmpSumQty + rs5("ConQty").Value
                                    tmpSumWt = tmpSumWt + rs5("ConWt").Value
                                    tmpSumVol = tmpSumVol + rs5("ConVol").Value
                                    rs5.MoveNext()
                                Next j
                            End If
                            G_objService.DB_ExecUpdateSQL("Update SvcConBill Set TotalQty=" & tmpSumQty & ",TotalWt=" & tmpSumWt & ",TotalVol=" & tmpSumVol & " where ConBillID= " & rs3("ConBillID").Value, False)
                        Else
                            G_objService.DB_ExecUpdateSQL("Update SvcConBill Set TotalQty=" & IIf(k = rs3.RecordCount, tmpBigQty, tmpQty) & ",TotalWt=" & tmpWt & ",TotalVol=" & tmpVol & " where ConBillID= " & rs3("ConBillID").Value, False)
                        End If

                        rs3.MoveNext()
                    Next k
                End If
                rs1.MoveNext()
            Next n
        End If

        Exit Function

' Details already written before the error remain, and the return value stays 0.
Err:
        strErrorMsg = ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Loads the consolidated bill, refuses when it is already closed (MBLCloseFlag &gt; 0) or any
    ''' of its accounts has ConfirmFlag = 0, and otherwise locks it through OverOBL. Returns True
    ''' only if OverOBL succeeds.
    ''' </summary>
    Function MakeWMSInConfirm(ByVal lMyOrderBillID As Integer) As Boolean
        Dim objCBWholeBill As SvcCBWholeBill
        Dim rs1 As Recordset
        ' IDs below 1 are rejected before any database access.
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            MakeWMSInConfirm = False
            Exit Function
        End If
        objCBWholeBill = New SvcCBWholeBill
        objCBWholeBill.SetService(G_objService)
        If objCBWholeBill.LoadFromDB(lMyOrderBillID) Then
            If objCBWholeBill.Obj_OrderBill.MBLCloseFlag > 0 Then
                strErrorMsg = "托单号：" & objCBWholeBill.Obj_OrderBill.OrderBillCode & "已锁单，不可重复操作！"
                MakeWMSInConfirm = False
            Else
                rs1 = G_objService.DB_ExecSelectSQL("select AccountID from SvcAccount where ConfirmFlag=0 and OrderBillID=" & lMyOrderBillID, False)
                If rs1.EOF = False Then
                    strErrorMsg = "托单号：" & objCBWholeBill.Obj_OrderBill.OrderBillCode & "有未确认的费用，不能锁单！"
                    MakeWMSInConfirm = False
                Else
                    If objCBWholeBill.Obj_OrderBill.OverOBL(1, 1, CStr(lMyOrderBillID), "1900-01-01") Then
                        MakeWMSInConfirm = True
                    Else
                        strErrorMsg = objCBWholeBill.Obj_OrderBill.ErrorMessage
                        MakeWMSInConfirm = False
                    End If
                End If
            End If
        Else
            ' The load failure message comes from the whole-bill object, not from its order bill.
            strErrorMsg = objCBWholeBill.ErrorMessage
            MakeWMSInConfirm = False
        End If
    End Function

End Class
End Namespace
