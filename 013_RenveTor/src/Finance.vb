' Routes report requests, keyed by a numeric report index, to analysis modules and returns the
' results as XML or a DataTable, along with caption and total-row metadata read from the
' SysMonthGrp and SysMonthDetail tables. SetService stores the service object in the shared
' G_objService, which every other method uses for privilege checks, parameters and SQL. It must
' therefore be called before anything else. GetFinanceXML also narrows the caller's SQL condition
' with department or sales filters drawn from privilege bits before it dispatches.
Imports System.Math

Public Class Finance
    ''' <summary>
    ''' Stores the service object for later calls and always returns True.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        G_objService = objSvc

        SetService = True
    End Function

    ''' <summary>
    ''' Builds report XML into oXML for the given index and sets bWithTotalRow from the SysMonthGrp
    ''' row. It returns the analysis routine's result, or False for index 2100031, for indexes
    ''' without a matching branch, or after a logged error.
    ''' </summary>
    Public Function GetFinanceXML(ByVal lOpType As Integer, ByVal lFinanceIdx As Integer, ByRef oXML As System.Xml.XmlDocument, ByRef bWithTotalRow As Boolean, ByVal strAttSQL As String, ByVal strAttSQL1 As String, ByVal lPara As Integer, ByVal lPara1 As Integer) As Boolean
        Dim strPrev As String

        strPrev = ""
        On Error GoTo Err_Proc

        ' When bit 65536 of privilege value 19 is clear, rows are restricted to the department
        ' number in parameter 100. When bit 32768 is clear, they are restricted to the sales
        ' number in parameter 101. Single quotes are doubled so the values stay inside their SQL
        ' string literals.
        If (G_objService.PV_GetPreviligeValue(19) And 65536) = 0 Then
            strPrev = " And (SvcOrderBill.DepartmentNo='" & Replace(G_objService.LG_GetParaStr(100), "'", "''") & "')"
        End If
        If (G_objService.PV_GetPreviligeValue(19) And 32768) = 0 Then
            strPrev = strPrev & " And (SvcHBill.BLSalesNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "')"
        End If

        ' Any error raised by this lookup is also caught by Err_Proc, which leaves the function
        ' returning False.
        bWithTotalRow = GetFinTotalRowFlag(lFinanceIdx)
        GetFinanceXML = False
        Select Case lFinanceIdx
            ' Indexes below 1000 are month-group reports and are the only ones that receive the
            ' combined SvcOrderBill and SvcHBill filter built above.
            Case Is < 1000
                strAttSQL = strAttSQL & strPrev
                GetFinanceXML = GetXMLMonthGrp(lOpType, oXML, lFinanceIdx, strAttSQL, strAttSQL1, lPara, lPara1)
            ' Credit analyses filter on MTObject instead, so strPrev is rebuilt from scratch and
            ' the earlier SvcOrderBill/SvcHBill text is discarded.
            Case 2100000
                strPrev = ""
                If (G_objService.PV_GetPreviligeValue(19) And 65536) = 0 Then
                    strPrev = " And (MTObject.DepartmentNo='" & Replace(G_objService.LG_GetParaStr(100), "'", "''") & "')"
                End If
                strAttSQL = strAttSQL & strPrev
                GetFinanceXML = modAnalysisCredit.CustomerCreditAnalysis(lOpType, oXML, strAttSQL)
            Case 2100001
                ' The agent analysis gets no privilege filter, and strAttSQL passes through
                ' unchanged.
                strPrev = ""
                strAttSQL = strAttSQL & strPrev
                GetFinanceXML = modAnalysisCredit.AgentCreditAnalysis(lOpType, oXML, strAttSQL)
            Case 2100010
                strPrev = ""
                If (G_objService.PV_GetPreviligeValue(19) And 65536) = 0 Then
                    strPrev = " And (MTObject.DepartmentNo='" & Replace(G_objService.LG_GetParaStr(100), "'", "''") & "')"
                End If
                strAttSQL = strAttSQL & strPrev
                GetFinanceXML = modAnalysisCredit.CustomerAccountAnalysis(lOpType, oXML, strAttSQL)
            Case 2100022
                strPrev = ""
                If (G_objService.PV_GetPreviligeValue(19) And 65536) = 0 Then
                    strPrev = " And (MTObject.DepartmentNo='" & Replace(G_objService.LG_GetParaStr(100), "'", "''") & "')"
                End If
                strAttSQL = strAttSQL & strPrev
                ' Indexes 2100022 to 2100025 call the same routine and differ only in their last
                ' two arguments: (1,2), (2,3), (3,6) and (6,0).
                GetFinanceXML = modAnalysisCredit.CustomerNoBizMonthly(lOpType, oXML, strAttSQL, 1, 2)
            Case 2100023
                strPrev = ""
                If (G_objService.PV_GetPreviligeValue(19) And 65536) = 0 Then
                    strPrev = " And (MTObject.DepartmentNo='" & Replace(G_objService.LG_GetParaStr(100), "'", "''") & "')"
                End If
                strAttSQL = strAttSQL & strPrev
                GetFinanceXML = modAnalysisCredit.CustomerNoBizMonthly(lOpType, oXML, strAttSQL, 2, 3)
            Case 2100024
                strPrev = ""
                If (G_objService.PV_GetPreviligeValue(19) And 65536) = 0 Then
                    strPrev = " And (MTObject.DepartmentNo='" & Replace(G_objService.LG_GetParaStr(100), "'", "''") & "')"
                End If
                strAttSQL = strAttSQL & strPrev
                GetFinanceXML = modAnalysisCredit.CustomerNoBizMonthly(lOpType, oXML, strAttSQL, 3, 6)
            Case 2100025
                strPrev = ""
                If (G_objService.PV_GetPreviligeValue(19) And 65536) = 0 Then
                    strPrev = " And (MTObject.DepartmentNo='" & Replace(G_objService.LG_GetParaStr(100), "'", "''") & "')"
                End If
                strAttSQL = strAttSQL & strPrev
                GetFinanceXML = modAnalysisCredit.CustomerNoBizMonthly(lOpType, oXML, strAttSQL, 6, 0)
            Case 2100030
                strPrev = ""
                If (G_objService.PV_GetPreviligeValue(19) And 65536) = 0 Then
                    strPrev = " And (MTObject.DepartmentNo='" & Replace(G_objService.LG_GetParaStr(100), "'", "''") & "')"
                End If
                strAttSQL = strAttSQL & strPrev
                GetFinanceXML = modAnalysisCredit.CustomerCreditAlert(lOpType, oXML, strAttSQL)
            Case 2100031
                ' Leaves with the False value assigned above, without building any XML.
                Exit Function
            Case 2100040
        End Select
        Exit Function

Err_Proc:
        ' Errors are logged under this method's name rather than raised, so callers see only a
        ' False result.
        Call G_WriteDebug("GetFinanceXML", Err.Description)
        Exit Function
    End Function


    ''' <summary>
    ''' Returns a table only for index 20000. Any other index, or an error, leaves the return value
    ''' unassigned, while bWithTotalRow is still set from SysMonthGrp.
    ''' </summary>
    Public Function GetFinanceTable(ByVal lFinanceIdx As Integer, ByRef bWithTotalRow As Boolean, ByVal strAttSQL As String, ByVal strAttSQL1 As String, ByVal lPara As Integer, ByVal lPara1 As Integer) As Data.DataTable
        Dim oTable As Data.DataTable

        On Error GoTo Err_Proc

        bWithTotalRow = GetFinTotalRowFlag(lFinanceIdx)
        Select Case lFinanceIdx
            Case 20000
                oTable = modAnalysisFee.FeeTypeNameGroup(strAttSQL)
        End Select

        GetFinanceTable = oTable
        Exit Function

Err_Proc:
        Call G_WriteDebug("GetFinanceTable", Err.Description)
        Exit Function
    End Function

    ''' <summary>
    ''' Dispatches warehouse analyses by index: 15000 to 15003 call the WMSDayInStockTotal routines
    ''' (Qty, WT, VOL, PalletByQty), and 15010 to 15013 call the WMSDateInStockItem routines (Qty,
    ''' WT, VOL, Pallet). The date range, recalculation flag and both SQL conditions are passed
    ''' through unchanged.
    ''' </summary>
    Public Function GetWMSAnalysis(ByVal lFinanceIdx As Integer, ByVal bReCaculate As Boolean, ByVal dtDateFrom As Date, ByVal dtDateTo As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String, ByRef bWithTotalRow As Boolean) As Data.DataTable
        Dim oTable As Data.DataTable

        On Error GoTo Err_Proc

        bWithTotalRow = GetFinTotalRowFlag(lFinanceIdx)
        Select Case lFinanceIdx
            Case 15000
                oTable = modAnalysisWMS.WMSDayInStockTotalQty(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
            Case 15001
                oTable = modAnalysisWMS.WMSDayInStockTotalWT(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
            Case 15002
                oTable = modAnalysisWMS.WMSDayInStockTotalVOL(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
            Case 15003
                oTable = modAnalysisWMS.WMSDayInStockTotalPalletByQty(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
            Case 15010
                oTable = modAnalysisWMS.WMSDateInStockItemQty(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
            Case 15011
                oTable = modAnalysisWMS.WMSDateInStockItemWT(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
            Case 15012
                oTable = modAnalysisWMS.WMSDateInStockItemVOL(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
            Case 15013
                oTable = modAnalysisWMS.WMSDateInStockItemPallet(bReCaculate, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut)
        End Select

        GetWMSAnalysis = oTable
        Exit Function

Err_Proc:
        Call G_WriteDebug("GetFinanceDataTable", Err.Description)
        Exit Function
    End Function

    ''' <summary>
    ''' Prefers the per-column detail string. Only when SysMonthDetail has no rows for the index
    ''' does it look up a single field caption through the index from GetFinCapIdx.
    ''' </summary>
    Public Function GetFinanceCaption(ByVal lFinanceIdx As Integer, ByVal lCapType As Integer) As String
        Dim strRet As String

        strRet = ""
        strRet = GetFinCapDetail(lFinanceIdx)
        If strRet.Length = 0 Then
            strRet = G_objService.DB_GetFieldCaption(GetFinCapIdx(lFinanceIdx, lCapType))
        End If

        GetFinanceCaption = strRet
    End Function

    ''' <summary>
    ''' Concatenates one "Caption[Width/d]" entry per SysMonthDetail row, in recordset order. For
    ''' example, rows ("Qty",80,1) and ("Amt",100,5) produce "Qty[80/0],Amt[100/2]". An index with
    ''' no rows yields an empty string.
    ''' </summary>
    Private Function GetFinCapDetail(ByVal lFinanceIdx As Integer) As String
        Dim rs As ADODB.Recordset
        Dim rstr As String

        rstr = ""
        rs = G_objService.DB_ExecSelectSQL("Select Caption,CaptionIdx,Width,FieldType from SysMonthDetail Where MonthGrpIdx=" & lFinanceIdx, False)
        Do While rs.EOF = False
            rstr = rstr & G_objService.SB_MyTrim(rs.Fields("Caption").Value)
            rstr = rstr & "[" & G_objService.SB_MyTrim(rs.Fields("Width").Value) & "/"
            ' The digit after the slash is 0 for field types 1 and 2, 2 for types 0, 4 and 5, and
            ' 1 for type 3.
            Select Case G_objService.SB_MyVal(rs.Fields("FieldType").Value)
                Case 1, 2
                    rstr = rstr & "0],"
                Case 5, 0, 4
                    rstr = rstr & "2],"
                Case 3
                    rstr = rstr & "1],"
            End Select
            rs.MoveNext()
        Loop
        ' Each entry ends with a comma, so one character is trimmed. The length check keeps Left
        ' from being called with -1 when no rows were read.
        If Len(rstr) > 0 Then   ' Remove last ","
            rstr = Left(rstr, Len(rstr) - 1)
        End If

        GetFinCapDetail = rstr
    End Function

    ''' <summary>
    ''' Chooses MonCaptionIdx when lCapType is 0 and GrpCaptionIdx for any other value. Returns -1
    ''' when no SysMonthGrp row matches the index.
    ''' </summary>
    Private Function GetFinCapIdx(ByVal lFinanceIdx As Integer, ByVal lCapType As Integer) As Integer
        Dim rs As ADODB.Recordset
        Dim lRet As Integer

        lRet = -1
        rs = G_objService.DB_ExecSelectSQL("Select GrpCaptionIdx,MonCaptionIdx from SysMonthGrp Where MonthGrpIdx=" & lFinanceIdx, False)
        If rs.EOF = False Then
            If lCapType = 0 Then
                lRet = G_objService.SB_MyVal(rs.Fields("MonCaptionIdx").Value)
            Else
                lRet = G_objService.SB_MyVal(rs.Fields("GrpCaptionIdx").Value)
            End If
        End If

        GetFinCapIdx = lRet
    End Function

    ''' <summary>
    ''' True only when a SysMonthGrp row exists and its TotalRowFlag evaluates above zero. A missing
    ''' row, or a zero or negative flag, gives False.
    ''' </summary>
    Private Function GetFinTotalRowFlag(ByVal lFinanceIdx As Integer) As Boolean
        Dim rs As ADODB.Recordset

        rs = G_objService.DB_ExecSelectSQL("Select TotalRowFlag from SysMonthGrp Where MonthGrpIdx=" & lFinanceIdx, False)
        If rs.EOF = False Then
            If G_objService.SB_MyVal(rs.Fields("TotalRowFlag").Value) > 0 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function
End Class
