' Order-bill helpers built on the CalvoBex.SysServer passed in by the caller, which supplies SQL
' execution, settings and parameters. GetBillFlowNo turns bill type, transport mode, direction
' and, unless numbering is unified, the department SubLevel from GetDepFlowIdx into a setting key,
' then hands the stored index to FL_GenerateFlowNo. GetBillFlowNoNext instead increments the
' highest stored OrderBillCode that shares a prefix-and-month head. The remaining functions
' reconcile port fields, resolve a lone house bill, fetch the latest exchange rate, clamp tax
' rates and pick a default shipper.
Option Strict Off
Option Explicit On

Imports ADODB

Module modOrderBill
    ''' <summary>
    ''' Returns an Update statement without running it; the statement sets strColName to lNewKey in
    ''' the table named by lFrom, for the row whose key equals lMainKey. The key column is the table
    ''' name minus its first three characters plus ID, so a table SvcCharge would give ChargeID.
    ''' </summary>
    Public Function GetSetIDsString(ByVal G_objService As CalvoBex.SysServer, ByVal lFrom As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lIDType As CalvoBex.SysConst.SvcIDOrderBillConstants, ByVal lMainKey As Integer, ByVal lNewKey As Integer) As String
        Dim strFeeTable As String
        strFeeTable = G_objService.DB_ConstConvert(False, 26, lFrom)
        Dim strKey As String
        strKey = Right(strFeeTable, Len(strFeeTable) - 3) & "ID"

        Dim strColName As String
        strColName = G_objService.DB_ConstConvert(False, 20, lIDType)

        GetSetIDsString = "Update " & strFeeTable & " Set " & strColName & "=" & lNewKey & " Where " & strKey & "=" & lMainKey
    End Function

    Public Function GetBillFlowNo(ByVal G_objService As CalvoBex.SysServer, ByVal strDepNo As String, ByVal lType As Integer, ByVal lAirSea As Integer, ByVal lImEx As Integer, ByVal lWholePart As Integer, ByVal strAtt As String) As String
        Dim lFlowNo As Integer = 0
        Dim lFlowIdx As Integer
        Dim lDepFlowIdx As Integer = 0
        Dim bUniFlow As Boolean
        ' Setting 39 equal to 0 means unified numbering, which leaves the department out of the
        ' key.
        bUniFlow = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(39)) = 0

        ' lType 0 and 1 use separate ranges, where lAirSea adds hundreds and lImEx adds tens;
        ' outside unified mode SubLevel also adds ten-thousands, so lType 0, SubLevel 3, lAirSea
        ' 1, lImEx 0 gives key 90030100. Any other lType leaves both values at 0, so setting 0 is
        ' read, and a value below 1 returns an empty string.
        Select Case lType
            Case 0
                If bUniFlow Then
                    lDepFlowIdx = 900000 + (lAirSea * 100 + lImEx * 10)
                    lFlowNo = 900000
                Else
                    lDepFlowIdx = 90000000 + (GetDepFlowIdx(G_objService, strDepNo) * 10000 + lAirSea * 100 + lImEx * 10)
                    lFlowNo = 90000000
                End If
            Case 1
                If bUniFlow Then
                    lDepFlowIdx = 890000 + (lAirSea * 100 + lImEx * 10)
                    lFlowNo = 890000
                Else
                    lDepFlowIdx = 89000000 + (GetDepFlowIdx(G_objService, strDepNo) * 10000 + lAirSea * 100 + lImEx * 10)
                    lFlowNo = 89000000
                End If
        End Select

        lFlowIdx = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(lDepFlowIdx))
        ' A missing or non-positive setting falls back to the base of the range and logs that the
        ' key was not found; both statements belong to the single-line If, so the log is written
        ' only on fallback.
        If lFlowIdx < 1 Then lFlowIdx = lFlowNo : G_objService.Sys_WriteDebug("流水号SystemSet=", lDepFlowIdx.ToString & "未找到，使用缺省" & lFlowNo.ToString)

        If lFlowIdx > 0 Then
            GetBillFlowNo = G_objService.FL_GenerateFlowNo(lFlowIdx, strAtt)
        Else
            GetBillFlowNo = ""
        End If
    End Function

    ''' <summary>
    ''' Counts on from stored codes rather than from a flow setting. The head is one of settings
    ''' 889000 to 889003: lAirSea 1 picks the upper pair, and lImEx 1 picks the odd key of the pair.
    ''' The shipping date is appended as yyMM when setting 37 is 0, else as MM, and setting 38 gives
    ''' the counter width.
    ''' </summary>
    Public Function GetBillFlowNoNext(ByVal G_objService As CalvoBex.SysServer, ByVal strDepNo As String, ByVal lType As Integer, ByVal lAirSea As Integer, ByVal lImEx As Integer, ByVal dtShippingDate As Date) As String
        Dim lTotalLen, lFlowIdx, lFlowIdLen As Integer

        ' An unset or implausibly early date is replaced by the current time, so the month part is
        ' real.
        If dtShippingDate < "1910-01-01" Then dtShippingDate = Now()
        Dim strBillID As String = ""
        If lAirSea = 1 Then
            If lImEx = 1 Then
                strBillID = G_objService.DB_GetSystemValue(889003)
            Else
                strBillID = G_objService.DB_GetSystemValue(889002)
            End If
        Else
            If lImEx = 1 Then
                strBillID = G_objService.DB_GetSystemValue(889001)
            Else
                strBillID = G_objService.DB_GetSystemValue(889000)
            End If
        End If
        If Val(G_objService.DB_GetSystemValue(37)) = 0 Then
            strBillID = strBillID & Format(dtShippingDate, "yyMM")
        Else
            strBillID = strBillID & Format(dtShippingDate, "MM")
        End If
        lFlowIdLen = Val(G_objService.DB_GetSystemValue(38))

        lTotalLen = strBillID.Length + lFlowIdLen
        Dim strFormat As String = ""
        For lFlowIdx = 1 To lFlowIdLen
            strFormat = strFormat & "0"
        Next
        ' Matching on exact length and head keeps other counter widths and prefixes out of Max.
        ' With equal length and head, the greatest string carries the greatest counter when the
        ' counter is all digits.
        Dim ds As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select Max(OrderBillCode) As MaxCode From SvcOrderBill Where LEN(OrderBillCode)=" & lTotalLen.ToString & " And " & _
                                                            "OrderBillCode Like '" & strBillID & "%'", False)
        If ds.EOF = False Then
            If G_objService.SB_MyTrim(ds.Fields("MaxCode").Value).Length > 0 Then
                strBillID = G_objService.SB_MyTrim(ds.Fields("MaxCode").Value)
                ' The last lFlowIdLen characters become their value plus one, zero-padded: with
                ' width 4, a code ending 0041 becomes one ending 0042, and when nothing matches
                ' the counter starts at 0001. An all-nines counter gains a digit, and that longer
                ' code falls outside the LEN filter of later calls.
                strBillID = Left(strBillID, strBillID.Length - lFlowIdLen) & Format(Val(Right(strBillID, lFlowIdLen)) + 1, strFormat)
            Else
                strBillID = strBillID & Format(1, strFormat)
            End If
        Else
            strBillID = strBillID & Format(1, strFormat)
        End If
        GetBillFlowNoNext = strBillID
    End Function

    ''' <summary>
    ''' Returns the department's SubLevel, or 0 when strDepNo is empty or no such department exists.
    ''' </summary>
    Private Function GetDepFlowIdx(ByVal G_objService As CalvoBex.SysServer, ByVal strDepNo As String) As Integer
        Dim ds As ADODB.Recordset
        GetDepFlowIdx = 0
        If Len(strDepNo) Then
            ds = G_objService.DB_ExecSelectSQL("Select SubLevel From MTDepartment Where DepartmentNo='" & Replace(strDepNo, "'", "''") & "'", False)
            If ds.EOF = False Then
                GetDepFlowIdx = G_objService.SB_MyVal(ds.Fields("SubLevel").Value)
            End If
        End If
    End Function

    ''' <summary>
    ''' True for 1 and for 1001 to 1199; 1000 and 1200 themselves are excluded.
    ''' </summary>
    Public Function IsPartType(ByVal lWholePartType As Integer) As Boolean
        If lWholePartType = 1 Or (lWholePartType > 1000 And lWholePartType < 1200) Then
            IsPartType = True
        Else
            IsPartType = False
        End If
    End Function

    ''' <summary>
    ''' Handles the port number and, separately, the port name. When the two sides differ, a
    ''' non-empty middle port overwrites the discharge port, and an empty middle port is filled from
    ''' the discharge port.
    ''' </summary>
    Public Sub CheckPort(ByVal objPort As SvcOrderPort, ByVal objDisVslvoyage As SvcDisVslvoyage)
        If objDisVslvoyage.DischargePortNo <> objPort.MiddlePortNo Then
            If objPort.MiddlePortNo.Length > 0 Then
                objDisVslvoyage.DischargePortNo = objPort.MiddlePortNo
            Else
                objPort.MiddlePortNo = objDisVslvoyage.DischargePortNo
            End If
        End If
        If objDisVslvoyage.DischargePortName <> objPort.MiddlePortName Then
            If objPort.MiddlePortName.Length > 0 Then
                objDisVslvoyage.DischargePortName = objPort.MiddlePortName
            Else
                objPort.MiddlePortName = objDisVslvoyage.DischargePortName
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the house bill ID only when the order has exactly one house bill and its type is
    ''' neither 1101 nor 1103. Otherwise it returns -1. IDs of 0 or less are not looked up.
    ''' </summary>
    Public Function GetMBLToHBLID(ByVal G_objService As CalvoBex.SysServer, ByVal lOrderBillID As Integer) As Integer
        Dim rsTemp As ADODB.Recordset
        Dim lHBLID As Integer = -1

        If lOrderBillID > 0 Then
            rsTemp = New ADODB.Recordset
            ' A static cursor makes RecordCount the real row count; a forward-only ADO cursor
            ' reports -1, so the single-row test would never pass.
            G_objService.DB_GetRecordSet(rsTemp, "Select WholePartType,SvcHBill.HBillID" & " From SvcHBill,SvcOrderBill Where SvcHBill.OrderBillID=SvcOrderBill.OrderBillID And SvcHBill.OrderBillID=" & lOrderBillID.ToString, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
            If rsTemp.RecordCount = 1 Then
                If G_objService.SB_MyVal(rsTemp.Fields("WholePartType").Value) <> 1101 And G_objService.SB_MyVal(rsTemp.Fields("WholePartType").Value) <> 1103 Then
                    lHBLID = G_objService.SB_MyVal(rsTemp.Fields("HBillID").Value)
                End If
            End If
            rsTemp.Close()
        End If
        GetMBLToHBLID = lHBLID
    End Function

    ''' <summary>
    ''' Returns the newest ExchRate into lCurrType whose base currency follows parameter 101: 1 is
    ''' USD, 2 HKD, 3 EUR, 4 JPY, and anything else RMB. strAttSQL is placed right after the CurrTo
    ''' test, so it must be empty or start with a connector such as And. No matching row and any
    ''' exception both give 0.
    ''' </summary>
    Public Function GetDefTsExchRateNew(ByVal G_objService As CalvoBex.SysServer, ByVal lCurrType As Integer, ByVal strAttSQL As String) As Decimal
        Try
            Dim rsFee As ADODB.Recordset
            Dim lPriceCurr As Integer
            Dim strlcCurr As String
            lPriceCurr = G_objService.LG_GetParaInt(101)
            strlcCurr = " And BaseCurrText='RMB'"
            Select Case lPriceCurr
                Case 1
                    strlcCurr = " And BaseCurrText='USD'"
                Case 2
                    strlcCurr = " And BaseCurrText='HKD'"
                Case 3
                    strlcCurr = " And BaseCurrText='EUR'"
                Case 4
                    strlcCurr = " And BaseCurrText='JPY'"
            End Select
            strAttSQL = strAttSQL + strlcCurr
            rsFee = G_objService.DB_ExecSelectSQL("Select Top 1 ExchRate From TsExchRate Where CurrTo=" & lCurrType.ToString & strAttSQL & " Order By ExchDate Desc", False)
            If rsFee.EOF = False Then
                Return G_objService.SB_MyVal(rsFee.Fields("ExchRate").Value)
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Any rate below 1000, or 2000 and above, becomes 1000: 950 and 2000 both give 1000, while
    ''' 1170 stays 1170.
    ''' </summary>
    Public Function CheckTaxRate(ByVal cTaxRate As Decimal) As Decimal
        If cTaxRate < 1000 Or cTaxRate >= 2000 Then CheckTaxRate = 1000 Else CheckTaxRate = cTaxRate
    End Function

    ''' <summary>
    ''' Returns the BLShipper of the department numbered by parameter 106; a missing department or a
    ''' blank value falls back to setting 10018.
    ''' </summary>
    Public Function GetDefShipper(ByVal G_objService As CalvoBex.SysServer) As String
        Dim rs As ADODB.Recordset
        Dim strDefCode As String = ""
        rs = G_objService.DB_ExecSelectSQL("Select * from MTDepartment where DepartmentNo='" & Replace(G_objService.LG_GetParaStr(106), "'", "''") & "'", False)
        If rs.EOF = False Then
            strDefCode = G_objService.SB_MyTrim(rs.Fields("BLShipper").Value)
        End If
        If strDefCode.Length = 0 Then
            strDefCode = G_objService.DB_GetSystemValue(10018)
        End If
        GetDefShipper = strDefCode
    End Function

End Module
