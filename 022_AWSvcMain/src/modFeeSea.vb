' Fills a FunFeeItems collection with fee items. Items come either from a stored fee group or from
' fixed defaults. LoadFrmFeeGrp reads the TsInputFee ids of a group, loads each one and appends a
' FunFeeItem priced for the requested pay type. AddPriceFrtDirFee and AddPriceFrtDisFee first load
' a contract record to obtain its group number and then delegate to LoadFrmFeeGrp. The default and
' air functions append items whose fee type comes from DB_GetSystemValue and whose other fields
' are constants. Every function appends to the caller's collection rather than replacing it, and
' the Integer results are computed from the collection's Count.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst

Public Module modFeeSea

    ''' <summary>
    ''' Returns False only for an empty group number, and True otherwise, including when the group
    ''' has no rows. dUnit is both stored as Unit and used as the multiplier for FeeAmount.
    ''' </summary>
    Function LoadFrmFeeGrp(ByVal G_objService As CalvoBex.SysServer, ByVal strFeeGroupNo As String, ByRef oFees As FunFeeItems, Optional ByVal dUnit As Double = 0, Optional ByVal strNote As String = "", Optional ByVal lPayType As Integer = -1, Optional ByVal strAttSQL As String = "") As Boolean
        Dim oRs As ADODB.Recordset
        Dim oTempFee As FunFeeItem
        Dim strInputFeeID As String
        Dim i As Integer
        Dim oInputFee As TsInputFee
        Dim strTemp As String
        '== This function is used to load fee group to current feeitem collection
        '=============================================================================
        If strFeeGroupNo = "" Then
            LoadFrmFeeGrp = False : Exit Function
        End If

        ' Single quotes in the group number are doubled inside the SQL literal. Any strAttSQL
        ' condition is merged in through SB_AddSQLString.
        strTemp = "Select InputFeeID From TsInputFee Where FeeGroupNo='" & Replace(strFeeGroupNo, "'", "''") & "'"
        If Len(strAttSQL) > 0 Then strTemp = G_objService.SB_AddSQLString(strTemp, strAttSQL)
        oRs = G_objService.DB_ExecSelectSQL(strTemp, False)
        strInputFeeID = ""
        ' Ids are first gathered into a comma list and the recordset is closed before any
        ' TsInputFee is loaded.
        Do While Not oRs.EOF
            strInputFeeID = strInputFeeID & oRs.Fields("InputFeeID").Value & ","
            oRs.MoveNext()
        Loop
        oRs.Close()
        If Len(strInputFeeID) > 0 Then
            ' Drops the trailing comma, so "12,15," becomes "12,15".
            strInputFeeID = Left(strInputFeeID, Len(strInputFeeID) - 1)
        Else
            LoadFrmFeeGrp = True : Exit Function
        End If
        ' A single TsInputFee object is reused for every id. An id whose LoadFromDB returns False
        ' is skipped without affecting the result.
        oInputFee = New TsInputFee
        oInputFee.SetService(G_objService)
        For i = 1 To G_objService.SB_SeperateGetCount(strInputFeeID, ",")
            If oInputFee.LoadFromDB(Val(G_objService.SB_SeperateGetItem(strInputFeeID, i, ","))) Then
                oTempFee = New FunFeeItem
                oTempFee.FeeTypeNo = oInputFee.FeeTypeNo

                ' A negative lPayType (the default is -1) uses the normal price. The discount is a
                ' fraction, so a UnitPrice of 100 with Discount 0.1 gives 90 and UnitPriceReal
                ' 100. A pay type not named in the Select leaves both prices at the new item's
                ' defaults.
                If lPayType < 0 Then
                    oTempFee.UnitPrice = oInputFee.UnitPrice * (1 - oInputFee.Discount)
                    oTempFee.UnitPriceReal = oInputFee.UnitPrice
                Else
                    Select Case lPayType
                        Case SvcFeePayTypeConstants.prepaid, SvcFeePayTypeConstants.collect
                            oTempFee.UnitPrice = oInputFee.UnitPrice * (1 - oInputFee.Discount)
                            oTempFee.UnitPriceReal = oInputFee.UnitPrice
                        Case SvcFeePayTypeConstants.MarketCollect, SvcFeePayTypeConstants.MarketPrepaid
                            oTempFee.UnitPrice = oInputFee.UnitPriceCC * (1 - oInputFee.Discount)
                            oTempFee.UnitPriceReal = oInputFee.UnitPriceCC
                    End Select
                End If


                ' FeeAmount takes oInputFee.UnitPrice times dUnit, so 100 and 3 give 300.
                oTempFee.FeeAmount = oInputFee.UnitPrice * dUnit
                oTempFee.CreditDebitType = oInputFee.CreditDebitType
                oTempFee.CurrencyType = oInputFee.CurrencyType
                oTempFee.AccountType = oInputFee.AccountType
                ' strNote is prefixed to each input fee's own note.
                oTempFee.FeeNote = strNote & oInputFee.Note
                oTempFee.FeePayType = oInputFee.FeePayType
                oTempFee.UnitType = oInputFee.UnitType
                oTempFee.FeeObjectType = oInputFee.FeeObjectType
                oTempFee.Unit = dUnit
                oTempFee.UnitType1 = oInputFee.UnitType1
                oTempFee.MinFee = oInputFee.MinFee
                oTempFee.DisCount = oInputFee.Discount
                oTempFee.TaxAmount = oInputFee.TaxAmount
                oTempFee.FeeRule = oInputFee.FeeRule
                ' FeeObjectNo is set only when the input fee has a default object number;
                ' otherwise the new item's value stands.
                If oInputFee.DefObjectNo.Length > 0 Then
                    oTempFee.FeeObjectNo = oInputFee.DefObjectNo
                End If
                oFees.Add(oTempFee)
            End If
        Next i
        LoadFrmFeeGrp = True
    End Function

    ''' <summary>
    ''' The LoadFromDB result is not checked. The result is Count − 1 after loading: 4 items give 3.
    ''' It is -1 only when LoadFrmFeeGrp returns False, which happens for an empty group code.
    ''' </summary>
    Function AddPriceFrtDirFee(ByVal G_objService As CalvoBex.SysServer, ByRef lPriceConID As Integer, ByRef oFees As FunFeeItems, ByVal lConCount As Integer, ByVal strNote As String) As Integer

        Dim oPriCon As PriceCon

        oPriCon = New PriceCon
        oPriCon.SetService(G_objService)
        oPriCon.LoadFromDB(lPriceConID)
        If LoadFrmFeeGrp(G_objService, oPriCon.TsFeeGroupCode, oFees, lConCount, strNote, , "") Then
            AddPriceFrtDirFee = oFees.Count - 1
        Else
            AddPriceFrtDirFee = -1
        End If

    End Function

    ''' <summary>
    ''' Same flow as AddPriceFrtDirFee, with the group taken from DisConFeeGrpNo of the discount
    ''' contract.
    ''' </summary>
    Function AddPriceFrtDisFee(ByVal G_objService As CalvoBex.SysServer, ByRef lPriceDisConID As Integer, ByRef oFees As FunFeeItems, ByVal lConCount As Integer, ByVal strNote As String) As Integer
        Dim oPriDisCon As PriceDisCon

        oPriDisCon = New PriceDisCon
        oPriDisCon.SetService(G_objService)
        oPriDisCon.LoadFromDB(lPriceDisConID)
        If LoadFrmFeeGrp(G_objService, oPriDisCon.DisConFeeGrpNo, oFees, lConCount, strNote, , "") Then
            AddPriceFrtDisFee = oFees.Count - 1
        Else
            AddPriceFrtDisFee = -1
        End If
    End Function

    ''' <summary>
    ''' Adds one item whose fee type is system value 5, with no unit, price or amount, and returns
    ''' Count − 1.
    ''' </summary>
    Function AddDefaultFrtFee(ByVal G_objService As CalvoBex.SysServer, ByRef oFees As FunFeeItems) As Integer
        Dim oFee As FunFeeItem
        '== This function is used load feeitem with default freight feetype when there is no feeitem

        oFee = New FunFeeItem
        oFee.FeeTypeNo = G_objService.DB_GetSystemValue(5)
        oFee.CreditDebitType = SvcCreditDebitConstants.CreditType
        oFee.AccountType = SvcAccountTypeConstants.ClientType
        oFee.FeeObjectType = SvcTabFeeObjectConstants.ObjectClientFix
        oFee.FeePayType = SvcFeePayTypeConstants.prepaid
        oFee.UnitType = SvcUnitTypeConstants.ManualType
        oFee.CurrencyType = SvcCurrencyTypeConstants.RMB
        oFees.Add(oFee)
        AddDefaultFrtFee = oFees.Count - 1
    End Function

    ''' <summary>
    ''' The system value at lNotFoundFeeSetIdx is read as a comma list of fee types, and one item
    ''' with Unit lCount is added for each. The result is Count minus the number added: 2 existing
    ''' items and 3 added give 5 − 3 = 2.
    ''' </summary>
    Function AddDefaultFrtFeeNew(ByVal G_objService As CalvoBex.SysServer, ByRef oFees As FunFeeItems, ByVal lNotFoundFeeSetIdx As Integer, ByVal lCount As Integer) As Integer
        Dim oFee As FunFeeItem
        '== This function is used load feeitem with default freight feetype when there is no feeitem
        Dim strStr As String
        Dim lFees As Integer
        Dim lFeeIdx As Integer

        strStr = G_objService.DB_GetSystemValue(lNotFoundFeeSetIdx)
        lFees = G_objService.SB_SeperateGetCount(strStr, ",")
        For lFeeIdx = 1 To lFees
            oFee = New FunFeeItem
            oFee.FeeTypeNo = G_objService.SB_SeperateGetItem(strStr, lFeeIdx, ",")
            oFee.CreditDebitType = SvcCreditDebitConstants.CreditType
            oFee.AccountType = SvcAccountTypeConstants.ClientType
            oFee.FeeObjectType = SvcTabFeeObjectConstants.ObjectClientFix
            oFee.FeePayType = SvcFeePayTypeConstants.prepaid
            oFee.UnitType = SvcUnitTypeConstants.ManualType
            oFee.Unit = lCount
            oFee.CurrencyType = SvcCurrencyTypeConstants.RMB
            Call oFees.Add(oFee)
        Next lFeeIdx
        AddDefaultFrtFeeNew = oFees.Count() - lFees
    End Function
    ''' <summary>
    ''' The fee type comes from system value 6005 and the amount is computed locally: 12 units at
    ''' 45.5 give 546. The function always returns True.
    ''' </summary>
    Function AddAirFrtFee(ByVal G_objService As CalvoBex.SysServer, ByRef oFees As FunFeeItems, ByVal dUnit As Double, ByVal dUnitPrice As Double, ByVal strNote As String, ByVal lCDType As Integer, ByVal lObjType As SysConst.SvcTabFeeObjectConstants, ByVal lAccType As Integer) As Boolean
        Dim oFee As FunFeeItem
        '== This function is used load feeitem with default air freight feetype when there is no feeitem

        oFee = New FunFeeItem
        oFee.FeeTypeNo = G_objService.DB_GetSystemValue(6005)
        oFee.Unit = dUnit
        oFee.UnitPrice = dUnitPrice
        oFee.UnitPriceReal = dUnitPrice
        oFee.FeeAmount = oFee.UnitPrice * oFee.Unit
        oFee.CreditDebitType = lCDType
        oFee.CurrencyType = SvcCurrencyTypeConstants.RMB
        oFee.AccountType = lAccType
        oFee.FeeNote = strNote
        oFee.FeePayType = SvcFeePayTypeConstants.prepaid
        oFee.UnitType = SvcUnitTypeConstants.ActType
        oFee.FeeObjectType = lObjType
        oFees.Add(oFee)
        AddAirFrtFee = True
    End Function
End Module
