' Reads permission value/bit assignments from form, menu, month-group, operation, tree, button and
' tab tables through g_objservice, finds a free slot, and builds UPDATE text that changes a row's
' slot or show flag. PrvGetUsedValBit returns a seven-column string array that PrvGetAvPrv scans
' through SubCheckUsed. Column 0 holds the table codes that PrvSetPrvShowSQL and PrvSetValBitSQL
' switch on, and column 4 holds the key they expect. The SQL builders only return text and execute
' nothing.
Imports Fennoza.AWSysScript
Imports AWSysPrevliges

Module modDataTable

    ''' <summary>
    ''' Fills a DataTable from the query over OleDb using G_ConnStr and binds its default view to
    ''' the grid; the adapter's Fill opens and closes the connection itself.
    ''' </summary>
    Public Sub MakeSQLDataTable(ctlGrid As System.Windows.Forms.DataGridView, strSQL As String)
        ' 将查询的Sql产生一个表
        Dim cn As New System.Data.OleDb.OleDbConnection(G_ConnStr)
        Dim ds As System.Data.DataSet
        Dim da As System.Data.OleDb.OleDbDataAdapter

        Dim tb As System.Data.DataTable
        tb = New DataTable()
        da = New OleDb.OleDbDataAdapter(strSQL, cn)
        ds = New DataSet()
        da.Fill(tb)

        ctlGrid.DataSource = tb.DefaultView

    End Sub

    ''' <summary>
    ''' Each returned row holds: 0 table code, 1 value index, 2 bit index, 3 caption, 4 key, 5 valid
    ''' flag, 6 show flag. SysFormList is read on its own because each of its rows yields two
    ''' entries; the other tables are combined by UNION under codes 11 to 18, with no 14.
    ''' </summary>
    Public Function PrvGetUsedValBit(lType As Integer, bSort As Boolean) As String(,)
        '取所有的表中所使用到的权限位序
        '返回值（所有使用到的权限位的信息）
        Dim strID(0, 3) As String
        Dim lRecCount As Integer
        Dim lIdx As Integer
        Dim rs As ADODB.Recordset
        Dim rsA As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select 10,PvValIndex,PvBitIndex,FormName,FormListIndex,1,PvFormFlag From SysFormList Where 1=1"
        rsA = New ADODB.Recordset
        g_objservice.DB_GetRecordSet(rsA, strSQL, ADODB.CursorTypeEnum.adOpenDynamic)
        ' Each form row becomes two array rows. The array is sized from these RecordCount values
        ' before any row is read, so each count must equal the number of rows the loops later
        ' walk.
        lRecCount = rsA.RecordCount * 2

        strSQL = "Select 11,PvValIndex,PvBitIndex,FolderCaption,CAST(FolderIndex AS VarChar(50)),ValidFlag,PrvShowFlag From SysMenuFolder Where 1=1"
        strSQL = strSQL & " UNION Select 12,PvValIndex,PvBitIndex,Description,CAST(MenuItemIdx AS VarChar(50)),ValidFlag,PrvShowFlag From SysMenuItem Where 1=1"
        strSQL = strSQL & " UNION Select 13,PvValIndex,PvBitIndex,Description,CAST(MonthGrpIdx AS VarChar(50)),ValidFlag,PrvShowFlag From SysMonthGrp Where 1=1"
        strSQL = strSQL & " UNION Select 15,PrvOpItemValIdx,PrvOpItemBitIdx,PrvOpItemName,CAST(PrvOpItemIdx AS VarChar(50)),ValidFlag,PrvShowFlag From SysPrvOPItem Where 1=1"
        strSQL = strSQL & " UNION Select 16,PvValIndex,PvBitIndex,ItemName,TreeItemNo,ValidFlag,PrvShowFlag From SysMenuTree Where 1=1"
        strSQL = strSQL & " UNION Select 17,PrvBtnValIdx,PrvBtnBitIdx,BtnCaption,CAST(FormListBtnID AS VarChar(50)),ValidFlag,PrvShowFlag From SysFormListBtn Where 1=1"
        ' Tabs are joined to SysFormList on FormListIndex, so only tabs with a matching form row
        ' are reported.
        strSQL = strSQL & " UNION Select 18,SysFormTab.PvValIndex,SysFormTab.PvBitIndex,TabCaption,CAST(FormTabID AS VarChar(50)),SysFormTab.ValidFlag,PrvShowFlag from SysFormTab,SysFormList Where SysFormTab.FormListIndex=SysFormList.FormListIndex"

        rs = New ADODB.Recordset

        g_objservice.DB_GetRecordSet(rs, strSQL, ADODB.CursorTypeEnum.adOpenDynamic)

        lRecCount = lRecCount + rs.RecordCount

        ' VB upper bounds are inclusive, so this gives lRecCount rows and the seven columns that
        ' SubCheckUsed divides by.
        ReDim strID(lRecCount - 1, 6)

        lIdx = 0

        Do While Not rsA.EOF
            '显示的开始
            strID(lIdx, 0) = g_objservice.SB_MyVal(rsA.Fields(0).Value)
            strID(lIdx, 1) = g_objservice.SB_MyVal(rsA.Fields(1).Value)
            ' The first entry gets the stored bit doubled and the second gets it doubled plus one,
            ' so form bit 3 reports bits 6 and 7 under the same value index.
            strID(lIdx, 2) = g_objservice.SB_MyVal(rsA.Fields(2).Value) * 2
            strID(lIdx, 3) = g_objservice.SB_MyTrim(rsA.Fields(3).Value)
            strID(lIdx, 4) = g_objservice.SB_MyTrim(rsA.Fields(4).Value)
            strID(lIdx, 5) = g_objservice.SB_MyTrim(rsA.Fields(5).Value)
            strID(lIdx, 6) = g_objservice.SB_MyTrim(rsA.Fields(6).Value)
            lIdx = lIdx + 1

            strID(lIdx, 0) = g_objservice.SB_MyVal(rsA.Fields(0).Value)
            strID(lIdx, 1) = g_objservice.SB_MyVal(rsA.Fields(1).Value)
            strID(lIdx, 2) = g_objservice.SB_MyVal(rsA.Fields(2).Value) * 2 + 1
            strID(lIdx, 3) = g_objservice.SB_MyTrim(rsA.Fields(3).Value)
            strID(lIdx, 4) = g_objservice.SB_MyTrim(rsA.Fields(4).Value)
            strID(lIdx, 5) = g_objservice.SB_MyTrim(rsA.Fields(5).Value)
            strID(lIdx, 6) = g_objservice.SB_MyTrim(rsA.Fields(6).Value)
            lIdx = lIdx + 1
            rsA.MoveNext()
        Loop

        ' Bit indexes from the other tables are copied as stored, without doubling.
        Do While Not rs.EOF
            '显示的开始
            strID(lIdx, 0) = g_objservice.SB_MyVal(rs.Fields(0).Value)
            strID(lIdx, 1) = g_objservice.SB_MyVal(rs.Fields(1).Value)
            strID(lIdx, 2) = g_objservice.SB_MyVal(rs.Fields(2).Value)
            strID(lIdx, 3) = g_objservice.SB_MyTrim(rs.Fields(3).Value)
            strID(lIdx, 4) = g_objservice.SB_MyTrim(rs.Fields(4).Value)
            strID(lIdx, 5) = g_objservice.SB_MyTrim(rs.Fields(5).Value)
            strID(lIdx, 6) = g_objservice.SB_MyTrim(rs.Fields(6).Value)

            lIdx = lIdx + 1
            rs.MoveNext()
        Loop

        rsA.Close()
        rs.Close()

        PrvGetUsedValBit = strID

    End Function

    ''' <summary>
    ''' Scans value indexes lMinValIdx through lMaxValCount - 1 and, within each, bits 0 to 30, and
    ''' returns the first unused pair as "value,bit". It returns an empty string when every slot is
    ''' taken or the range is empty. For example, if value 0 has all 31 bits used and value 1 uses
    ''' only bit 0, the result is "1,1". The used list is re-read from the database on every call.
    ''' </summary>
    Public Function PrvGetAvPrv(lMaxValCount As Integer, lMinValIdx As Integer) As String
        Dim strID(,) As String
        Dim lValIdx As Integer
        Dim lBitIdx As Integer
        Dim strReturn As String
        Dim bIsUsed As Boolean

        strID = PrvGetUsedValBit(0, False)
        If lMinValIdx > 0 Then

        End If

        strReturn = ""

        For lValIdx = lMinValIdx To lMaxValCount - 1
            ' Value index 19 is never handed out, whether or not it is used.
            If lValIdx = 19 Then
                Continue For
            End If
            For lBitIdx = 0 To 30
                bIsUsed = SubCheckUsed(strID, lValIdx, lBitIdx)
                If Not bIsUsed Then
                    strReturn = strReturn & lValIdx & "," & lBitIdx
                    PrvGetAvPrv = strReturn
                    Exit Function
                End If
            Next
        Next
        PrvGetAvPrv = ""
    End Function

    ''' <summary>
    ''' Searches the rows linearly for one whose columns 1 and 2 equal the given value and bit,
    ''' comparing them as numbers through SB_MyVal.
    ''' </summary>
    Private Function SubCheckUsed(ArrUsed(,) As String, lValIdx As Integer, lBitIdx As Integer) As Boolean
        Dim lRows As Integer
        Dim lRow As Integer
        ' Length counts every cell, so dividing by the seven columns gives the row count; for
        ' example, 14 cells give 2 rows.
        lRows = ArrUsed.Length / 7
        SubCheckUsed = False
        For lRow = 0 To lRows - 1
            If g_objservice.SB_MyVal(ArrUsed(lRow, 1)) = lValIdx And g_objservice.SB_MyVal(ArrUsed(lRow, 2)) = lBitIdx Then
                SubCheckUsed = True
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Builds one CRLF-terminated UPDATE that sets the show flag to 1 or 0 on the row keyed by
    ''' strKey, in the table named by a column-0 code. Any other code, such as 14, gives an empty
    ''' string. For SysFormList the flag is stored in PvFormFlag.
    ''' </summary>
    Public Function PrvSetPrvShowSQL(lTableType As Integer, strKey As String, bPrvShow As Boolean) As String
        Dim strReturn As String

        Dim strPrvShowFlag As String

        strPrvShowFlag = ""

        strReturn = ""
        If bPrvShow Then
            strPrvShowFlag = "1"
        Else
            strPrvShowFlag = "0"
        End If

        ' The string case labels are compared with the integer as numbers, so code 10 matches
        ' "10".
        Select Case lTableType
            Case "10"
                strReturn = strReturn & "Update SysFormList Set PvFormFlag=" & strPrvShowFlag & " Where FormListIndex=" & strKey & vbCrLf
            Case "11"
                strReturn = strReturn & "Update SysMenuFolder Set PrvShowFlag=" & strPrvShowFlag & " Where FolderIndex=" & strKey & vbCrLf
            Case "12"
                strReturn = strReturn & "Update SysMenuItem Set PrvShowFlag=" & strPrvShowFlag & " Where MenuItemIdx=" & strKey & vbCrLf
            Case "13"
                strReturn = strReturn & "Update SysMonthGrp Set PrvShowFlag=" & strPrvShowFlag & " Where MonthGrpIdx=" & strKey & vbCrLf
            Case "15"
                strReturn = strReturn & "Update SysPrvOPItem Set PrvShowFlag=" & strPrvShowFlag & " Where PrvOpItemIdx=" & strKey & vbCrLf
            Case "16"
                ' TreeItemNo is selected as text rather than cast, so only this key is quoted,
                ' with embedded single quotes doubled; every other key is inserted bare and must
                ' be a numeric string.
                strReturn = strReturn & "Update SysMenuTree Set PrvShowFlag=" & strPrvShowFlag & " Where TreeItemNo='" & Replace(strKey, "'", "''") & "'" & vbCrLf
            Case "17"
                strReturn = strReturn & "Update SysFormListBtn Set PrvShowFlag=" & strPrvShowFlag & " Where FormListBtnID=" & strKey & vbCrLf
            Case "18"
                strReturn = strReturn & "Update SysFormTab Set PrvShowFlag=" & strPrvShowFlag & " Where FormTabID=" & strKey & vbCrLf
        End Select
        PrvSetPrvShowSQL = strReturn
    End Function

    ''' <summary>
    ''' Works like PrvSetPrvShowSQL but writes the value and bit indexes, using the PrvOpItem
    ''' columns for code 15 and the PrvBtn columns for code 17. The bit is written unchanged, so for
    ''' code 10 a bit read from PrvGetUsedValBit is the doubled figure, not the stored PvBitIndex.
    ''' </summary>
    Public Function PrvSetValBitSQL(lTableType As Integer, strKey As String, lValIdx As Integer, lBitIdx As Integer) As String
        Dim strReturn As String

        strReturn = ""

        Select Case lTableType
            Case "10"
                strReturn = strReturn & "Update SysFormList Set PvValIndex=" & lValIdx & ",PvBitIndex=" & lBitIdx & " Where FormListIndex=" & strKey & vbCrLf
            Case "11"
                strReturn = strReturn & "Update SysMenuFolder Set PvValIndex=" & lValIdx & ",PvBitIndex=" & lBitIdx & " Where FolderIndex=" & strKey & vbCrLf
            Case "12"
                strReturn = strReturn & "Update SysMenuItem Set PvValIndex=" & lValIdx & ",PvBitIndex=" & lBitIdx & " Where MenuItemIdx=" & strKey & vbCrLf
            Case "13"
                strReturn = strReturn & "Update SysMonthGrp Set PvValIndex=" & lValIdx & ",PvBitIndex=" & lBitIdx & " Where MonthGrpIdx=" & strKey & vbCrLf
            Case "15"
                strReturn = strReturn & "Update SysPrvOPItem Set PrvOpItemValIdx=" & lValIdx & ",PrvOpItemBitIdx=" & lBitIdx & " Where PrvOpItemIdx=" & strKey & vbCrLf
            Case "16"
                strReturn = strReturn & "Update SysMenuTree Set PvValIndex=" & lValIdx & ",PvBitIndex=" & lBitIdx & " Where TreeItemNo='" & Replace(strKey, "'", "''") & "'" & vbCrLf
            Case "17"
                strReturn = strReturn & "Update SysFormListBtn Set PrvBtnValIdx=" & lValIdx & ",PrvBtnBitIdx=" & lBitIdx & " Where FormListBtnID=" & strKey & vbCrLf
            Case "18"
                strReturn = strReturn & "Update SysFormTab Set PvValIndex=" & lValIdx & ",PvBitIndex=" & lBitIdx & " Where FormTabID=" & strKey & vbCrLf
        End Select
        PrvSetValBitSQL = strReturn
    End Function

    ''' <summary>
    ''' Returns the trimmed SetValue of SystemSet entry 10140, or an empty string when that entry is
    ''' absent; the recordset is closed on both paths.
    ''' </summary>
    Public Function SubGetScriptAddRef() As String
        Dim rsS As ADODB.Recordset

        rsS = g_objservice.DB_ExecSelectSQL("Select SetValue From SystemSet Where SetIndex=10140", False)

        If Not rsS.EOF Then

            SubGetScriptAddRef = g_objservice.SB_MyTrim(rsS.Fields("SetValue").Value)
            rsS.Close()
            Return SubGetScriptAddRef

        End If
        rsS.Close()

        Return ""

    End Function

End Module
