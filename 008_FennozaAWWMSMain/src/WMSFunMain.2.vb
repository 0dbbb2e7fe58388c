' Works out how much stock is left on inbound lines and how much is ready on pre-outbound lines by
' building SQL sums over the WMS tables, loads inbound lines onto pallets, and turns an order bill
' into outbound records or confirmed inbound quantities. Every method queries through the shared
' G_objService, so SetService must succeed before any other call. Failures are reported by setting
' strErrorMsg, which callers read through ErrorMessage. System values 21011 and 21012 decide
' whether the style and code numbers narrow the quantity queries.
Imports CalvoBex
Imports AWSvcMain
Imports System.Math
Imports ADODB
Imports AWSysPrevlige.SysPrevlige
Imports Fennoza.AWSysScript
Imports CalvoBex.SysConst.SysObjStatusConstants
Imports CalvoBex.SysConst.SysBoolenValueConstants
Imports RenveTor
Partial Public Class WMSFunMain
    Inherits CalvoBex.SysBaseCargo


    Public Sub New()

    End Sub
    ''' <summary>
    ''' Stores the service only when it reports a live database connection; otherwise the previous
    ''' G_objService stays in place and False is returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            MyBase.G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Methods in this file set the message on failure but never clear it on success, so it can
    ''' still hold an earlier message.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    Public Function QtyMaxRest(ByVal strCargoNo As String, ByVal strStyleNo As String, ByVal strCodeNo As String, ByVal strAttSQL As String, Optional ByVal strCustomerNo As String = "") As Integer
        'To Calculate the MAX Qty of Rest By ItemCargoNo StyleNo CodeNo And some Attributes
        'If Attributes is Null use ""
        '***************Get Sql String Of InItem Sum
        Dim rec As Recordset
        ' Shipped pieces, frozen pieces and the three customer quantities are taken off the
        ' received quantity.
        ' The CASE gives 0 instead of NULL when no line matches. Unlike QtyPkgMaxRest,
        ' unconfirmed lines are counted here.
        Dim strSQL As String = "Select case when Sum(InItemQty-InItemOutQty-InItemFreezePCS-InItemQtyCus1-InItemQtyCus2-InItemQtyCus3) is null then 0 else Sum(InItemQty-InItemOutQty-InItemFreezePCS-InItemQtyCus1-InItemQtyCus2-InItemQtyCus3) end from WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInItem.ItemLock=0   "
        ' Single quotes are doubled so that the cargo number stays inside its SQL string literal.
        strSQL = strSQL & " And InItemCargoNo='" & Replace(strCargoNo, "'", "''") & "'"
        ' The style filter applies only when SB_MyVal of system value 21011 equals 1; otherwise
        ' all styles of the cargo are summed together.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21011)) = 1 Then
            strSQL = strSQL & " And InItemStyleNo='" & Replace(strStyleNo, "'", "''") & "'"
        End If

        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21012)) = 1 Then
            strSQL = strSQL & " And InItemCodeNo='" & Replace(strCodeNo, "'", "''") & "'"
        End If
        ' The customer filter is always added, so the default argument matches only rows whose
        ' customer number equals that empty string, not rows where it is NULL.
        strSQL = strSQL & " And InCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"
        ' The caller's attribute condition text is merged in by SB_AddSQLString, so it must be a
        ' usable condition fragment or empty.
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        rec = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rec.EOF Then
            ' Example: received 100, shipped 30, frozen 10, customer 1 quantity 5 gives 55. A
            ' negative total is returned unchanged, whereas QtyPkgMaxRest turns it into 0.
            Return G_objService.SB_MyVal(rec.Fields(0).Value)
        Else
            Return 0
        End If


    End Function


    Public Function OutPreItemQtyMaxRest(ByVal strCargoNo As String, ByVal strStyleNo As String, ByVal strCodeNo As String, ByVal strAttSQL As String, Optional ByVal strCustomerNo As String = "") As Integer
        'To Calculate the Ready Qty of OutPreItem By ItemCargoNo StyleNo CodeNo And some Attributes
        'If Attributes is Null use ""
        Dim rec As Recordset
        ' Sums ready pieces over all matching pre-outbound lines, with no lock or confirmation
        ' filter; ISNULL gives 0 when nothing matches.
        Dim strSQL As String = "Select ISNULL(Sum(ReadyItemQty),0) from WMSOutPreItem,WMSOutPreMain Where WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID "
        strSQL = strSQL & " And OutPreItemCargoNo='" & Replace(strCargoNo, "'", "''") & "'"
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21011)) = 1 Then
            strSQL = strSQL & " And OutPreItemStyleNo='" & Replace(strStyleNo, "'", "''") & "'"
        End If

        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21012)) = 1 Then
            strSQL = strSQL & " And OutPreItemCodeNo='" & Replace(strCodeNo, "'", "''") & "'"
        End If
        strSQL = strSQL & " And PreOutCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        rec = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rec.EOF Then
            Return G_objService.SB_MyVal(rec.Fields(0).Value)
        Else
            Return 0
        End If


    End Function
    Public Function QtyPkgMaxRest(ByVal strCargoNo As String, ByVal strStyleNo As String, ByVal strCodeNo As String, ByVal strAttSQL As String, Optional ByVal strCustomerNo As String = "") As Integer
        'To Calculate the MAX Package Qty of Rest By ItemCargoNo StyleNo CodeNo And some Attributes
        'If Attributes is Null use ""
        '***************Get Sql String Of InItem Sum
        Dim rec As Recordset
        ' Counts only unlocked, confirmed lines. Example: 20 packages with 3 frozen and 5 shipped
        ' leaves 12.
        Dim strSQL As String = "Select case when Sum(InPackageQty-InItemFreezePkgPCS-InItemOutPkgQty) is null then 0 else Sum(InPackageQty-InItemFreezePkgPCS-InItemOutPkgQty) end from WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInItem.ItemLock=0  and WMSInItem.ConfirmFlag=1  "
        strSQL = strSQL & " And InItemCargoNo='" & Replace(strCargoNo, "'", "''") & "'"
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21011)) = 1 Then
            strSQL = strSQL & " And InItemStyleNo='" & Replace(strStyleNo, "'", "''") & "'"
        End If

        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21012)) = 1 Then
            strSQL = strSQL & " And InItemCodeNo='" & Replace(strCodeNo, "'", "''") & "'"
        End If
        strSQL = strSQL & " And InCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        rec = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rec.EOF Then
            ' A negative package balance is reported as 0.
            If G_objService.SB_MyVal(rec.Fields(0).Value) >= 0 Then
                Return G_objService.SB_MyVal(rec.Fields(0).Value)
            Else
                Return 0
            End If
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' This per-line form ignores frozen and customer quantities and the lock flag. A line that is
    ''' missing, or whose main record is missing because of the join, yields 0.
    ''' </summary>
    Public Function QtyMaxRest(ByVal lInItemID As Integer) As Integer
        'To Calculate the MAX Qty of Rest By lInItemID
        Dim rec As Recordset
        Dim strSQL As String = "Select InItemQty-InItemOutQty from WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID and WMSInItem.InItemID=" & lInItemID.ToString
        rec = G_objService.DB_ExecSelectSQL(strSQL)

        If Not rec.EOF Then
            Return G_objService.SB_MyVal(rec.Fields(0).Value)
        Else
            Return 0
        End If


    End Function


    ''' <summary>
    ''' Package balance for one line, with no frozen deduction and no clamp at 0.
    ''' </summary>
    Public Function QtyPkgMaxRest(ByVal lInItemID As Integer) As Integer
        'To Calculate the MAX Qty of Rest By lInItemID
        Dim rec As Recordset
        Dim strSQL As String = "Select InPackageQty-InItemOutPkgQty from WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID and WMSInItem.InItemID=" & lInItemID.ToString
        rec = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rec.EOF Then
            Return G_objService.SB_MyVal(rec.Fields(0).Value)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Adds one pallet detail row holding all or part of an inbound line's pieces that are not yet
    ''' on a pallet. It returns True only after SaveToDB succeeds; every failure jumps to ExitHere
    ''' with the result still False.
    ''' </summary>
    Public Function WMSInItemAddToPallet(ByVal lInItemID As Integer, ByVal lPalletID As Integer, ByVal bAllAdd As Boolean, Optional ByVal lQty As Decimal = 0) As Boolean
        Dim rec As New Recordset
        Dim rec2 As New Recordset
        Dim objPalletDtl As New WMSPalletDtl
        Dim blnIsOK As Boolean = False
        Dim nMaxQty As Integer
        Dim nOldCountAllocated As Integer
        objPalletDtl.SetService(G_objService)
        If lPalletID <= 0 Then
            strErrorMsg = "请先托盘记录!"
            GoTo ExitHere
        End If
        ' Pieces already placed are summed across every pallet holding this inbound line.
        rec2 = G_objService.DB_ExecSelectSQL("Select Sum(PalletInCount) from WMSPalletDtl Where InItemID=" & lInItemID)
        If Not rec2.EOF Then
            nOldCountAllocated = G_objService.SB_MyVal(rec2.Fields(0).Value)
        End If

        rec = G_objService.DB_ExecSelectSQL("Select InItemQty,InQtyPerPackage  from WMSInItem Where InItemID=" & lInItemID)
        If Not rec.EOF Then
            ' Capacity is the line's total received quantity, not the quantity left after
            ' shipping.
            nMaxQty = G_objService.SB_MyVal(rec.Fields(0).Value)
        Else
            strErrorMsg = "找不到对应的入库明细!"
            GoTo ExitHere
        End If
        ' Example: 100 received and 60 already palletized leaves 40; bAllAdd puts all 40 on the
        ' pallet, otherwise lQty must be at most 40.
        If nMaxQty > nOldCountAllocated Then
            objPalletDtl.ClearData(False)
            objPalletDtl.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Added
            If bAllAdd = True Then
                objPalletDtl.PalletInCount = nMaxQty - nOldCountAllocated
            Else
                If lQty <= nMaxQty - nOldCountAllocated Then
                    objPalletDtl.PalletInCount = lQty
                Else
                    strErrorMsg = "要求装入托盘的件数不能超过未装托盘的件数!"
                    GoTo ExitHere
                End If
            End If

            objPalletDtl.PalletID = lPalletID
            objPalletDtl.InItemID = lInItemID
            ' A zero pieces-per-package value is rejected before it can be used as a divisor
            ' below.
            If G_objService.SB_MyVal(rec.Fields(1).Value) = 0 Then
                strErrorMsg = "入库明细的每包件数不能为0!"
                GoTo ExitHere
            End If
            ' Packages are rounded up: 40 pieces at 12 per package gives 3.33, which becomes 4.
            objPalletDtl.PackageQty = Math.Ceiling(objPalletDtl.PalletInCount / G_objService.SB_MyVal(rec.Fields(1).Value))
            If Not objPalletDtl.SaveToDB(-1) Then
                strErrorMsg = objPalletDtl.ErrorMessage
                GoTo ExitHere

            End If

            blnIsOK = True

        Else
            strErrorMsg = "此货物已经全部装入托盘!"
            GoTo ExitHere
        End If
        ' The result is assigned only here, so every GoTo ExitHere leaves it False.
        WMSInItemAddToPallet = blnIsOK
