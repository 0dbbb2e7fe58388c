Imports System.Web
Imports WelraVio
Imports CalvoBex

Public Class SysFormSetList
    Inherits SysPageBase

    ''' <summary>
    ''' HTML table rows built by Page_Load, one per list column. It stays empty when Page_Load
    ''' exits early.
    ''' </summary>
    Public strRows As String = ""

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without a positive key there is no list to look up, so no rows are built.
        If m_lKeyID < 1 Then Exit Sub

        Dim StrSQL As String
        ' Loads the current user's saved column settings for this list in saved order.
        ' Width/15 gives PxQty, so a stored width of 1500 shows as 100.
        StrSQL = "Select ListUserID,SysListDetail.DBFieldIndex,ShowFlag,SysListUser.OrderIndex,SysListUser.Width/15 AS PxQty,SysListUser.SQLOperator,SysListUser.DefaultSet,SysListUser.ListDetailID,SysListDetail.DeleteFlag From "
        StrSQL = StrSQL & " SysListUser Inner Join SysListDetail ON SysListUser.ListDetailID=SysListDetail.ListDetailID"
        StrSQL = StrSQL & " Inner Join SysDBField ON  SysListDetail.DBFieldIndex=SysDBField.DBFieldIndex"
        ' The employee number has each single quote doubled (ab'c becomes ab''c), while the
        ' numeric key is appended as it is.
        StrSQL = StrSQL & " Where SysListUser.EmployeeNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' And SysListDetail.FormListIndex=" & m_lKeyID
        StrSQL = StrSQL & " Order By SysListUser.OrderIndex"

        Dim TblTemp As DataTable
        TblTemp = G_objService.DB_ExecSelectSQLTable(StrSQL, False)
        ' A user with saved rows gets any list columns they lack appended as hidden. A user
        ' with none gets every column of the list, all shown.
        If TblTemp.Rows.Count > 0 Then
            SubCompareToInit(m_lKeyID, TblTemp)
        Else
            SubCompareToInit(m_lKeyID, TblTemp, True)
        End If

        ' Wid carries comma-separated widths, Base64-decoded first and then URL-decoded. They
        ' are applied before the first row is removed, so position 0 still counts that row if
        ' it is shown.
        Dim strAllWID As String = G_objService.SB_MyTrim(Request("Wid"))
        If strAllWID.Length > 0 Then
            strAllWID = HttpUtility.UrlDecode(G_objService.SB_Base64Decode(strAllWID))
            SubMatchWidAll(TblTemp, strAllWID)
        End If

        ' The first row of the table is dropped from the output only after widths are matched.
        ' With saved rows, that is the one with the lowest saved OrderIndex.
        If TblTemp.Rows.Count > 0 Then
            TblTemp.Rows.RemoveAt(0)
        End If

        For i As Integer = 0 To TblTemp.Rows.Count - 1
            strRows &= "<tr>" & vbCrLf

            Dim strShowFlag As String = ""
            If G_objService.SB_MyVal(TblTemp.Rows(i).Item("ShowFlag")) > 0 Then
                strShowFlag = " checked='checked'"
            End If
            ' ShowFlag and DeleteFlag are tested independently, so a deleted column can render
            ' both checked and disabled.
            If G_objService.SB_MyVal(TblTemp.Rows(i).Item("DeleteFlag")) > 0 Then      '对列表中已删除的列置为Disabled，直接呈现为中性不选中状态，但保留之前隐藏或显示时选中的值，如果恢复打开则和之前的选中一样。
                strShowFlag = strShowFlag & " disabled='disabled'"
            End If

            Dim strSQLOperData As String = ""
            Dim strSQLOperSelect As String = ""
            Dim strSQLOperSum As String = ""
            ' SQLOperator 1 selects column total and 2 selects selected total. Any other
            ' value, including 0, falls to no total; the option values repeat these codes.
            If G_objService.SB_MyVal(TblTemp.Rows(i).Item("SQLOperator")) = 1 Then
                strSQLOperSelect = " selected='selected'"
            ElseIf G_objService.SB_MyVal(TblTemp.Rows(i).Item("SQLOperator")) = 2 Then
                strSQLOperSum = " selected='selected'"
            Else
                strSQLOperData = " selected='selected'"
            End If

            strRows &= "    <td>" & vbCrLf
            strRows &= "        <div class='frame'>" & vbCrLf
            strRows &= "             <div class='disabled-click-text checkbox'>" & vbCrLf
            ' The checkbox id and the hidden last cell both carry ListDetailID, which ties
            ' each row on the page back to its column record.
            strRows &= "                 <input id='Chk" & G_objService.SB_MyTrim(TblTemp.Rows(i).Item("ListDetailID")) & "' name='checkbox' type='checkbox'" & strShowFlag & ">" & vbCrLf
            strRows &= "                 <label for='Chk" & G_objService.SB_MyTrim(TblTemp.Rows(i).Item("ListDetailID")) & "'></label>" & vbCrLf
            strRows &= "             </div>" & vbCrLf
            strRows &= "        </div>" & vbCrLf
            strRows &= "    </td>" & vbCrLf
            ' The caption is looked up by field index through the service rather than read
            ' from the query.
            strRows &= "    <td class='Columnname'>" & G_objService.DB_GetFieldCaption(G_objService.SB_MyVal(TblTemp.Rows(i).Item("DBFieldIndex"))) & "</td>" & vbCrLf
            strRows &= "    <td><input type='text' class='setup-width' value='" & G_objService.SB_MyTrim(TblTemp.Rows(i).Item("PxQty")) & "'/> px</td>" & vbCrLf
            strRows &= "    <td>" & vbCrLf
            strRows &= "        <select class='setup-select'>" & vbCrLf
            strRows &= "            <option value='0'" & strSQLOperData & ">不合计</option>" & vbCrLf
            strRows &= "            <option value='1'" & strSQLOperSelect & ">列总计</option>" & vbCrLf
            strRows &= "            <option value='2'" & strSQLOperSum & ">选中合计</option>" & vbCrLf
            strRows &= "        </select>" & vbCrLf
            strRows &= "    </td>" & vbCrLf
            strRows &= "    <td class='trid-hide'>" & G_objService.SB_MyTrim(TblTemp.Rows(i).Item("ListDetailID")) & "</td>" & vbCrLf
            strRows &= "</tr>" & vbCrLf
        Next

    End Sub

    ''' <summary>
    ''' Reads every column defined for the list in its defined order and adds the ones needed to
    ''' oTable. New rows go to the end and nothing re-sorts, so appended hidden columns follow
    ''' the saved ones whatever their OrderIndex.
    ''' </summary>
    Private Sub SubCompareToInit(ByVal lFormIndex As Integer, ByRef oTable As DataTable, Optional ByVal bAllChk As Boolean = False)
        Dim StrSQL As String

        StrSQL = "Select ListDetailID,SysDBField.DBFieldIndex,OrderIndex,Width/15 AS PxQty,SQLOperator,DefaultSet,SysDBField.DBFieldIndex,SysListDetail.DeleteFlag From "
        StrSQL = StrSQL & " SysListDetail Inner Join SysDBField ON SysListDetail.DBFieldIndex=SysDBField.DBFieldIndex"
        StrSQL = StrSQL & " Where SysListDetail.FormListIndex = " & lFormIndex & " Order By OrderIndex"

        Dim TblTemp As DataTable
        TblTemp = G_objService.DB_ExecSelectSQLTable(StrSQL, False)


        ' With bAllChk the user table is empty, so every defined column is copied with
        ' ShowFlag 1 and its default width, total mode and DeleteFlag.
        If bAllChk = True Then
            For i As Integer = 0 To TblTemp.Rows.Count - 1
                Dim RowTemp As DataRow = oTable.NewRow
                RowTemp("ListDetailID") = TblTemp.Rows(i).Item("ListDetailID")
                RowTemp("ShowFlag") = 1
                RowTemp("OrderIndex") = TblTemp.Rows(i).Item("OrderIndex")
                RowTemp("PxQty") = TblTemp.Rows(i).Item("PxQty")
                RowTemp("SQLOperator") = TblTemp.Rows(i).Item("SQLOperator")
                RowTemp("DefaultSet") = TblTemp.Rows(i).Item("DefaultSet")
                RowTemp("DBFieldIndex") = TblTemp.Rows(i).Item("DBFieldIndex")
                RowTemp("DeleteFlag") = TblTemp.Rows(i).Item("DeleteFlag")
                oTable.Rows.Add(RowTemp)
            Next
        Else
            '加入已隐藏但关联表中未删除的列
            For i As Integer = 0 To TblTemp.Rows.Count - 1
                ' Columns are matched on ListDetailID compared as numbers. A match anywhere in
                ' oTable means the user already has the column; only unmatched columns are
                ' appended, with ShowFlag 0.
                Dim bFind As Boolean = False
                For j As Integer = 0 To oTable.Rows.Count - 1
                    If G_objService.SB_MyVal(TblTemp.Rows(i).Item("ListDetailID")) = G_objService.SB_MyVal(oTable.Rows(j).Item("ListDetailID")) Then
                        bFind = True
                    End If
                Next
                If bFind = False Then
                    Dim RowTemp As DataRow = oTable.NewRow
                    RowTemp("ListDetailID") = TblTemp.Rows(i).Item("ListDetailID")
                    RowTemp("ShowFlag") = 0
                    RowTemp("OrderIndex") = TblTemp.Rows(i).Item("OrderIndex")
                    RowTemp("PxQty") = TblTemp.Rows(i).Item("PxQty")
                    RowTemp("SQLOperator") = TblTemp.Rows(i).Item("SQLOperator")
                    RowTemp("DefaultSet") = TblTemp.Rows(i).Item("DefaultSet")
                    RowTemp("DBFieldIndex") = TblTemp.Rows(i).Item("DBFieldIndex")
                    RowTemp("DeleteFlag") = TblTemp.Rows(i).Item("DeleteFlag")
                    oTable.Rows.Add(RowTemp)
                End If
            Next
        End If

    End Sub

    '根据全部Wid设置宽度，分割符号为逗号
    Private Sub SubMatchWidAll(ByRef oTable As DataTable, ByVal strWid As String)
        ' The i-th width goes to the i-th shown row, not the i-th row. With ShowFlag 1,0,1 and
        ' Wid "80,120", row 0 gets 80 and row 2 gets 120. Entries past the row count are
        ' skipped, and one with no matching shown row changes nothing.
        Dim arrWid() As String = strWid.Split(New Char() {","c})
        For i As Integer = 0 To arrWid.Length - 1
            If i < oTable.Rows.Count Then
                SubMatchWidOne(oTable, i, G_objService.SB_MyVal(arrWid(i)))
            End If
        Next
    End Sub

    Private Sub SubMatchWidOne(ByRef oTable As DataTable, ByVal lIdx As Integer, ByVal lWidth As Integer)
        ' Counts shown rows while scanning, writes the width at the row where the count
        ' reaches lIdx+1, then stops. For lIdx 1, that is the second shown row.
        Dim lShowedCount As Integer = 0
        For i As Integer = 0 To oTable.Rows.Count - 1
            If G_objService.SB_MyVal(oTable.Rows(i).Item("ShowFlag")) > 0 Then
                lShowedCount = lShowedCount + 1
            End If
            If lShowedCount = lIdx + 1 Then
                oTable.Rows(i).Item("PxQty") = lWidth
                Exit For
            End If
        Next
    End Sub

End Class
