' Builds numbers for master bills, house bills and warehouse in and out documents using the same
' pattern as the methods of the same names in SvcComm. Each one forms a prefix and a date, gets
' the next index from SB_GetNextIndex for codes with a matching prefix and length, and appends
' that index, or uses it whole when it is longer than 4 characters. The house-bill builder
' differs: it uses a two-letter mode code and a first letter picked from a department lookup made
' before the index request. Errors are logged and rethrown.
Imports CalvoBex

Module SvcFlowNo

    ' S/A + E/I + yyMMdd + 0001
    Public Function MakeMBLFlowNo(lMyImExType As Integer, lMyAirSeaType As Integer, G_objService As CalvoBex.SysServer) As String
        ' Gives the same layout as SvcComm.MakeMBLFlowNo: MBL, a sea/air letter, an export/import
        ' letter, yyMMdd, then 4 digits, 15 characters in all.
        Dim strMyFlowNo As String = "MBL"
        Try
            Select Case lMyAirSeaType
                Case 0
                    strMyFlowNo = strMyFlowNo & "S"
                Case 1
                    strMyFlowNo = strMyFlowNo & "A"
                Case Else
                    strMyFlowNo = strMyFlowNo & "0"
            End Select
            Select Case lMyImExType
                Case 0
                    strMyFlowNo = strMyFlowNo & "E"
                Case 1
                    strMyFlowNo = strMyFlowNo & "I"
                Case Else
                    strMyFlowNo = strMyFlowNo & "0"
            End Select

            strMyFlowNo = strMyFlowNo & Format(Now, "yyMMdd")
            Dim strIndex As String
            strIndex = G_objService.SB_GetNextIndex("SvcOrderBill", "OrderBillCode", "substring(OrderBillCode,1,11)='" & strMyFlowNo & "'and len(OrderBillCode)=15", "0001")


            If strIndex.Length > 4 Then
                ' 超过4位，接号
                strMyFlowNo = strIndex
            Else
                ' 只有4位，直接连接
                strMyFlowNo = strMyFlowNo & strIndex
            End If
        Catch el As Exception
            G_objService.Sys_WriteDebug("MakeMBLFlowNo", el.Message)
            Throw el
        End Try

        Return strMyFlowNo
    End Function
    ' O/Z/H + SE/SI/AE/AI + yyMM + 0001
    Public Function MakeHBLFlowNo(lMyImExType As Integer, lMyAirSeaType As Integer, G_objService As CalvoBex.SysServer) As String
        Dim strMyFlowNo As String = ""
        Try

            Dim strMyDate As String = Format(Now, "yyMM")
            Dim strMyDateType As String = ""
            ' Combinations other than these four leave the mode code empty.
            If lMyAirSeaType = 0 And lMyImExType = 0 Then strMyDateType = "SE" ' 海运出口
            If lMyAirSeaType = 0 And lMyImExType = 1 Then strMyDateType = "SI" ' 海运进口
            If lMyAirSeaType = 1 And lMyImExType = 0 Then strMyDateType = "AE" ' 空运出口
            If lMyAirSeaType = 1 And lMyImExType = 1 Then strMyDateType = "AI" ' 空运进口

            ' Stays O unless the department lookup below changes it to Z or H.
            Dim strMyHType As String = "O"

            Dim strMySql As String = ""
            ' Looks up the department of the employee number that LG_GetParaStr returns for
            ' LoginEmployeeNo; if no table or no row comes back, the default letter stays.
            strMySql = "select DepartmentNo from  MTEmployee Where EmployeeNo ='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(SysConst.SysLoginInfo.LoginEmployeeNo)) & "'"
            Dim otb As DataTable = G_objService.DB_ExecSelectSQLTable(strMySql, False)

            If otb IsNot Nothing Then
                If otb.Rows.Count > 0 Then
                    ' Department UXA gives Z and 0101 gives H; any other department keeps O.
                    If otb.Rows(0)("DepartmentNo").ToString() = "UXA" Then strMyHType = "Z"
                    If otb.Rows(0)("DepartmentNo").ToString() = "0101" Then strMyHType = "H"
                End If
            End If
            ' Example: department 0101 with air export gives H, AE and yyMM, 7 characters, which
            ' matches the 7-character prefix test and a total length of 11.
            strMyFlowNo = strMyHType & strMyDateType & strMyDate
            Dim strIndex As String
            strIndex = G_objService.SB_GetNextIndex("SvcHBill",
                                                    "MasterCode",
                                                    " substring(MasterCode,1,7)='" & strMyFlowNo & "' and len(MasterCode)=11 ",
                                                    "0001")
            If strIndex.Length > 4 Then
                ' 超过4位，接号
                strMyFlowNo = strIndex
            Else
                ' 只有4位，直接连接
                strMyFlowNo = strMyFlowNo & strIndex
            End If


        Catch el As Exception
            G_objService.Sys_WriteDebug("MakeHBLFlowNo", el.Message)
            Throw el
        End Try
        Return strMyFlowNo

    End Function
    'IN + yyMMdd + 0001
    Public Function MakeInMainFlowNo(G_objService As CalvoBex.SysServer) As String
        Dim strMyFlowNo As String = "IN"
        Try

            strMyFlowNo = strMyFlowNo & Format(Now, "yyMMdd")
            Dim strIndex As String
            ' IN plus yyMMdd is 8 characters, so the prefix test uses 8 characters and the length
            ' test 12.
            strIndex = G_objService.SB_GetNextIndex("WMSInMain", "InMainFlowNo", "substring(InMainFlowNo,1,8)='" & strMyFlowNo & "'and len(InMainFlowNo)=12", "0001")

            If strIndex.Length > 4 Then
                ' 超过4位，接号
                strMyFlowNo = strIndex
            Else
                ' 只有4位，直接连接
                strMyFlowNo = strMyFlowNo & strIndex
            End If

        Catch el As Exception
            G_objService.Sys_WriteDebug("MakeInMainFlowNo", el.Message)
            Throw el
        End Try

        Return strMyFlowNo

    End Function
    'OUT + yyMMdd + 0001
    Public Function MakOutMainFlowNo(G_objService As CalvoBex.SysServer) As String
        Dim strMyFlowNo As String = "OUT"
        Try

            strMyFlowNo = strMyFlowNo & Format(Now, "yyMMdd")
            Dim strIndex As String
            ' OUT plus yyMMdd is 9 characters, so the prefix test uses 9 characters and the length
            ' test 13.
            strIndex = G_objService.SB_GetNextIndex("WMSOutMain", "OutMainFlowNo", "substring(OutMainFlowNo,1,9)='" & strMyFlowNo & "'and len(OutMainFlowNo)=13", "0001")


            If strIndex.Length > 4 Then
                ' 超过4位，接号
                strMyFlowNo = strIndex
            Else
                ' 只有4位，直接连接
                strMyFlowNo = strMyFlowNo & strIndex
            End If

        Catch el As Exception
            G_objService.Sys_WriteDebug("MakOutMainFlowNo", el.Message)
            Throw el
        End Try
        Return strMyFlowNo
    End Function
End Module