ExitHere:

    End Function


    ''' <summary>
    ''' Builds a pre-outbound plan from the order bill, allocates stock automatically and converts
    ''' the plan into an actual outbound record. The call is refused, returning False, once any
    ''' outbound record already exists for the order bill.
    ''' </summary>
    Public Function MakeOBLOutMain(ByVal lMyOrderBillID As Integer) As Boolean
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            MakeOBLOutMain = False
            Exit Function
        End If
        Dim strSQL As String
        Dim rec As ADODB.Recordset
        strSQL = "Select * From WMSOutMain Where OrderBillID=" & CStr(lMyOrderBillID)
        rec = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rec.EOF Then
            strErrorMsg = "此托单已经生成过实际出库，不可操作！"
            Exit Function
        End If
        Dim lMyOutPreMainID As Integer
        ' A positive ID means the plan was created; otherwise the message left by
        ' MakeOBLOutPreMain is appended to the failure text below.
        lMyOutPreMainID = MakeOBLOutPreMain(0, lMyOrderBillID)

        If lMyOutPreMainID > 0 Then
            Dim ModWHOut As New WMSOutPreMain()
            ModWHOut.SetService(G_objService)
            ' Allocation must succeed before conversion, because MakeToOutMain works from the
            ' allocated plan.
            If ModWHOut.MakeAllocateAuto(0, lMyOutPreMainID, "", "") Then
                If ModWHOut.MakeToOutMain(lMyOutPreMainID) Then
                    MakeOBLOutMain = True
                Else
                    strErrorMsg = "生成入库计划成功，生成实际出库失败!" & ModWHOut.ErrorMessage
                    MakeOBLOutMain = False
                End If

            Else
                strErrorMsg = "生成入库计划成功，自动配货失败!" & ModWHOut.ErrorMessage
                ' Only an allocation failure triggers MakeAllocateCancel; a failed conversion at
                ' the previous step leaves the allocation as it is.
                ModWHOut.MakeAllocateCancel(lMyOutPreMainID)
                MakeOBLOutMain = False
            End If


        Else
            strErrorMsg = "生成入库计划失败!" & strErrorMsg
            MakeOBLOutMain = False
        End If

    End Function


    ''' <summary>
    ''' Confirms the inbound quantities of an order bill, refusing once an actual inbound record
    ''' exists for it; that early exit returns False.
    ''' </summary>
    Public Function MakeOBLQtyCert(ByVal lMyOrderBillID As Integer) As Boolean
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            MakeOBLQtyCert = False
            Exit Function
        End If
        Dim strSQL As String
        Dim rec As ADODB.Recordset
        strSQL = "Select * From WMSInMain Where OrderBillID=" & CStr(lMyOrderBillID)
        rec = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rec.EOF Then
            strErrorMsg = "此托单已经生成过实际入库，不可操作！"
            Exit Function
        End If
        ' Overwrites the planned pieces and packages with the ready figures on every pre-inbound
        ' line of the order bill.
        strSQL = "Update WMSInPreItem Set InPreItemQty=ReadyItemQty,InPrePackageQty=ReadyItemPkgQty Where WMSInPreItem.OrderBillID=" & CStr(lMyOrderBillID)
        ' The result is whatever DB_ExecUpdateSQL reports for the update.
        MakeOBLQtyCert = G_objService.DB_ExecUpdateSQL(strSQL)
    End Function
End Class
