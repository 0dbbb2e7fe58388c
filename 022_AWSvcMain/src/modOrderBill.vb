' Helpers for order and house bills: building an Update that links a detail ID to a bill,
' generating bill numbers, syncing port fields, and looking up defaults such as exchange rate and
' shipper. There are two numbering schemes. GetBillFlowNo derives a system-setting key, optionally
' offset by the department's SubLevel from GetDepFlowIdx, and hands that setting's value to the
' service's flow-number generator. GetBillFlowNoNext builds a prefix plus a date part and
' increments the highest matching OrderBillCode in SvcOrderBill. Settings and queries go through
' the SysServer object passed in, and no state is kept between calls.
Option Strict Off
Option Explicit On

Module modOrderBill
    ''' <summary>
    ''' Builds, but does not run, an Update that sets one ID column on a bill table. The table name
    ''' comes from DB_ConstConvert with 26. The key column is that name minus its first three
    ''' characters plus ID, so SvcOrderBill gives OrderBillID. The column to set comes from
    ''' DB_ConstConvert with 20.
    ''' </summary>
    Public Function GetSetIDsString(ByVal G_objService As CalvoBex.SysServer, ByVal lFrom As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lIDType As CalvoBex.SysConst.SvcIDOrderBillConstants, ByVal lMainKey As Integer, ByVal lNewKey As Integer) As String
        Dim strTab As String
        Dim strTabKeyName As String
        Dim strIDName As String
        Dim strSQL As String
        strTab = G_objService.DB_ConstConvert(False, 26, lFrom)
        strTabKeyName = Right(strTab, Len(strTab) - 3) & "ID"
        strIDName = G_objService.DB_ConstConvert(False, 20, lIDType)
        strSQL = "Update " & strTab _
                 & " Set " & strIDName & "=" & lNewKey _
                 & " Where " & strTabKeyName & "=" & lMainKey
        GetSetIDsString = strSQL
    End Function
	
    Public Function GetBillFlowNo(ByVal G_objService As CalvoBex.SysServer, ByVal strDepNo As String, ByVal lType As Integer, ByVal lAirSea As Integer, ByVal lImEx As Integer, ByVal lWholePart As Integer, ByVal strAtt As String) As String
        Dim lCurNo As Integer
        Dim strTemp As String
        Dim lSystemSetNo As Integer
        Dim lDefVolume As Integer
        lDefVolume = 0
        strTemp = ""
        ' System value 39 chooses the key scheme. When it is 0 the department is ignored;
        ' otherwise the department index is multiplied by 10000. Example: lType 0, lAirSea 1,
        ' lImEx 0 gives 900100 in the first scheme, and with department index 3 gives 90030100 in
        ' the second.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(39)) = 0 Then
            Select Case lType
                Case 0 'SvcOrderBill
                    lSystemSetNo = 900000 + ((lAirSea * 100) + (lImEx * 10))
                    lDefVolume = 900000
                Case 1 'SerHBill
                    lSystemSetNo = 890000 + ((lAirSea * 100) + (lImEx * 10))
                    lDefVolume = 890000
            End Select
        Else
          Select Case lType
                Case 0 'SvcOrderBill
                    lSystemSetNo = 90000000 + (GetDepFlowIdx(G_objService, strDepNo) * 10000 + (lAirSea * 100) + (lImEx * 10))
                    lDefVolume = 90000000
                Case 1 'SerHBill
                    lSystemSetNo = 89000000 + (GetDepFlowIdx(G_objService, strDepNo) * 10000 + (lAirSea * 100) + (lImEx * 10))
                    lDefVolume = 89000000
            End Select
        End If
        ' If the setting is missing or below 1, the type's base number (900000, 890000, 90000000
        ' or 89000000) is used and a debug line is written. An lType other than 0 or 1 leaves key
        ' and base at 0, so the result is empty unless that key holds a positive value.
        lCurNo = CInt(G_objService.SB_MyVal(G_objService.DB_GetSystemValue((lSystemSetNo))))
        If lCurNo < 1 Then
            lCurNo = lDefVolume
            G_objService.Sys_WriteDebug("流水号SystemSet=", lSystemSetNo.ToString & "未找到，使用缺省" & lDefVolume.ToString)
        End If
        If (lCurNo > 0) Then
            strTemp = G_objService.FL_GenerateFlowNo(lCurNo, strAtt)
        End If
        GetBillFlowNo = strTemp
    End Function
	'
    Public Function GetBillFlowNoNext(ByVal G_objService As CalvoBex.SysServer, ByVal strDepNo As String, ByVal lType As Integer, ByVal lAirSea As Integer, ByVal lImEx As Integer, ByVal dtShippingDate As Date) As String
        Dim i As Integer
        Dim lFixLen As Integer
        Dim lSeedLen As Integer
        Dim strTemp As String
        Dim rs1 As ADODB.Recordset
        Dim strK As String
        ' Dates before the cutoff, including an unset Date, are replaced by the current time
        ' before formatting.
        If dtShippingDate < CDate("1910-01-01") Then
            dtShippingDate = Now
        End If
        strTemp = ""
        ' The prefix is a system value chosen by whether lAirSea and lImEx equal 1. Any other
        ' value takes the else branch.
        If lAirSea = 1 Then
            If lImEx = 1 Then
                strTemp = G_objService.DB_GetSystemValue(889003)
            Else
                strTemp = G_objService.DB_GetSystemValue(889002)
            End If
        Else
            If lImEx = 1 Then
                strTemp = G_objService.DB_GetSystemValue(889001)
            Else
                strTemp = G_objService.DB_GetSystemValue(889000)
            End If
        End If
        ' System value 37 selects either a yyMM or an MM date part appended to the prefix.
        If Val(G_objService.DB_GetSystemValue(37)) = 0 Then
            strTemp = strTemp & Format(dtShippingDate, "yyMM")
        Else
            strTemp = strTemp & Format(dtShippingDate, "MM")
        End If
        ' lSeedLen is the count of trailing sequence digits. strK is a format mask of that many
        ' zeros, so with lSeedLen 4, Format(42, strK) gives 0042.
        lSeedLen = CInt(Val(G_objService.DB_GetSystemValue(38)))
        lFixLen = strTemp.Length + lSeedLen
        strK = ""
        For i = 1 To lSeedLen
            strK = strK & "0"
        Next i
        ' Only codes of exactly prefix-plus-seed length that start with the prefix count. Codes of
        ' other lengths under the same prefix are ignored.
        rs1 = G_objService.DB_ExecSelectSQL("Select Max(OrderBillCode) As MaxCode" _
                                            & " From SvcOrderBill" _
                                            & " Where LEN(OrderBillCode)=" & lFixLen _
                                            & " And OrderBillCode Like '" & Replace(strTemp, "'", "''") & "%'", False)
        If Not rs1.EOF Then
            If G_objService.SB_MyTrim(rs1.Fields("MaxCode").Value).Length > 0 Then
                strTemp = G_objService.SB_MyTrim(rs1.Fields("MaxCode").Value)
                ' Keeps all but the last lSeedLen characters and increments those digits. With
                ' lSeedLen 4, a maximum ending in 0041 becomes one ending in 0042, and no matching
                ' code starts the sequence at 0001.
                strTemp = Left(strTemp, strTemp.Length - lSeedLen) & Format(Val(Right(strTemp, lSeedLen)) + 1, strK)
            Else
                strTemp = strTemp & Format(1, strK)
            End If
        Else
            strTemp = strTemp & Format(1, strK)
        End If
        GetBillFlowNoNext = strTemp
    End Function
	
    ''' <summary>
    ''' Returns the department's SubLevel as an integer, or 0 for an empty department number or no
    ''' matching row. GetBillFlowNo multiplies this by 10000.
    ''' </summary>
    Private Function GetDepFlowIdx(ByVal G_objService As CalvoBex.SysServer, ByVal strDepNo As String) As Integer
        Dim rs1 As ADODB.Recordset
        Dim strTemp As String
        Dim lDepOffset As Integer
        lDepOffset = 0
        If Len(strDepNo) = 0 Then
            GetDepFlowIdx = 0
            Exit Function
        End If
        strTemp = "Select SubLevel From MTDepartment Where DepartmentNo='" & Replace(strDepNo, "'", "''") & "'"
        rs1 = G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rs1.EOF Then lDepOffset = CInt(G_objService.SB_MyVal(rs1.Fields("SubLevel").Value))
        GetDepFlowIdx = lDepOffset
	End Function
	
    Public Function IsPartType(ByVal lWholePartType As Integer) As Boolean
        ' True for 1 and for 1001 through 1199; 1000 and 1200 are False.
        If (lWholePartType = 1 Or (lWholePartType > 1000 And lWholePartType < 1200)) Then
            IsPartType = True
        Else
            IsPartType = False
        End If
    End Function
	
    Public Sub CheckPort(ByVal objPort As SvcOrderPort, ByVal objDisVslvoyage As SvcDisVslvoyage)
        ' Number and name are synced separately. When they differ, a non-empty middle port value
        ' overwrites the discharge value. An empty middle value is filled from the discharge side
        ' instead.
        If objDisVslvoyage.DischargePortNo <> objPort.MiddlePortNo Then
            If objPort.MiddlePortNo.Length > 0 Then
                objDisVslvoyage.DischargePortNo = objPort.MiddlePortNo
            Else 'Copy From DisVslvoyage
                objPort.MiddlePortNo = objDisVslvoyage.DischargePortNo
            End If
        End If

        If objDisVslvoyage.DischargePortName <> objPort.MiddlePortName Then
            If objPort.MiddlePortName.Length > 0 Then
                objDisVslvoyage.DischargePortName = objPort.MiddlePortName
            Else 'Copy From DisVslvoyage
                objPort.MiddlePortName = objDisVslvoyage.DischargePortName
            End If
        End If

    End Sub

    Public Function GetMBLToHBLID(ByVal G_objService As CalvoBex.SysServer, ByVal lOrderBillID As Integer) As Integer
        Dim rs As ADODB.Recordset
        Dim lRet As Integer
        lRet = -1
        ' IDs of 0 or less return -1 without a query. A house bill ID is returned only when
        ' exactly one house bill is linked and the order's WholePartType is not 1101 or 1103.
        If lOrderBillID > 0 Then
            rs = New ADODB.Recordset
            G_objService.DB_GetRecordSet(rs, "Select WholePartType,SvcHBill.HBillID" _
                                 & " From SvcHBill,SvcOrderBill" _
                                 & " Where SvcHBill.OrderBillID=SvcOrderBill.OrderBillID And SvcHBill.OrderBillID=" & lOrderBillID.ToString)
            ' RecordCount must be exactly 1, so zero or several linked house bills give -1.
            If rs.RecordCount = 1 Then
                If Not (G_objService.SB_MyVal(rs.Fields("WholePartType").Value) = 1101 Or _
                        G_objService.SB_MyVal(rs.Fields("WholePartType").Value) = 1103) Then
                    lRet = G_objService.SB_MyVal(rs.Fields("HBillID").Value)
                End If
            End If
            rs.Close()
        End If
        GetMBLToHBLID = lRet
    End Function

    Public Function GetDefTsExchRateNew(ByVal G_objService As CalvoBex.SysServer, ByVal lCurrType As Integer, ByVal strAttSQL As String) As Decimal
        Dim rs1 As ADODB.Recordset
        Dim lCurrBase As Integer

        Try
            lCurrBase = G_objService.LG_GetParaInt(101)
            ' Parameter 101 maps 1 to 4 onto USD, HKD, EUR and JPY. Any other value, including 0,
            ' keeps RMB.
            Dim strCurrBase As String = " And BaseCurrText='RMB'"
            Select Case lCurrBase
                Case 1
                    strCurrBase = " And BaseCurrText='USD'"
                Case 2
                    strCurrBase = " And BaseCurrText='HKD'"
                Case 3
                    strCurrBase = " And BaseCurrText='EUR'"
                Case 4
                    strCurrBase = " And BaseCurrText='JPY'"
            End Select
            ' strAttSQL is appended right after the CurrTo condition, so a caller's filter must
            ' begin with And or be empty.
            strAttSQL = strAttSQL & strCurrBase

            ' Top 1 ordered by ExchDate descending picks the latest rate for the currency. No row,
            ' or any exception, returns 0.
            rs1 = G_objService.DB_ExecSelectSQL("Select Top 1 ExchRate From TsExchRate" _
                                                & " Where CurrTo=" & lCurrType.ToString & strAttSQL _
                                                & " Order By ExchDate Desc", False)
            If Not rs1.EOF Then
                GetDefTsExchRateNew = CDec(G_objService.SB_MyVal(rs1.Fields("ExchRate").Value))
            Else
                GetDefTsExchRateNew = 0
            End If
        Catch ex As Exception
            GetDefTsExchRateNew = 0
        End Try
    End Function

    Public Function CheckTaxRate(ByVal cTaxRate As Decimal) As Decimal
        ' Rates below 1000, or 2000 and above, become 1000: both 999 and 2000 give 1000, while
        ' 1500 stays 1500.
        If (cTaxRate < 1000 Or cTaxRate >= 2000) Then
            CheckTaxRate = 1000
        Else
            CheckTaxRate = cTaxRate
        End If
    End Function

    Public Function GetDefShipper(ByVal G_objService As CalvoBex.SysServer) As String
        Dim rs1 As ADODB.Recordset
        Dim strReturn As String

        strReturn = ""
        ' The department's BLShipper, looked up by parameter 106, is used first. If no row matches
        ' or the value is blank, system value 10018 is used.
        rs1 = G_objService.DB_ExecSelectSQL("Select * from MTDepartment where DepartmentNo='" & Replace(G_objService.LG_GetParaStr(106), "'", "''") & "'", False)
        If Not rs1.EOF Then
            strReturn = G_objService.SB_MyTrim(rs1.Fields("BLShipper").Value)
        End If
        If strReturn.Length = 0 Then
            strReturn = G_objService.DB_GetSystemValue(10018)
        End If
        GetDefShipper = strReturn
    End Function

End Module
