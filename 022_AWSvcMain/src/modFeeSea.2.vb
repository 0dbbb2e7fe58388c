' Builds FunFeeItem entries in memory and appends them to a caller's collection; nothing here
' saves to the database. LoadFrmFeeGrp is the core: it reads the TsInputFee records of a fee group
' and turns each one into a priced fee item. AddPriceFrtDirFee and AddPriceFrtDisFee look up the
' group number on a contract record and hand it to LoadFrmFeeGrp. The two AddDefault functions add
' placeholder fees whose type numbers come from system settings, and AddAirFrtFee adds one priced
' freight fee. Four of the six functions return a position in the collection computed from its
' Count after adding.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst

Module modFeeSea
    ''' <summary>
    ''' Appends one fee item per TsInputFee record of the group, with Unit set to dUnit and strNote
    ''' put in front of each record's note. lPayType selects list or CC prices, and strAttSQL
    ''' narrows the selection. It returns False only for an empty group number; a group with no
    ''' matching records returns True with nothing added.
    ''' </summary>
    Public Function LoadFrmFeeGrp(ByVal G_objService As CalvoBex.SysServer, ByVal strFeeGroupNo As String, ByRef oFees As FunFeeItems _
        , ByVal dUnit As Double, ByVal strNote As String, Optional ByVal lPayType As Integer = -1, Optional ByVal strAttSQL As String = "") As Boolean
        If strFeeGroupNo = "" Then Return False
        Dim rsFeeGrp As Recordset
        Dim g_strSQL As String
        Dim strInputFeeIDs As String
        '先取出当前条件下的所有派生费用的ID
        strInputFeeIDs = ""
        ' Single quotes in the group number are doubled so the value stays inside its SQL string
        ' literal.
        g_strSQL = "Select InputFeeID From TsInputFee Where FeeGroupNo='" & Replace(strFeeGroupNo, "'", "''") & "'"
        ' The extra condition is merged into the query by SB_AddSQLString, so strAttSQL must be a
        ' condition fragment the query can take.
        If Len(strAttSQL) > 0 Then g_strSQL = G_objService.SB_AddSQLString(g_strSQL, strAttSQL)
        rsFeeGrp = G_objService.DB_ExecSelectSQL(g_strSQL, False)
        ' IDs are gathered into a comma list, and the recordset is closed before any record is
        ' loaded, so only one select is open at a time. For example, IDs 7, 9 and 12 give
        ' "7,9,12," before the trailing comma is cut.
        While Not rsFeeGrp.EOF
            strInputFeeIDs = strInputFeeIDs & rsFeeGrp.Fields("InputFeeID").Value & ","
            rsFeeGrp.MoveNext()
        End While
        rsFeeGrp.Close()
        '如果没有符合条件的派生费用，则不进行任何数量的加载
        If Len(strInputFeeIDs) > 0 Then
            strInputFeeIDs = Left(strInputFeeIDs, Len(strInputFeeIDs) - 1)
        Else
            Return True
        End If
        Dim objTsInputFee As New TsInputFee
        objTsInputFee.SetService(G_objService)
        Dim lrow As Integer
        Dim lCount As Integer
        Dim oAFee As FunFeeItem
        lCount = G_objService.SB_SeperateGetCount(strInputFeeIDs, ",")
        For lrow = 1 To lCount
            ' An ID whose record fails to load is skipped without error, so fewer items than IDs
            ' may be added.
            If objTsInputFee.LoadFromDB(CInt(Val(G_objService.SB_SeperateGetItem(strInputFeeIDs, lrow, ",")))) Then
                oAFee = New FunFeeItem
                oAFee.FeeTypeNo = objTsInputFee.FeeTypeNo

                ' The charged price is the list price less the discount fraction, and
                ' UnitPriceReal keeps the undiscounted price: UnitPrice 100 with Discount 0.1
                ' gives 90 and 100. The default -1 and pay types 0 and 3 use UnitPrice, while 1
                ' and 4 use UnitPriceCC. Any other pay type leaves both prices unset.
                If lPayType < 0 Then
                    oAFee.UnitPrice = objTsInputFee.UnitPrice * (1 - objTsInputFee.Discount)
                    oAFee.UnitPriceReal = objTsInputFee.UnitPrice
                Else
                    Select Case lPayType
                        Case 0, 3
                            oAFee.UnitPrice = objTsInputFee.UnitPrice * (1 - objTsInputFee.Discount)
                            oAFee.UnitPriceReal = objTsInputFee.UnitPrice
                        Case 1, 4
                            oAFee.UnitPrice = objTsInputFee.UnitPriceCC * (1 - objTsInputFee.Discount)
                            oAFee.UnitPriceReal = objTsInputFee.UnitPriceCC
                    End Select
                End If
                oAFee.FeeAmount = objTsInputFee.UnitPrice * dUnit
                oAFee.CreditDebitType = objTsInputFee.CreditDebitType
                oAFee.CurrencyType = objTsInputFee.CurrencyType
                oAFee.AccountType = objTsInputFee.AccountType
                oAFee.FeeNote = strNote & objTsInputFee.Note
                oAFee.FeePayType = objTsInputFee.FeePayType
                oAFee.UnitType = objTsInputFee.UnitType
                oAFee.FeeObjectType = objTsInputFee.FeeObjectType
                oAFee.Unit = dUnit
                oAFee.UnitType1 = objTsInputFee.UnitType1
                oAFee.MinFee = objTsInputFee.MinFee
                oAFee.DisCount = objTsInputFee.Discount
                oAFee.TaxAmount = objTsInputFee.TaxAmount
                oAFee.FeeRule = objTsInputFee.FeeRule
                ' The default object number is copied only when it is non-empty; otherwise
                ' FeeObjectNo keeps the new item's initial value.
                If objTsInputFee.DefObjectNo.Length > 0 Then oAFee.FeeObjectNo = objTsInputFee.DefObjectNo
                oFees.Add(oAFee)
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Loads the price contract by ID and adds the fees of its TsFeeGroupCode group. It returns -1
    ''' if the group code is empty, and otherwise Count minus one. If the group added nothing, that
    ''' value points at the item that was already last, or is -1 for an empty collection.
    ''' </summary>
    Public Function AddPriceFrtDirFee(ByVal G_objService As CalvoBex.SysServer, ByRef lPriceConID As Integer, ByRef oFees As FunFeeItems, ByVal lConCount As Integer _
        , ByVal strNote As String) As Integer
        Dim objPriceCon As New PriceCon
        objPriceCon.SetService(G_objService)
        objPriceCon.LoadFromDB(lPriceConID)
        If LoadFrmFeeGrp(G_objService, objPriceCon.TsFeeGroupCode, oFees, lConCount, strNote) Then
            Return oFees.Count() - 1
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Works like AddPriceFrtDirFee, but takes the group from the distribution contract's
    ''' DisConFeeGrpNo.
    ''' </summary>
    Public Function AddPriceFrtDisFee(ByVal G_objService As CalvoBex.SysServer, ByRef lPriceDisConID As Integer, ByRef oFees As FunFeeItems, ByVal lConCount As Integer _
        , ByVal strNote As String) As Integer
        Dim objPriceConDis As New PriceDisCon
        objPriceConDis.SetService(G_objService)
        objPriceConDis.LoadFromDB(lPriceDisConID)
        If LoadFrmFeeGrp(G_objService, objPriceConDis.DisConFeeGrpNo, oFees, lConCount, strNote) Then
            Return oFees.Count() - 1
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Adds one placeholder fee whose type comes from system value 5, fixed as a debit,
    ''' service-account, other-object, cash, per-bill RMB fee with no price or amount. It returns
    ''' Count minus one, for example 3 when the collection holds 4 after the add.
    ''' </summary>
    Public Function AddDefaultFrtFee(ByVal G_objService As CalvoBex.SysServer, ByRef oFees As FunFeeItems) As Integer
        Dim oAFee As New FunFeeItem
        oAFee.FeeTypeNo = G_objService.DB_GetSystemValue(5) '设置默认的费用名称，作为找不到实际的费用名称的缺省名称
        oAFee.CreditDebitType = SvcCreditDebitConstants.DEBIT
        oAFee.AccountType = SvcAccountTypeConstants.SERVICE
        oAFee.FeeObjectType = SvcTabFeeObjectConstants.Other
        oAFee.FeePayType = SvcFeePayTypeConstants.CASHPAY
        oAFee.UnitType = SvcUnitTypeConstants.per_Bill
        oAFee.CurrencyType = SvcCurrencyTypeConstants.RMB
        oFees.Add(oAFee)
        Return oFees.Count() - 1
    End Function
    ''' <summary>
    ''' Adds one placeholder fee for each comma-separated type number in the system value at index
    ''' lNotFoundFeeSetIdx. Each has Unit lCount and the same fixed settings as AddDefaultFrtFee. It
    ''' returns Count minus the number added, which equals the Count before the call: 2 existing
    ''' items plus 3 settings gives 5 - 3 = 2.
    ''' </summary>
    Public Function AddDefaultFrtFeeNew(ByVal G_objService As CalvoBex.SysServer, ByRef oFees As FunFeeItems, ByVal lNotFoundFeeSetIdx As Integer _
            , ByVal lCount As Integer) As Integer
        Dim oAFee As FunFeeItem
        Dim i As Integer
        Dim lnum As Integer
        Dim strFeeTypeNos As String

        '此段代码是自动生成赠送费用时获取配置费用名称
        strFeeTypeNos = G_objService.DB_GetSystemValue(lNotFoundFeeSetIdx)  '获取配置费用，用逗号隔开
        lnum = G_objService.SB_SeperateGetCount(strFeeTypeNos, ",")
        For i = 1 To lnum

            oAFee = New FunFeeItem
            oAFee.FeeTypeNo = G_objService.SB_SeperateGetItem(strFeeTypeNos, i, ",")
            oAFee.CreditDebitType = SvcCreditDebitConstants.DEBIT
            oAFee.AccountType = SvcAccountTypeConstants.SERVICE
            oAFee.FeeObjectType = SvcTabFeeObjectConstants.Other
            oAFee.FeePayType = SvcFeePayTypeConstants.CASHPAY
            oAFee.UnitType = SvcUnitTypeConstants.per_Bill
            oAFee.Unit = lCount
            oAFee.CurrencyType = SvcCurrencyTypeConstants.RMB

            oFees.Add(oAFee)
        Next
        Return oFees.Count() - lnum
    End Function
    '航空运费
    Public Function AddAirFrtFee(ByVal G_objService As CalvoBex.SysServer, ByRef oFees As FunFeeItems, ByVal dUnit As Double, ByVal dUnitPrice As Double, ByVal strNote As String _
        , ByVal lCDType As Integer, ByVal lObjType As SvcTabFeeObjectConstants, ByVal lAccType As Integer) As Boolean
        ' Builds one air-freight fee whose type comes from system value 6005, priced per unit at
        ' dUnitPrice with no discount, so UnitPrice and UnitPriceReal match. The amount is price
        ' times quantity, for example 12.5 × 40 = 500. The function returns True in every case.
        Dim oAFee As New FunFeeItem
        oAFee.FeeTypeNo = G_objService.DB_GetSystemValue(6005)
        oAFee.Unit = dUnit
        oAFee.UnitPrice = dUnitPrice
        oAFee.UnitPriceReal = dUnitPrice
        oAFee.FeeAmount = oAFee.UnitPrice * oAFee.Unit
        oAFee.CreditDebitType = lCDType
        oAFee.CurrencyType = SvcCurrencyTypeConstants.RMB
        oAFee.AccountType = lAccType
        oAFee.FeeNote = strNote
        oAFee.FeePayType = SvcFeePayTypeConstants.CASHPAY
        oAFee.UnitType = SvcUnitTypeConstants.per_Unit
        oAFee.FeeObjectType = lObjType
        oFees.Add(oAFee)
        Return True
    End Function
End Module
