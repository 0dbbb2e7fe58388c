' Computes remaining stock for warehouse inbound lines, sums quantities already planned for
' outbound, puts inbound lines on pallets, and turns an order bill into outbound or
' confirmed-quantity records. SetService must succeed first, because every other method runs its
' SQL through the G_objService it stores. A failing method writes its reason to strErrorMsg, and
' callers read it through ErrorMessage. The style and code filters in the quantity queries apply
' only when system values 21011 and 21012 equal 1.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysCommService
Imports CalvoBex.SysBaseModule
Imports CalvoBex.SysBaseCargo
Imports aBaseModule = CalvoBex.SysBaseModule
Imports LanleTec.FMSMainBaseModule

Partial Public Class WMSFunMain
    Implements CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Holds the last failure message. Success never clears it, so after a True result ErrorMessage
    ''' may still show an older message.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' Stores the server only when its database is connected. On False, G_objService keeps whatever
    ''' it held before.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean Implements CalvoBex.SysBaseCargo.SetService
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property ErrorMessage As String Implements CalvoBex.SysBaseCargo.ErrorMessage
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Free stock = received minus shipped minus frozen minus the three customer-reserved
    ''' quantities, counting only unlocked items.
    ''' </summary>
    Public Function QtyMaxRest(ByVal strCargoNo As String, ByVal strStyleNo As String, ByVal strCodeNo As String, ByVal strAttSQL As String, Optional ByVal strCustomerNo As String = "") As Integer
        Dim objRecTemp As ADODB.Recordset
        ' The CASE turns the NULL sum from no matching rows into 0. No ConfirmFlag filter is
        ' applied and the total is not clamped, so unconfirmed receipts count and the result can
        ' be negative.
        Dim strSQL As String = "Select case when Sum(InItemQty-InItemOutQty-InItemFreezePCS-InItemQtyCus1-InItemQtyCus2-InItemQtyCus3) is null then 0 else Sum(InItemQty-InItemOutQty-InItemFreezePCS-InItemQtyCus1-InItemQtyCus2-InItemQtyCus3) end from WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInItem.ItemLock=0   "
        ' Doubling single quotes keeps the value inside the SQL string literal.
        strSQL += " And InItemCargoNo='" & Replace(strCargoNo, "'", "''") & "'"
        ' When system value 21011 is not 1, every style of the cargo is summed together.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21011)) = 1 Then strSQL += " And InItemStyleNo='" & Replace(strStyleNo, "'", "''") & "'"
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21012)) = 1 Then strSQL += " And InItemCodeNo='" & Replace(strCodeNo, "'", "''") & "'"
        ' The customer filter is always added, so the default "" matches only rows whose customer
        ' number is empty.
        strSQL += " And InCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"
        ' Extra conditions in strAttSQL are merged by SB_AddSQLString after the fixed filters.
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)

        objRecTemp = G_objService.DB_ExecSelectSQL(strSQL)

        ' An aggregate query returns one row, so the EOF branch is only a fallback.
        If Not objRecTemp.EOF Then
            Return G_objService.SB_MyVal(objRecTemp.Fields(0).Value)
        Else
            Return 0
        End If
    End Function

    Public Function OutPreItemQtyMaxRest(ByVal strCargoNo As String, ByVal strStyleNo As String, ByVal strCodeNo As String, ByVal strAttSQL As String, Optional ByVal strCustomerNo As String = "") As Integer
        Dim objRecTemp As ADODB.Recordset
        ' Sums ReadyItemQty over matching pre-outbound lines, and ISNULL gives 0 when none match.
        ' The same style, code and customer filters as QtyMaxRest apply.
        Dim strSQL As String = "Select ISNULL(Sum(ReadyItemQty),0) from WMSOutPreItem,WMSOutPreMain Where WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID "
        strSQL += " And OutPreItemCargoNo='" & Replace(strCargoNo, "'", "''") & "'"
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21011)) = 1 Then strSQL += " And OutPreItemStyleNo='" & Replace(strStyleNo, "'", "''") & "'"
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21012)) = 1 Then strSQL += " And OutPreItemCodeNo='" & Replace(strCodeNo, "'", "''") & "'"
        strSQL += " And PreOutCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)

        objRecTemp = G_objService.DB_ExecSelectSQL(strSQL)

        If Not objRecTemp.EOF Then
            Return G_objService.SB_MyVal(objRecTemp.Fields(0).Value)
        Else
            Return 0
        End If
    End Function


    Public Function QtyPkgMaxRest(ByVal strCargoNo As String, ByVal strStyleNo As String, ByVal strCodeNo As String, ByVal strAttSQL As String, Optional ByVal strCustomerNo As String = "") As Integer
        Dim objRecTemp As ADODB.Recordset
        ' Package-level free stock counts only confirmed receipts (ConfirmFlag=1) and subtracts no
        ' customer reservations, unlike the piece-level QtyMaxRest.
        Dim strSQL As String = "Select case when Sum(InPackageQty-InItemFreezePkgPCS-InItemOutPkgQty) is null then 0 else Sum(InPackageQty-InItemFreezePkgPCS-InItemOutPkgQty) end from WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInItem.ItemLock=0  and WMSInMain.ConfirmFlag=1  "
        strSQL += " And InItemCargoNo='" & Replace(strCargoNo, "'", "''") & "'"
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21011)) = 1 Then strSQL += " And InItemStyleNo='" & Replace(strStyleNo, "'", "''") & "'"
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21012)) = 1 Then strSQL += " And InItemCodeNo='" & Replace(strCodeNo, "'", "''") & "'"
        strSQL += " And InCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)

        objRecTemp = G_objService.DB_ExecSelectSQL(strSQL)

        If Not objRecTemp.EOF Then
            ' Negative totals are clamped, e.g. a sum of -3 returns 0.
            If G_objService.SB_MyVal(objRecTemp.Fields(0).Value) >= 0 Then
                Return G_objService.SB_MyVal(objRecTemp.Fields(0).Value)
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

    Public Function QtyMaxRest(ByVal lInItemID As Integer) As Integer
        Dim objRecTemp As ADODB.Recordset
        ' This single-line overload subtracts only shipped quantity and ignores frozen, reserved
        ' and ItemLock. An unknown ID gives no row and returns 0.
        Dim strSQL As String = "Select InItemQty-InItemOutQty from WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID and WMSInItem.InItemID=" & lInItemID.ToString
        objRecTemp = G_objService.DB_ExecSelectSQL(strSQL)
        If Not objRecTemp.EOF Then
            Return G_objService.SB_MyVal(objRecTemp.Fields(0).Value)
        Else
            Return 0
        End If
    End Function

    Public Function QtyPkgMaxRest(ByVal lInItemID As Integer) As Integer
        Dim objRecTemp As ADODB.Recordset
        ' Packages received minus packages shipped for one line, with no freeze deduction and no
        ' clamp.
        Dim strSQL As String = "Select InPackageQty-InItemOutPkgQty from WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID and WMSInItem.InItemID=" & lInItemID.ToString
        objRecTemp = G_objService.DB_ExecSelectSQL(strSQL)
        If Not objRecTemp.EOF Then
            Return G_objService.SB_MyVal(objRecTemp.Fields(0).Value)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Adds an inbound line to a pallet. With bAllAdd the passed lQty is ignored and replaced by
    ''' the quantity not yet on any pallet.
    ''' </summary>
    Public Function WMSInItemAddToPallet(ByVal lInItemID As Integer, ByVal lPalletID As Integer, ByVal bAllAdd As Boolean, Optional ByVal lQty As Decimal = 0) As Boolean
        Dim objPallet As WMSPallet
        If lPalletID <= 0 Then
            strErrorMsg = "请先选择托盘!"
            Return False
        End If

        If bAllAdd Then
            Dim lPalletQty As Single = 0.0
            Dim lInItemQty As Single = 0.0
            Dim objRecTemp As ADODB.Recordset
            ' Total already placed on pallets for this line, or 0 when none is.
            objRecTemp = G_objService.DB_ExecSelectSQL("Select Sum(PalletInCount) from WMSPalletDtl Where InItemID=" & lInItemID)
            If Not objRecTemp.EOF Then lPalletQty = G_objService.SB_MyVal(objRecTemp.Fields(0).Value)
            ' InQtyPerPackage is selected, but only field 0, the line quantity, is read.
            objRecTemp = G_objService.DB_ExecSelectSQL("Select InItemQty,InQtyPerPackage  from WMSInItem Where InItemID=" & lInItemID)
            If Not objRecTemp.EOF Then lInItemQty = G_objService.SB_MyVal(objRecTemp.Fields(0).Value)
            ' Example: InItemQty 100 with 60 already palletized gives lQty 40. A fully palletized
            ' line gives 0 and fails below.
            lQty = lInItemQty - lPalletQty
        End If
        ' Rejects both a manual quantity of zero or less and an all-add with nothing left.
        If lQty <= 0 Then
            strErrorMsg = "装托数量不能为空!"
            Return False
        End If
        objPallet = New WMSPallet
        objPallet.SetService(G_objService)

        '----库位管理
        If objPallet.MakePallet(lPalletID, lInItemID, "", lQty, 1, "", 0, "", "", 0, "") Then
            Return True
        Else
            strErrorMsg = objPallet.ErrorMessage
            Return False
        End If

    End Function

    ''' <summary>
    ''' Refuses a bill that already has a WMSOutMain row. It then takes the ID returned by
    ''' MakeOBLOutPreMain, auto-allocates that plan and converts it to an actual outbound. Each step
    ''' runs only if the previous one succeeded.
    ''' </summary>
    Public Function MakeOBLOutMain(ByVal lMyOrderBillID As Integer) As Boolean
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Return False
        End If
        Dim strSQL As String = "Select * From WMSOutMain Where OrderBillID=" & lMyOrderBillID
        Dim objRec As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL)
        If Not objRec.EOF Then
            strErrorMsg = "此托单已经生成过实际出库，不可操作！"
            Return False
        End If
        Dim lOutPreMainID As Integer = MakeOBLOutPreMain(0, lMyOrderBillID)
        Dim objPreOutMain As WMSOutPreMain

        ' A non-positive ID counts as failure. Whatever strErrorMsg already holds is appended to
        ' the message.
        If lOutPreMainID > 0 Then
            '自动分配
            objPreOutMain = New WMSOutPreMain
            objPreOutMain.SetService(G_objService)
            ' Only an allocation failure triggers MakeAllocateCancel. If MakeToOutMain fails, the
            ' allocation is left in place.
            If objPreOutMain.MakeAllocateAuto(0, lOutPreMainID, "", "", "") Then
                If objPreOutMain.MakeToOutMain(lOutPreMainID) Then
                    Return True
                Else
                    strErrorMsg = "生成入库计划成功，生成实际出库失败!" & objPreOutMain.ErrorMessage
                    Return False
                End If
            Else
                strErrorMsg = "生成入库计划成功，自动配货失败!" & objPreOutMain.ErrorMessage
                objPreOutMain.MakeAllocateCancel(lOutPreMainID)
                Return False
            End If
        Else
            strErrorMsg = "生成入库计划失败!" & strErrorMsg
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only when the bill has no WMSInMain row, copies ready piece and package quantities into the
    ''' planned quantities of every pre-inbound line of the bill. The result is DB_ExecUpdateSQL's
    ''' return value.
    ''' </summary>
    Public Function MakeOBLQtyCert(ByVal lMyOrderBillID As Integer) As Boolean
        If lMyOrderBillID < 1 Then
            strErrorMsg = "OrderBillID错误！"
            Return False
        End If
        Dim strSQL As String = "Select * From WMSInMain Where OrderBillID=" & lMyOrderBillID
        Dim objRec As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL)
        If Not objRec.EOF Then
            strErrorMsg = "此托单已经生成过实际入库，不可操作！"
            Return False
        End If

        strSQL = "Update WMSInPreItem Set InPreItemQty=ReadyItemQty,InPrePackageQty=ReadyItemPkgQty Where WMSInPreItem.OrderBillID=" & lMyOrderBillID
        Return G_objService.DB_ExecUpdateSQL(strSQL)
    End Function


    ''' <summary>
    ''' Random.Next excludes its upper bound, so this yields "_00" to "_98", e.g. "_07". A new
    ''' Random is created on each call.
    ''' </summary>
    Private Function GetRandom() As String
        Dim temRandom As Random = New Random()
        Dim tempCurT As Integer = temRandom.Next(0, 99)
        Return "_" + Format(tempCurT, "00")
    End Function
End Class
