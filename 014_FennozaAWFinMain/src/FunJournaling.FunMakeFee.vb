' Builds a priced fee list from a fee template group, and also holds row-match predicates for
' DataRow filtering. LoadFromFeeGroup clears the shared oFees list, and LoadFromFee fills it from
' the TsInputFee rows of the group, adding each fee type's tax amount. The fill then goes to
' LoadHBLWithFeeItem or LoadOBLWithFeeItem, depending on the share type. These load the bill and
' set each fee's party number, unit count and amount. SetService must succeed before any load,
' because every query goes through G_objService. Results are read from PriceFeeItems, and failures
' from ErrorMessage.
Imports ADODB
Imports Fennoza.CalvoBex
Imports Fennoza.CalvoBex.SysConst
Imports Fennoza.LanleTec
Imports Fennoza.DorneZo
Partial Public Class FunJournaling
    Inherits SvcHBill

    Partial Friend Class cs

        Partial Friend Class ct

            ''' <summary>
            ''' Matches a row to the current row aoc of aod.aob: same session number, d1 one less
            ''' than the Year value, and d2 equal to Month. For example, Year 10 and Month 3 match
            ''' d1 = 9, d2 = 3. Because And is used rather than AndAlso, all three field reads run
            ''' even when an earlier test fails.
            ''' </summary>
            Public Function aog(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("VouCostCenterNo") = aod.aob.Rows(aoc)("Session").ToString() And r.Field(Of Integer)("d1") = Val(aod.aob.Rows(aoc)("Year").ToString()) - 1 And r.Field(Of Integer)("d2") = Val(aod.aob.Rows(aoc)("Month").ToString())
            End Function

            ''' <summary>
            ''' Matches sales-plan rows whose session, year and month equal those of row aoc in
            ''' aod.aob. The Integer fields are compared with the String values of Year and Month,
            ''' which relies on implicit conversion.
            ''' </summary>
            Public Function aoh(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("SalesPlansessionNo") = aod.aob.Rows(aoc)("Session").ToString() And r.Field(Of Integer)("SalesPlanYear") = aod.aob.Rows(aoc)("Year").ToString() And r.Field(Of Integer)("SalesPlanMonth") = aod.aob.Rows(aoc)("Month").ToString()
            End Function

            ''' <summary>
            ''' Applies the same session, year and month test as aoh.
            ''' </summary>
            Public Function aoi(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("SalesPlansessionNo") = aod.aob.Rows(aoc)("Session").ToString() And r.Field(Of Integer)("SalesPlanYear") = aod.aob.Rows(aoc)("Year").ToString() And r.Field(Of Integer)("SalesPlanMonth") = aod.aob.Rows(aoc)("Month").ToString()
            End Function
        End Class
    End Class

    ''' <summary>
    ''' Holds the DataTable aoj that cv.aom reads its comparison values from.
    ''' </summary>
    Friend Class cu
        Public aoj As DataTable

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The table reference is shared, not cloned, so changes made through either instance are
        ''' seen by both.
        ''' </summary>
        Public Sub New(ByVal other As cu)
            If other IsNot Nothing Then
                aoj = other.aoj
            End If
        End Sub

        ''' <summary>
        ''' Predicate object that compares rows against row aok of the aoj table in its owner aol.
        ''' </summary>
        Friend Class cv
            Public aok As Integer
            Public aol As cu

            Public Sub New()
            End Sub

            ''' <summary>
            ''' Only the row index aok is copied, so aol must be assigned before aom is called on
            ''' the copy.
            ''' </summary>
            Public Sub New(ByVal other As cv)
                If other IsNot Nothing Then
                    aok = other.aok
                End If
            End Sub

            ''' <summary>
            ''' True when MAs, b1, b2 and b3 equal the trimmed MAs, a1, a2 and ProfitCenterNameC of
            ''' row aok, and bn is not 1. Every comparison is evaluated, so a missing column in
            ''' either row throws even when an earlier test is already false.
            ''' </summary>
            Public Function aom(ByVal o As DataRow) As Boolean
                Return o.Field(Of String)("MAs") = Trim(aol.aoj.Rows(aok)("MAs")) And o.Field(Of String)("b1") = Trim(aol.aoj.Rows(aok)("a1")) And o.Field(Of String)("b2") = Trim(aol.aoj.Rows(aok)("a2")) And o.Field(Of String)("b3") = Trim(aol.aoj.Rows(aok)("ProfitCenterNameC")) And o.Field(Of Integer)("bn") <> 1
            End Function
        End Class
    End Class
End Class

Public Class FunMakeFee
    Inherits SysBaseCargo
    '=============报价所用的费用列表
    Dim lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Set only by LoadFromFeeGroup's two template failures and never cleared, so after a later
    ''' success it can still hold an earlier message.
    ''' </summary>
    Dim strErrorMsg As String
    ''' <summary>
    ''' Shared fee list: LoadFromFeeGroup rebuilds it, and PriceFeeItems exposes it.
    ''' </summary>
    Dim oFees As FunFeeItems = New FunFeeItems()

    ''' <summary>
    ''' Passes the service to the base class only while its database connection is open; otherwise
    ''' nothing is set and False is returned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            Return G_SetService(objSvc)
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public ReadOnly Property PriceFeeItems() As FunFeeItems
        Get
            Return oFees
        End Get
    End Property

    '根据模板计算价格
    Public Function LoadFromFMSFeeGroup(ByVal strMyFeeGroupNo As String, ByVal lMyTabType As SvcTabShareTypeConstants, ByVal lMyKey As Integer, Optional ByVal lMyLoadType As Integer = 0) As Boolean
        ' Returns exactly the result of LoadFromFeeGroup.
        If LoadFromFeeGroup(strMyFeeGroupNo, lMyTabType, lMyKey, lMyLoadType) = False Then
            Return False
        End If
        LoadFromFMSFeeGroup = True
    End Function

    ''' <summary>
    ''' Fills party numbers, units and amounts for a house bill. The ByRef oFees parameter hides the
    ''' field of the same name, so only the list passed in is changed. If the bill fails to load,
    ''' False is returned and the list is untouched.
    ''' </summary>
    Public Function LoadHBLWithFeeItem(ByVal lMyHBillID As Integer, ByRef oFees As FunFeeItems) As Boolean
        Dim oMyCargo As SvcCBPartBill = New SvcCBPartBill
        oMyCargo.SetService(G_objService)

        If oMyCargo.LoadFromDB(lMyHBillID) = False Then
            Return False
        End If
        For lndex As Integer = 0 To oFees.Count - 1
            ' Delivery, Saleman, Documentation and Operation have empty branches and keep whatever
            ' FeeObjectNo the template set. Unknown object types are cleared to an empty string.
            Select Case oFees.Item(lndex).FeeObjectType
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectCustomer
                    oFees.Item(lndex).FeeObjectNo = oMyCargo.Obj_Customer.CustomerNo
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectAgent
                    oFees.Item(lndex).FeeObjectNo = oMyCargo.Obj_OrderBill.AgentNo
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectCarrier
                    oFees.Item(lndex).FeeObjectNo = oMyCargo.Obj_OrderBill.CarrierNo
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectBookingAgent
                    oFees.Item(lndex).FeeObjectNo = oMyCargo.Obj_OrderBill.BookingAgentNo
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectCustom
                    oFees.Item(lndex).FeeObjectNo = oMyCargo.Obj_Custom.CustomAgentNo
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectWarehouse
                    oFees.Item(lndex).FeeObjectNo = oMyCargo.Obj_HBill.WearHouseNo
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectDelivery
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectSaleman
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectDocumentation
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectOperation
                Case Else
                    oFees.Item(lndex).FeeObjectNo = ""
            End Select

            ' Weight, volume, ton and piece based units take counts from the bill. Mix gives 0, so
            ' its amount becomes 0. Batch, container-type and unknown unit types count as 1.
            Select Case oFees.Item(lndex).UnitType
                Case SvcUnitTypeConstants.SvcUnitTypeKG
                    oFees.Item(lndex).Unit = oMyCargo.Obj_HBill.PreWT
                Case SvcUnitTypeConstants.SvcUnitTypeCBM
                    oFees.Item(lndex).Unit = oMyCargo.Obj_HBill.PreVol
                Case SvcUnitTypeConstants.SvcUnitTypeTon
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Sea.ConWTCount
                Case SvcUnitTypeConstants.SvcUnitTypeBool
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeFeeWeight
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Quantity.FeeWeightCount
                Case SvcUnitTypeConstants.SvcUnitTypeMix
                    oFees.Item(lndex).Unit = 0
                Case SvcUnitTypeConstants.SvcUnitTypePCS
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Quantity.QuantityCount
                Case SvcUnitTypeConstants.SvcTabUnitTypeBatch
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcTabUnitTypeTEU
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcTabUnitTypeCustomDoc
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeViewData
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeTrailer
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeContainer
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeBatch
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeFBL
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeCarton
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeTEUHigh
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeOverW
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Quantity.FeeWeightCount
                Case SvcUnitTypeConstants.SvcUnitTypeOverWt
                    oFees.Item(lndex).Unit = oMyCargo.Obj_HBill.PreWT
                Case SvcUnitTypeConstants.SvcUnitTypeOverBatch
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeOverPCS
                    oFees.Item(lndex).Unit = oMyCargo.Obj_HBill.PreQty
                Case SvcUnitTypeConstants.SvcUnitTypeContainer_20GP
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Sea.Con20GPCount
                Case SvcUnitTypeConstants.SvcUnitTypeContainer_40GP
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Sea.Con40GPCount
                Case SvcUnitTypeConstants.SvcUnitTypeContainer_40HC
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Sea.Con40HCCount
                Case Else
                    oFees.Item(lndex).Unit = 1
            End Select

            '计算各项费用的计算
            oFees.Item(lndex).FeeAmount = oFees.Item(lndex).Unit * oFees.Item(lndex).UnitPrice
        Next
        Return True
    End Function

    ''' <summary>
    ''' Same fill as LoadHBLWithFeeItem, but for an order bill, with a minimum-fee adjustment after
    ''' each amount.
    ''' </summary>
    Public Function LoadOBLWithFeeItem(ByVal lMyOrderBillID As Integer, ByRef oFees As FunFeeItems) As Boolean
        Dim oMyCargo As SvcCBWholeBill = New SvcCBWholeBill
        oMyCargo.SetService(G_objService)

        If oMyCargo.LoadFromDB(lMyOrderBillID) = False Then
            Return False
        End If

        For lndex As Integer = 0 To oFees.Count - 1
            Select Case oFees.Item(lndex).FeeObjectType
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectCustomer
                    oFees.Item(lndex).FeeObjectNo = oMyCargo.Obj_Customer.CustomerNo
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectAgent
                    oFees.Item(lndex).FeeObjectNo = oMyCargo.Obj_OrderBill.AgentNo
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectCarrier
                    oFees.Item(lndex).FeeObjectNo = oMyCargo.Obj_OrderBill.CarrierNo
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectBookingAgent
                    oFees.Item(lndex).FeeObjectNo = oMyCargo.Obj_OrderBill.BookingAgentNo
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectCustom
                    oFees.Item(lndex).FeeObjectNo = oMyCargo.Obj_Custom.CustomAgentNo
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectWarehouse
                    ' Unlike the house bill path, the warehouse number comes from the order bill
                    ' itself.
                    oFees.Item(lndex).FeeObjectNo = oMyCargo.Obj_OrderBill.WearHouseNo
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectDelivery
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectSaleman
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectDocumentation
                Case SvcTabFeeObjectConstants.SvcTabFeeObjectOperation
                Case Else
                    oFees.Item(lndex).FeeObjectNo = ""
            End Select

            Select Case oFees.Item(lndex).UnitType
                Case SvcUnitTypeConstants.SvcUnitTypeKG
                    ' KG uses the quantity weight total here, where the house bill path uses
                    ' PreWT.
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Quantity.WeightCount
                Case SvcUnitTypeConstants.SvcUnitTypeCBM
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Quantity.VolumnCount
                Case SvcUnitTypeConstants.SvcUnitTypeTon
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Sea.ConWTCount
                Case SvcUnitTypeConstants.SvcUnitTypeBool
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeFeeWeight
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Quantity.FeeWeightCount
                Case SvcUnitTypeConstants.SvcUnitTypeMix
                    oFees.Item(lndex).Unit = 0
                Case SvcUnitTypeConstants.SvcUnitTypePCS
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Quantity.QuantityCount
                Case SvcUnitTypeConstants.SvcTabUnitTypeBatch
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcTabUnitTypeTEU
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcTabUnitTypeCustomDoc
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeViewData
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeTrailer
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeContainer
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeBatch
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeFBL
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeCarton
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeTEUHigh
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeOverW
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Quantity.FeeWeightCount
                Case SvcUnitTypeConstants.SvcUnitTypeOverWt
                    ' A positive sub-quantity weight takes priority; a zero or negative one falls
                    ' back to the total quantity weight.
                    If oMyCargo.Obj_SubQty.WeightCount > 0 Then
                        oFees.Item(lndex).Unit = oMyCargo.Obj_SubQty.WeightCount
                    Else
                        oFees.Item(lndex).Unit = oMyCargo.Obj_Quantity.WeightCount
                    End If
                Case SvcUnitTypeConstants.SvcUnitTypeOverBatch
                    oFees.Item(lndex).Unit = 1
                Case SvcUnitTypeConstants.SvcUnitTypeOverPCS
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Quantity.QuantityCount
                Case SvcUnitTypeConstants.SvcUnitTypeContainer_20GP
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Sea.Con20GPCount
                Case SvcUnitTypeConstants.SvcUnitTypeContainer_40GP
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Sea.Con40GPCount
                Case SvcUnitTypeConstants.SvcUnitTypeContainer_40HC
                    oFees.Item(lndex).Unit = oMyCargo.Obj_Sea.Con40HCCount
                Case Else
                    oFees.Item(lndex).Unit = 1
            End Select

            '计算各项费用的计算
            oFees(lndex).FeeAmount = oFees.Item(lndex).Unit * oFees.Item(lndex).UnitPrice
            '检查费用是否大于最小值，小于最小值也不行，小于零，大于最小值也不行
            If oFees.Item(lndex).MinFee > 0 Then
                ' The check is strict at both ends: an amount of 30 with MinFee 50 becomes 50,
                ' while an amount of 0 stays 0 and an amount equal to MinFee is unchanged.
                If 0 < oFees.Item(lndex).FeeAmount And oFees.Item(lndex).FeeAmount < oFees.Item(lndex).MinFee Then
                    oFees.Item(lndex).FeeAmount = oFees.Item(lndex).MinFee
                End If
                If oFees.Item(lndex).FeeAmount < 0 And oFees.Item(lndex).FeeAmount > oFees.Item(lndex).MinFee Then
                    oFees.Item(lndex).FeeAmount = oFees.Item(lndex).MinFee
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds oFees from the template, then prices it for a house bill (SvcTabShareHBL) or an
    ''' order bill (SvcTabSharOBL), using lMyKey as the bill ID. Other share types leave the
    ''' template values unpriced.
    ''' </summary>
    Public Function LoadFromFeeGroup(ByVal strMyFeeGroupNo As String, ByVal lMyTabType As SvcTabShareTypeConstants, ByVal lMyKey As Integer, Optional ByVal lMyLoadType As Integer = 0) As Boolean
        Dim lError As Integer

        ' Clearing first means any failure below leaves an empty or template-only list, never
        ' items left from an earlier call.
        oFees.RemoveAll()
        If LoadFromFee(strMyFeeGroupNo, oFees) = False Then
            strErrorMsg = "费用模板记载出错！"
            Return False
        End If
        ' LoadFromFee can return True without adding anything when every TsInputFee row fails to
        ' load, so this count check catches that case.
        If oFees.Count <= 0 Then
            strErrorMsg = "费用模板没有明细！"
            Return False
        End If

        lError = 0
        ' A negative type or key returns False with no message set, although oFees already holds
        ' the template items.
        If lMyTabType < 0 Or lMyKey < 0 Then
            Return False
        End If

        '根据实际情况计算
        Select Case lMyTabType
            ' The results of the bill loaders are ignored, so this method returns True even when
            ' the bill could not be loaded and amounts were not computed.
            Case SvcTabShareTypeConstants.SvcTabShareHBL
                LoadHBLWithFeeItem(lMyKey, oFees)
            Case SvcTabShareTypeConstants.SvcTabSharOBL
                LoadOBLWithFeeItem(lMyKey, oFees)
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Appends one FunFeeItem to oFees for each TsInputFee row in the group. It returns False for a
    ''' blank group number, a failed query or no matching rows.
    ''' </summary>
    Public Function LoadFromFee(ByVal strFeeGroupNo As String, ByRef oFees As FunFeeItems) As Boolean
        Dim oTable As DataTable
        Dim oFeeStd As TsInputFee
        Dim strSql As String

        If strFeeGroupNo.Trim = "" Then
            Return False
        End If

        ' A single TsInputFee object is reused: each LoadFromDB call overwrites it before its
        ' values are copied into a new FunFeeItem.
        oFeeStd = New TsInputFee
        oFeeStd.SetService(G_objService)
        ' Single quotes in the group number are doubled so that the value stays inside the SQL
        ' string literal.
        strSql = "Select InputFeeID From TsInputFee Where FeeGroupNo=" + "'" + strFeeGroupNo.Replace("'", "''") + "'"
        oTable = G_objService.DB_ExecSelectSQLTable(strSql, False)
        If oTable Is Nothing Then
            Return False
        End If

        If oTable.Rows.Count = 0 Then
            Return False
        End If

        Dim oRow As DataRow
        Dim oFee As FunFeeItem
        For Each oRow In oTable.Rows
            ' Rows whose ID fails to load are skipped without any error being recorded.
            If oFeeStd.LoadFromDB(CInt(oRow("InputFeeID"))) Then
                '将原来的对象输入到新的费用上
                oFee = New FunFeeItem
                oFee.FeeTypeNo = oFeeStd.FeeTypeNo
                oFee.CreditDebitType = oFeeStd.CreditDebitType
                oFee.CurrencyType = oFeeStd.CurrencyType
                oFee.FeePayType = oFeeStd.FeePayType

                If oFee.FeeTypeNo <> "" Then
                    Dim mystr As String
                    Dim rs_temp As Recordset
                    mystr = "select TaxAmount from MTFeeType where FeeTypeNo='" & oFee.FeeTypeNo.Replace("'", "''") & "' "
                    rs_temp = G_objService.DB_ExecSelectSQL(mystr, False)
                    ' If the fee type has no row in MTFeeType, TaxAmount keeps the item's default
                    ' value.
                    If Not rs_temp.EOF Then
                        oFee.TaxAmount = G_objService.SB_MyVal(rs_temp.Fields("TaxAmount").Value)

                    End If

                End If
                oFee.FeeObjectType = oFeeStd.FeeObjectType
                oFee.UnitPrice = oFeeStd.UnitPrice
                oFee.UnitType = oFeeStd.UnitType
                oFee.UnitType1 = oFeeStd.UnitType1
                oFee.MinFee = oFeeStd.MinFee
                oFee.MaxFee = oFeeStd.MaxFee
                ' The template's default party number is copied only when it is non-empty. For a
                ' listed party type, the bill loaders then replace it.
                If oFeeStd.DefObjectNo.Length > 0 Then
                    oFee.FeeObjectNo = oFeeStd.DefObjectNo
                End If
                '增加部门编码
                oFee.DepartmentNo = oFeeStd.DepartmentNo
                '增加BusinessType
                oFee.BusinessType = oFeeStd.BusinessType
                oFee.MinFee = oFeeStd.MinFee
                oFee.ProfitCenterNo = oFeeStd.ProfitCenterNo
                oFee.UnitPriceCC = oFeeStd.UnitPriceCC
                oFee.UnitType = oFeeStd.UnitType
                ' The stock day range is copied as is; nothing in this class reads it.
                oFee.StkFromDayCount = oFeeStd.StkFromDayCount
                oFee.StkToDayCount = oFeeStd.StkToDayCount
                oFees.Add(oFee)
            End If
        Next
        ' True means the query found rows, not that any item was added.
        Return True
    End Function

End Class
