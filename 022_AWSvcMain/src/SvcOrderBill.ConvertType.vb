' Converts order bills between air/sea, import/export and whole/split types, and applies batch
' status changes to lists of order bills, by building SQL batches as strings and sending them
' through G_objService. ConvertOrderBillType makes sure the object's fields hold the bill, then on
' a whole-to-split change copies shared sub-records to the house bill through ConvertHBLToPart. On
' a split-to-whole change it gets from ConvertOBLToWhole, and through it ConvertToWhole, the
' statements that fold the single house bill's own sub-records back into the order bill. These
' helpers and UpdateToVslvoyage read class fields such as lHBillID, lAirSeaType and the sub-record
' IDs, so those fields must describe the bill being worked on. Failures are reported through the
' strErrorMsg field, and OverOBL and DeleteFreeHBL take IDs as arguments instead of relying only
' on the loaded bill.
Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex.modSysTools

Imports StdMessage

Partial Public Class SvcOrderBill
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Returns False without writing anything when the split-to-whole check fails; otherwise
    ''' returns the result of one update batch. AirSeaType and ImExType are written on every call,
    ''' even when the split/whole type is unchanged and no conversion step runs. Procedure 50 runs
    ''' only after the batch succeeds.
    ''' </summary>
    Private Function ConvertOrderBillType(ByVal OrderBillID As Integer, ByVal AirSea As SvcAirSeaTypeConstants, ByVal ImEx As SvcImExTypeConstants, ByVal WholePart As SvcWholePartConstants) As Boolean
        Dim lHBLID As Integer
        Dim lPartChange As Boolean
        Dim strSQL As String
        Dim strSQLHBL As String
        Dim strSQLOBL As String
        Dim strSQLHBLS() As String
        Dim i As Integer

        Dim bRes As Boolean

        strSQL = ""
        strSQLHBL = ""
        strSQLOBL = ""

        strSQLHBL = ""

        ' The in-memory fields (split/whole type, lHBillID, share IDs) must belong to this bill
        ' before the comparison and the share conversion read them.
        If OrderBillID <> lOrderBillID Or lObjStatus = SysObjStatusConstants.SysStatusOriginal Then
            Call LoadFromDB(OrderBillID)
        End If
        ' This compares against the split/whole type held in memory. Nothing below runs
        ' unless the type actually changes.
        lPartChange = Not (WholePart = lWholePartType)
        If lPartChange Then
            If IsPartType(WholePart) Then
                ' Shared data is copied and the house bill link cleared only when the bill is
                ' currently linked to a house bill; the trailing comma in the fragment lets it sit
                ' before WholePartType in the SET list.
                If lHBillID > 0 Then
                    ' ConvertHBLToPart reads lAirSeaType from the fields loaded above, so it sees
                    ' the bill's current air/sea type, not the AirSea argument that the batch
                    ' below writes.
                    Call ConvertHBLToPart(lHBillID)
                    strSQLHBL = "HBillID=-1,"
                End If
            End If

            ' Split to whole. When the bill does not have exactly one house bill, this returns ""
            ' and leaves strErrorMsg set, and nothing is changed.
            If IsPartType(WholePart) = False And IsPartType(lWholePartType) Then
                ' Cleared first so that only a message set by ConvertOBLToWhole in this call makes
                ' the method return False.
                strErrorMsg = ""
                strSQLOBL = ConvertOBLToWhole(OrderBillID)
                If strErrorMsg <> "" Then Return False
            End If
        End If

        ' Example: AirSea=1, ImEx=0, a whole-to-split change on bill 500 with a linked house bill
        ' gives "Update SvcOrderBill Set
        ' AirSeaType=1,ImExType=0,HBillID=-1,WholePartType=<WholePart> Where OrderBillID=500".
        strSQL = "Update SvcOrderBill Set "
        strSQL = strSQL & "AirSeaType=" & AirSea & ","
        strSQL = strSQL & "ImExType=" & ImEx & ","
        strSQL = strSQL & strSQLHBL
        strSQL = strSQL & "WholePartType=" & WholePart
        strSQL = strSQL & " Where OrderBillID=" & OrderBillID
        ' The bill's voyage row gets the same air/sea and import/export types in the same batch,
        ' so the two rows stay in step.
        If lOrderVslvoyageID > 0 Then
            strSQL = strSQL & vbCrLf & "Update SvcOrderVslvoyage Set AirSeaType=" & AirSea & ",ImExType=" & ImEx & " Where OrderVslvoyageID=" & lOrderVslvoyageID
        End If
        ' The fold-back statements from ConvertToWhole are appended last and sent in the same call
        ' as the type update.
        If strSQLOBL <> "" Then
            strSQL = strSQL & vbCrLf & strSQLOBL
        End If

        bRes = G_objService.DB_ExecUpdateSQL(strSQL, False)

        If bRes Then
            Call ExecProcedure(G_objService, 50, 1, OrderBillID)
        End If

        Return bRes
    End Function

    ''' <summary>
    ''' Counts the house bills that point at this order bill; only exactly one allows the fold-back.
    ''' With zero or several it sets strErrorMsg and returns "". When that house bill is already the
    ''' one in lHBillID, the bill's HBillID needs no rewrite, so ConvertToWhole is told not to emit
    ''' that update.
    ''' </summary>
    Private Function ConvertOBLToWhole(ByVal lOBLID As Integer) As String
        Dim intHBLCount As Integer
        Dim rsHBL As ADODB.Recordset
        Dim strSQL As String
        Dim i, lHBLID As Integer

        rsHBL = New ADODB.Recordset
        strSQL = ""
        Call G_objService.DB_GetRecordSet(rsHBL, "Select HBillID From SvcHBill Where OrderBillID=" & lOBLID, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        lHBLID = -1
        intHBLCount = 0
        ' The loop keeps the last HBillID read, which is used only when the count is 1, so it is
        ' then the only one.
        While Not rsHBL.EOF
            intHBLCount = intHBLCount + 1
            lHBLID = rsHBL("HBillID").Value
            rsHBL.MoveNext()
        End While
        rsHBL.Close()

        If intHBLCount = 1 Then
            If lHBLID = Me.lHBillID Then
                strSQL = strSQL & ConvertToWhole(lOBLID, lHBLID, False)
            Else
                strSQL = strSQL & ConvertToWhole(lOBLID, lHBLID, True)
            End If
        Else
            strErrorMsg = "错误！此托单有多个分单！"
            strSQL = ""
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' Builds SQL text only; nothing is executed here. For each of three sub-record kinds
    ''' (customer, custom, profit), when the share bits show the house bill does not share that
    ''' kind, the house bill's own row is deleted and the house bill is pointed at the order bill's
    ''' row. Example: if customer is shared but profit is not, the output holds only the
    ''' SvcOrderProfit delete and the OrderProfitID update, plus the HBillID update when bUdtHBillID
    ''' is True.
    ''' </summary>
    Private Function ConvertToWhole(ByVal lOBLID As Integer, ByVal lHBLID As Integer, ByVal bUdtHBillID As Boolean) As String
        Dim lSubOrderBillID As Integer
        ' This local shadows the class field of the same name, so here it holds the order bill's
        ' sub-record ID, not the bill ID.
        Dim lOrderBillID As Integer
        Dim shrShareBit As Integer
        Dim strSQL As String

        strSQL = ""
        shrShareBit = G_objService.SV_GetHBLShareBitValue(lHBLID)

        If Not G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.SvcOBLIDCustomer, shrShareBit) Then
            lSubOrderBillID = G_objService.SV_GetSubOrderBillID(SvcTabShareTypeConstants.SysTabShareTypeHBLBased, lHBLID, SvcIDOrderBillConstants.SvcOBLIDCustomer)
            lOrderBillID = G_objService.SV_GetSubOrderBillID(SvcTabShareTypeConstants.SysTabShareTypeOBLBase, lOBLID, SvcIDOrderBillConstants.SvcOBLIDCustomer)
            ' Each kind adds its delete and its re-pointing update to the returned text, so the
            ' caller runs them in the same batch.
            strSQL = strSQL & "Delete SvcOrderCustomer Where OrderCustomerID=" & lSubOrderBillID & vbCrLf
            strSQL = strSQL & "Update SvcHBill Set OrderCustomerID=" & lOrderBillID & " Where HBillID=" & lHBLID & vbCrLf
        End If

        If Not G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.SvcOBLIDImExCustom, shrShareBit) Then
            lSubOrderBillID = G_objService.SV_GetSubOrderBillID(SvcTabShareTypeConstants.SysTabShareTypeHBLBased, lHBLID, SvcIDOrderBillConstants.SvcOBLIDImExCustom)
            lOrderBillID = G_objService.SV_GetSubOrderBillID(SvcTabShareTypeConstants.SysTabShareTypeOBLBase, lOBLID, SvcIDOrderBillConstants.SvcOBLIDImExCustom)
            strSQL = strSQL & "Delete SvcOrderCustom Where OrderCustomID=" & lSubOrderBillID & vbCrLf
            strSQL = strSQL & "Update SvcHBill Set OrderCustomID=" & lOrderBillID & " Where HBillID=" & lHBLID & vbCrLf
        End If

        If Not G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.SvcOBLIDProfit, shrShareBit) Then
            lSubOrderBillID = G_objService.SV_GetSubOrderBillID(SvcTabShareTypeConstants.SysTabShareTypeHBLBased, lHBLID, SvcIDOrderBillConstants.SvcOBLIDProfit)
            lOrderBillID = G_objService.SV_GetSubOrderBillID(SvcTabShareTypeConstants.SysTabShareTypeOBLBase, lOBLID, SvcIDOrderBillConstants.SvcOBLIDProfit)
            strSQL = strSQL & "Delete SvcOrderProfit Where OrderProfitID=" & lSubOrderBillID & vbCrLf
            strSQL = strSQL & "Update SvcHBill Set OrderProfitID=" & lOrderBillID & " Where HBillID=" & lHBLID & vbCrLf
        End If

        If bUdtHBillID Then
            strSQL = strSQL & "Update SvcOrderBill Set HBillID=" & lHBLID & " Where OrderBillID=" & lOBLID & vbCrLf
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' Applies operation 1 to 4 to every ID in a comma-separated list. For types 1, 2 and 4 the
    ''' flag is set to 1 and lValue appears only in the log text; for type 3 lValue is the new
    ''' status. Returns False for an empty list, or when no statement was built, as for a type
    ''' outside 1 to 4 or when every type 3 item is rejected.
    ''' </summary>
    Public Function OverOBL(ByVal lOperateType As Integer, ByVal lValue As Integer, ByVal strOBLIDs As String, Optional ByRef strOpDate As String = "1900-01-01") As Boolean
        Dim i As Integer
        Dim lOrderBillID As Integer
        Dim dOpDate As DateTime
        Dim strSQL As String
        Dim strLogSQL As String
        Dim strLogText As String
        Dim bRes As Boolean
        Dim rsTemp, rsTemp1 As ADODB.Recordset
        Dim bUdtAcc As Boolean
        Dim lCount, lCounti, lCountiBak As Integer

        strSQL = ""
        strLogSQL = ""
        dOpDate = strOpDate
        strOBLIDs = Trim(strOBLIDs)
        If strOBLIDs = "" Then
            OverOBL = False
            strErrorMsg = "操作类型错误或者托单号不能为空!"
            Exit Function
        End If

        ' Example: the default "1900-01-01" is 0 days from the base, so today is used; any date
        ' before the 100th day after it is replaced the same way.
        If DateDiff(DateInterval.Day, CDate("1900-01-01"), dOpDate) < 100 Then dOpDate = Today

        Select Case lOperateType
            Case 1
                ' Val turns an empty or non-numeric setting into 0, which turns the stock detail
                ' update off.
                If Val(G_objService.DB_GetSystemValue(210)) = 0 Then
                    bUdtAcc = False
                Else
                    bUdtAcc = True
                End If

                lCount = G_objService.SB_SeperateGetCount(strOBLIDs, ",")
                For lCounti = 1 To lCount
                    lOrderBillID = Val(G_objService.SB_SeperateGetItem(strOBLIDs, lCounti, ","))
                    ' The MBLCloseFlag=0 guard leaves bills that are already closed untouched, so
                    ' a repeat call keeps their first close date and person.
                    strSQL = strSQL & "Update SvcOrderBill Set MBLCloseFlag=1,MBLCloseDate='" & Format(dOpDate, "yyyy-MM-dd HH:mm:ss") & "',MBLClosePersonNo='" & G_objService.LG_GetParaStr(101) & "' Where MBLCloseFlag=0 And (OrderBillID=" & lOrderBillID & ")" & vbCrLf
                    If bUdtAcc Then
                        strSQL = strSQL & "Update StkCargoDetail Set StkSubStatus=1,StkOutDate='" & G_objService.SB_GetTimeNow & "',StkOutPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where StkSubStatus=0 And (OrderBillID=" & lOrderBillID & ")" & vbCrLf
                    End If

                    strLogText = G_objService.DB_GetFieldCaption(1045) & ":" & G_objService.DB_ConstConvert(False, 1, lValue) & vbCrLf
                    ' Log statements are collected apart from the main batch and are run only
                    ' after that batch succeeds.
                    strLogSQL = strLogSQL & GetAccLogSQL(G_objService, lOrderBillID, 301, strLogText, strOrderBillCode, strDRCode, strSubOrderBillCode, strOPNo, 1, 0) & vbCrLf
                    ' This log entry is written at once for each ID, before the batch built here
                    ' has run.
                    Call G_objService.LG_WriteToLog(strLogText, lOrderBillID)
                Next

            Case 2
                lCount = G_objService.SB_SeperateGetCount(strOBLIDs, ",")
                For lCounti = 1 To lCount
                    lOrderBillID = Val(G_objService.SB_SeperateGetItem(strOBLIDs, lCounti, ","))
                    ' A new flow number is drawn for each ID while the text is built, before the
                    ' database applies the OverFlag=0 guard.
                    strSQL = strSQL & "Update SvcOrderBill Set OverCode='" & G_objService.FL_GenerateFlowNo(80) & "', OverFlag=1,OverDate='" & Format(dOpDate, "yyyy-MM-dd HH:mm:ss") & "',OverPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where OverFlag=0 And (OrderBillID=" & lOrderBillID & ")" & vbCrLf
                    strLogText = G_objService.DB_GetFieldCaption(1048) & ":" & G_objService.DB_ConstConvert(False, 1, lValue) & vbCrLf
                    strLogSQL = strLogSQL & GetAccLogSQL(G_objService, lOrderBillID, 302, strLogText, strOrderBillCode, strDRCode, strSubOrderBillCode, strOPNo, 1, 0) & vbCrLf
                    Call G_objService.LG_WriteToLog(strLogText, lOrderBillID)
                Next

            Case 3
                ' Cleared so it collects only this call's rejections; they stay set even when
                ' other IDs are updated and the method returns True.
                strErrorMsg = ""
                lCount = G_objService.SB_SeperateGetCount(strOBLIDs, ",")
                For lCounti = 1 To lCount
                    lOrderBillID = Val(G_objService.SB_SeperateGetItem(strOBLIDs, lCounti, ","))
                    rsTemp = G_objService.DB_ExecSelectSQL("Select OrderBillCode,StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lOrderBillID.ToString)
                    If Not rsTemp.EOF Then
                        ' The status can only go up. Example: a current status of 3 with lValue 5
                        ' is updated, while a current 5 with lValue 5 is rejected and its code
                        ' added to strErrorMsg. IDs with no row are skipped without a message.
                        If G_objService.SB_MyVal(rsTemp.Fields("StatusOrderBillType").Value) < lValue Then
                            strSQL = strSQL & "Update SvcOrderBill Set StatusOrderBillType=" & lValue & " Where (OrderBillID=" & lOrderBillID & ")" & vbCrLf
                            strLogText = G_objService.DB_GetFieldCaption(1041) & ":" & G_objService.DB_ConstConvert(False, 93, lValue) & vbCrLf
                            strLogSQL = strLogSQL & GetAccLogSQL(G_objService, lOrderBillID, 301, strLogText, strOrderBillCode, strDRCode, strSubOrderBillCode, strOPNo, lValue, 0) & vbCrLf
                            Call G_objService.LG_WriteToLog(strLogText, lOrderBillID)
                        Else
                            strErrorMsg = strErrorMsg & G_objService.SB_MyTrim(rsTemp.Fields("OrderBillCode").Value) & "设置状态不能低于当前操作状态！\n"
                        End If
                    End If
                    rsTemp.Close()
                Next

            Case 4
                lCount = G_objService.SB_SeperateGetCount(strOBLIDs, ",")
                For lCounti = 1 To lCount
                    lOrderBillID = Val(G_objService.SB_SeperateGetItem(strOBLIDs, lCounti, ","))
                    strSQL = strSQL & "Update SvcOrderBill Set LockFeeFlag=1,LockFeeDate='" & Format(dOpDate, "yyyy-MM-dd HH:mm:ss") & "',LockFeePersonNo='" & G_objService.LG_GetParaStr(101) & "' Where LockFeeFlag=0 And (OrderBillID=" & lOrderBillID & ")" & vbCrLf

                    strLogText = G_objService.DB_GetFieldCaption(1078) & ":" & G_objService.DB_ConstConvert(False, 1, lValue) & vbCrLf
                    strLogSQL = strLogSQL & GetAccLogSQL(G_objService, lOrderBillID, 304, strLogText, strOrderBillCode, strDRCode, strSubOrderBillCode, strOPNo, 1, 0) & vbCrLf
                    Call G_objService.LG_WriteToLog(strLogText, lOrderBillID)
                    '更新汇率
                    If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(20080)) = 0 Then
                        Continue For
                    End If
                    ' The upper bound is tomorrow, so the newest rate dated today or earlier is
                    ' taken.
                    rsTemp1 = G_objService.DB_ExecSelectSQL("Select Top 1 ExchRate From TsExchRate Where ExchDate<'" & Format(DateAdd(DateInterval.Day, 1, Today), "yyyy-MM-dd") & "' and  CurrTo=1 Order By ExchDate Desc")
                    If Not rsTemp1.EOF Then
                        ' These updates run at once for each bill, outside the batch, and fill
                        ' only rows whose AccExchRate is still 0; CurrencyType 0 rows get a rate
                        ' of 1.
                        G_objService.DB_ExecUpdateSQL("Update SvcAccount Set AccExchRate=" & G_objService.SB_MyVal(rsTemp1.Fields("ExchRate").Value) & " Where SvcAccount.CurrencyType=1 and CreditDebitType=0 and AccExchRate=0 and SvcAccount.OrderBillID=" & lOrderBillID.ToString)
                        G_objService.DB_ExecUpdateSQL("Update SvcAccount Set AccExchRate=1 Where SvcAccount.CurrencyType=0 and CreditDebitType=0 and AccExchRate=0 and SvcAccount.OrderBillID=" & lOrderBillID.ToString)
                    End If

                Next

        End Select

        If Not (strSQL = "") Then
            bRes = G_objService.DB_ExecUpdateSQL(strSQL, False)
            ' Procedures 52 and 2 run for every listed ID whenever any statement was built,
            ' whatever the batch returned.
            lCount = G_objService.SB_SeperateGetCount(strOBLIDs, ",")
            For lCounti = 1 To lCount
                lOrderBillID = Val(G_objService.SB_SeperateGetItem(strOBLIDs, lCounti, ","))
                'lOperateType 操作 lValue 值
                '1    MBLCloseFlag 结关
                '2    OverFlag 完结 
                '3    StatusOrderBillType 状态 DOBStatusTypeConstants
                '4    LockFeeFlag 锁费
                '   DBProcedure 更新应收状态
                '   DBProcedure 更新费用提醒状态
                Call ExecProcedure(G_objService, 52, lOperateType, lOrderBillID, -1)
                Call ExecProcedure(G_objService, 2, 0, lOrderBillID)

            Next
            ' The log batch is run only when the main batch succeeded and produced log text.
            If bRes Then
                If strLogSQL <> "" Then
                    Call G_objService.DB_ExecUpdateSQL(strLogSQL, False)
                End If
            End If
        Else
            bRes = False
        End If

        OverOBL = bRes

    End Function
    ''' <summary>
    ''' Copies this object's voyage fields to the SvcOrderVslvoyage rows that the order bill's house
    ''' bills refer to, and to the bill's own voyage row when it has one, sending both statements in
    ''' one call. It then fills a blank house-bill department from strDepartmentNo. It does nothing
    ''' for an ID below 1 or when system value 220 is zero.
    ''' </summary>
    Private Sub UpdateToVslvoyage(ByVal lOBLID As Integer)
        Dim strUpdateMaster, strSQL2 As String
        Dim strSQL As String
        Dim rsTemp1 As ADODB.Recordset

        strSQL = ""
        strUpdateMaster = ""
        strSQL2 = ""
        If lOBLID < 1 Then Exit Sub
        If Val(G_objService.DB_GetSystemValue(220)) = 0 Then Exit Sub

        strUpdateMaster = "Update SvcOrderVslvoyage Set "
        ' Text fields pass through SB_FormatSQLString, while numeric types and dates are written
        ' as they are or formatted.
        strUpdateMaster = strUpdateMaster & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strUpdateMaster = strUpdateMaster & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strUpdateMaster = strUpdateMaster & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strUpdateMaster = strUpdateMaster & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateMaster = strUpdateMaster & "ArriveDate='" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateMaster = strUpdateMaster & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strUpdateMaster = strUpdateMaster & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strUpdateMaster = strUpdateMaster & "OrderAgentNo='" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strUpdateMaster = strUpdateMaster & "AirCarrierCode='" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strUpdateMaster = strUpdateMaster & "MBLCode='" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        strUpdateMaster = strUpdateMaster & "VessleNameC='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strUpdateMaster = strUpdateMaster & "AirSeaType=" & lAirSeaType & ","
        strUpdateMaster = strUpdateMaster & "ImExType=" & lImExType & ","
        strUpdateMaster = strUpdateMaster & "WholePartType=" & lWholePartType & ""
        ' OrderVslvoyageID>0 leaves out house bills whose voyage ID is not positive.
        strSQL = strUpdateMaster & " Where OrderVslvoyageID>0 And OrderVslvoyageID in (Select OrderVslvoyageID From SvcHBill Where OrderBillID=" & lOBLID & ")" & vbCrLf

        If lOrderVslvoyageID > 0 Then
            strSQL2 = strUpdateMaster & " Where (OrderVslvoyageID=" & lOrderVslvoyageID & ")"
        End If

        G_objService.DB_ExecSelectSQL(strSQL & strSQL2)
        '同步更新分单的出货部门
        If strDepartmentNo.Length > 0 Then
            ' Only a blank HDepNo is filled, so a department already set on a house bill is kept.
            strSQL = "Update SvcHBill Set HDepNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "' Where HDepNo='' And (OrderBillID=" & lOBLID & ")"
            G_objService.DB_ExecSelectSQL(strSQL)
        End If
    End Sub

    ''' <summary>
    ''' Handles eleven share kinds the same way: when the house bill currently shares a kind and the
    ''' import mask has that kind's bit, CreateShareObject is called for the house bill with the
    ''' order bill's current sub-record ID for that kind. Example of the mask test: a mask of 6
    ''' passes a kind whose constant is 2 (6 And 2 = 2) and skips one whose constant is 8 (6 And 8 =
    ''' 0).
    ''' </summary>
    Private Sub ConvertHBLToPart(ByVal lHBLID As Integer)
        Dim shrShareID As Integer
        Dim shrImportAttrib As Integer

        shrShareID = G_objService.SV_GetHBLShareBitValue(lHBLID)

        ' The mask comes from setting 913 when lAirSeaType is 1 and from 912 otherwise; Val makes
        ' a missing setting 0, so no kind is copied.
        If lAirSeaType = 1 Then
            shrImportAttrib = Val(G_objService.DB_GetSystemValue(913))
        Else
            shrImportAttrib = Val(G_objService.DB_GetSystemValue(912))
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.SvcOBLIDHolder, shrShareID) Then
            If Not (shrImportAttrib And SvcIDOrderBillConstants.SvcOBLIDHolder) = 0 Then
                Call CreateShareObject(G_objService, SvcIDOrderBillConstants.SvcOBLIDHolder, -1, SvcTabShareTypeConstants.SysTabShareTypeHBLBased, lHBLID, 1, lOrderCargoNameID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.SvcOBLIDImExCustom, shrShareID) Then
            If Not (shrImportAttrib And SvcIDOrderBillConstants.SvcOBLIDImExCustom) = 0 Then
                Call CreateShareObject(G_objService, SvcIDOrderBillConstants.SvcOBLIDImExCustom, -1, SvcTabShareTypeConstants.SysTabShareTypeHBLBased, lHBLID, 1, lOrderCustomID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.SvcOBLIDCustomer, shrShareID) Then
            If Not (shrImportAttrib And SvcIDOrderBillConstants.SvcOBLIDCustomer) = 0 Then
                Call CreateShareObject(G_objService, SvcIDOrderBillConstants.SvcOBLIDCustomer, -1, SvcTabShareTypeConstants.SysTabShareTypeHBLBased, lHBLID, 1, lOrderCustomerID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.SvcOBLIDOperate, shrShareID) Then
            If Not (shrImportAttrib And SvcIDOrderBillConstants.SvcOBLIDOperate) = 0 Then
                Call CreateShareObject(G_objService, SvcIDOrderBillConstants.SvcOBLIDOperate, -1, SvcTabShareTypeConstants.SysTabShareTypeHBLBased, lHBLID, 1, lOrderQuantityID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.SvcOBLIDShipper, shrShareID) Then
            If Not (shrImportAttrib And SvcIDOrderBillConstants.SvcOBLIDShipper) = 0 Then
                Call CreateShareObject(G_objService, SvcIDOrderBillConstants.SvcOBLIDShipper, -1, SvcTabShareTypeConstants.SysTabShareTypeHBLBased, lHBLID, 1, lOrderShipperID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.SvcOBLIDImExPlace, shrShareID) Then
            If Not (shrImportAttrib And SvcIDOrderBillConstants.SvcOBLIDImExPlace) = 0 Then
                Call CreateShareObject(G_objService, SvcIDOrderBillConstants.SvcOBLIDImExPlace, -1, SvcTabShareTypeConstants.SysTabShareTypeHBLBased, lHBLID, 1, lOrderAirID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.SvcOBLIDTally, shrShareID) Then
            If Not (shrImportAttrib And SvcIDOrderBillConstants.SvcOBLIDTally) = 0 Then
                Call CreateShareObject(G_objService, SvcIDOrderBillConstants.SvcOBLIDTally, -1, SvcTabShareTypeConstants.SysTabShareTypeHBLBased, lHBLID, 1, lOrderDangerID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.SvcOBLIDStock, shrShareID) Then
            If Not (shrImportAttrib And SvcIDOrderBillConstants.SvcOBLIDStock) = 0 Then
                Call CreateShareObject(G_objService, SvcIDOrderBillConstants.SvcOBLIDStock, -1, SvcTabShareTypeConstants.SysTabShareTypeHBLBased, lHBLID, 1, lOrderStockID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.SvcOBLIDProfit, shrShareID) Then
            If Not (shrImportAttrib And SvcIDOrderBillConstants.SvcOBLIDProfit) = 0 Then
                Call CreateShareObject(G_objService, SvcIDOrderBillConstants.SvcOBLIDProfit, -1, SvcTabShareTypeConstants.SysTabShareTypeHBLBased, lHBLID, 1, lOrderProfitID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.SvcOBLIDDisVslvoyage, shrShareID) Then
            If Not (shrImportAttrib And SvcIDOrderBillConstants.SvcOBLIDDisVslvoyage) = 0 Then
                Call CreateShareObject(G_objService, SvcIDOrderBillConstants.SvcOBLIDDisVslvoyage, -1, SvcTabShareTypeConstants.SysTabShareTypeHBLBased, lHBLID, 1, lOrderDisVslvoyageID)
            End If
        End If

        If G_objService.SV_IsHBLShare(SvcIDOrderBillConstants.SvcOBLIDSubQty, shrShareID) Then
            If Not (shrImportAttrib And SvcIDOrderBillConstants.SvcOBLIDSubQty) = 0 Then
                Call CreateShareObject(G_objService, SvcIDOrderBillConstants.SvcOBLIDSubQty, -1, SvcTabShareTypeConstants.SysTabShareTypeHBLBased, lHBLID, 1, lOrderSubQtyID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates an operate record only when the object has none, saving it with key 0 under the
    ''' given bill. It stores the new ID so that a second call does nothing.
    ''' </summary>
    Private Sub InsertOrderOperate(ByVal lOBLID As Integer)
        Dim objRecord As SvcOrderOperate

        If Me.lOrderOperateID <= 0 Then
            objRecord = New SvcOrderOperate
            Call objRecord.SetService(G_objService)

            Call objRecord.SaveToDB(0, lOBLID)

            Me.lOrderOperateID = objRecord.OrderOperateID
        End If
    End Sub

    ''' <summary>
    ''' Deletes an order bill, by default the loaded one, and frees its house bills. With exactly
    ''' one house bill, a single batch deletes the bill, adds the AddHBLUpdateDetail statements and
    ''' detaches the house bill; procedure 36 then runs for it. Otherwise RemoveHBL and
    ''' DeleteOrderBill do the work. ClearData(False) runs after either path.
    ''' </summary>
    Public Function DeleteFreeHBL(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bRes As Boolean
        Dim strSQL As String
        Dim rsTemp As ADODB.Recordset
        Dim strHBLIDs As String

        On Error GoTo errProc

        strHBLIDs = ""

        If lKey < 0 Then lKey = Me.lOrderBillID

        If lKey < 1 Then
            DeleteFreeHBL = False : strErrorMsg = "请输入编号!" : Exit Function
        End If

        bRes = False

        If G_objService.DB_IsConnect() Then
            strSQL = "Select HBillID From SvcHBill Where OrderBillID=" & lKey
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL)
            Do While Not rsTemp.EOF
                strHBLIDs = strHBLIDs & rsTemp.Fields(0).Value & ","
                rsTemp.MoveNext()
            Loop

            If strHBLIDs <> "" Then
                ' Drops the trailing comma, for example "12,15," becomes "12,15".
                strHBLIDs = Left(strHBLIDs, Len(strHBLIDs) - 1)
            End If

            If G_objService.SB_SeperateGetCount(strHBLIDs, ",") = 1 Then
                strSQL = "Delete SvcOrderBill Where OrderBillID=" & lKey & vbCrLf
                strSQL = strSQL & AddHBLUpdateDetail(False, Val(strHBLIDs))
                strSQL = strSQL & "Update SvcHBill Set OrderBillID=-1 Where OrderBillID=" & lKey
                bRes = G_objService.DB_ExecUpdateSQL(strSQL)
                ' Val of the single-ID list is the house bill ID itself, so procedure 36 runs only
                ' for a positive ID.
                If Val(strHBLIDs) > 0 Then
                    Call ExecProcedure(G_objService, 36, 1, strHBLIDs, 0)
                End If
            Else
                ' When the list is empty here, RemoveHBL is skipped and the bill is deleted
                ' directly.
                If strHBLIDs <> "" Then
                    If RemoveHBL(strHBLIDs) Then
                        ' HBillID is cleared only when RemoveHBL reports success.
                        G_objService.DB_ExecSelectSQL("Update SvcOrderBill Set HBillID=-1 Where OrderBillID=" & lKey)
                    End If
                End If
                bRes = DeleteOrderBill(lKey)
            End If
        Else
            ' Without a connection, the message is set and control jumps to errProc. That path
            ' never assigns the result, so the function returns False, and ClearData is not run.
            strErrorMsg = "没有数据库联结!" : GoTo errProc
        End If

        Call ClearData(False)

        DeleteFreeHBL = bRes
        Exit Function
errProc:
        ' The runtime error text is appended to any message already set, so the message set on the
        ' no-connection path is kept.
        strErrorMsg = strErrorMsg & ErrorToString()
        strHBLIDs = False
        Exit Function
    End Function
End Class
