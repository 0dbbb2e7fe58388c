''' <summary>
''' Builds a tab strip from valid SysMonthTab rows, ordered by OrderIndex. Page_Load appends one
''' object literal per tab to strTabItem and one hidden div per tab to strDivItem, and the two are
''' paired by the shared id divtabN. For each div, GetHTMLTab returns table rows of clickable
''' icon-and-caption cells. It lays out group rows linked through SysMonthTabDtl first, then shape
''' form rows, with ColsPerRow cells to a row. Page_Load may narrow the tab query with a fixed
''' filter or with a decoded WHERE fragment from the request.
''' </summary>
Public Class MonthTabPage
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Comma-separated object literals, e.g. two tabs give
    ''' {title:'A',contentEl:'divtab0'},{title:'B',contentEl:'divtab1'}; the last comma is trimmed
    ''' at the end of Page_Load.
    ''' </summary>
    Public strTabItem As String = ""
    ''' <summary>
    ''' Concatenated div blocks whose ids match the contentEl values in strTabItem, each hidden by
    ''' the x-hide-display class and wrapping a table from GetHTMLTab.
    ''' </summary>
    Public strDivItem As String = ""
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rsTmp As ADODB.Recordset
        Dim idx As Integer = 0
        Dim strSQL As String
        Dim strCaption As String
        Dim astrText() As String

        ' AppType 13 replaces any caller filter with a fixed MonthTabType condition. Otherwise
        ' SysAttSQL is trimmed, Base64-decoded and appended directly after ValidFlag=1, so it must
        ' begin with a connector such as " And ".
        If CInt(Me.G_objService.SB_MyVal(Me.Request.Item("AppType"))) = 13 Then
            strSQL = " And MonthTabType=200 "
        Else
            strSQL = Me.G_objService.SB_Base64Decode(Me.G_objService.SB_MyTrim(Me.Request.Item("SysAttSQL")))
        End If
        rsTmp = Me.G_objService.DB_ExecSelectSQL("Select * From SysMonthTab Where ValidFlag=1 " & strSQL & " Order By OrderIndex", False)

        While Not rsTmp.EOF
            strCaption = ""
            ' A positive TabCaptionIdx takes the caption from DB_GetFieldCaption; zero or less
            ' falls back to the literal TabCaption column.
            If Me.G_objService.SB_MyVal(rsTmp.Fields.Item("TabCaptionIdx").Value) > 0 Then
                strCaption = Me.G_objService.DB_GetFieldCaption(CInt(Me.G_objService.SB_MyVal(rsTmp.Fields.Item("TabCaptionIdx").Value)))
            Else
                strCaption = Me.G_objService.SB_MyTrim(rsTmp.Fields.Item("TabCaption").Value)
            End If
            ' The same idx value names the tab's contentEl and the div id below, e.g. the third
            ' row gets divtab2 in both strings.
            strTabItem = strTabItem & "{title:'" & strCaption & "',contentEl:'divtab" & idx.ToString & "'},"
            strDivItem = strDivItem & "<div id='divtab" & idx.ToString & "' class='x-hide-display'>"
            strDivItem = strDivItem & "<TABLE style='LEFT: 0px; WIDTH: 600px; TOP: 0px; HEIGHT: 61px' cellSpacing='30' cellPadding='1' border='0' align='center'>"
            ' ColsPerRow is used as the Mod divisor in GetHTMLTab, so it must be positive; Mod by
            ' zero raises an exception.
            strDivItem = strDivItem & GetHTMLTab(CInt(Me.G_objService.SB_MyVal(rsTmp.Fields.Item("MonthTabID").Value)), CInt(Me.G_objService.SB_MyVal(rsTmp.Fields.Item("ColsPerRow").Value)))
            strDivItem = strDivItem & "</TABLE></div>"
            idx = idx + 1
            rsTmp.MoveNext()
        End While

        ' Drops the trailing comma from the loop; the length check keeps the string empty when no
        ' tabs were found.
        If strTabItem.Length > 0 Then strTabItem = Left(strTabItem, strTabItem.Length - 1)

    End Sub
    ''' <summary>
    ''' idx is shared by both loops, so shape cells continue the row that the group cells left open.
    ''' </summary>
    Private Function GetHTMLTab(ByVal lTabID As Integer, ByVal lColsPerRow As Integer) As String
        Dim strHTML As String = ""
        Dim strCell As String = ""
        Dim idx As Integer = 0
        Dim rsTmp As ADODB.Recordset
        Dim strJSFunName As String = ""
        Dim strCaption As String = ""

        ' Only detail rows with MonthTabDtlType 0 that join to a valid group appear, in OrderIdx
        ' order.
        rsTmp = Me.G_objService.DB_ExecSelectSQL("Select SysMonthGrp.MonthGrpIdx,MonthGrpType,Description,GrpCaptionIdx,QueryIndex,PvValIndex,PvBitIndex,TotalRowFlag,JSFunName From SysMonthGrp, SysMonthTabDtl Where SysMonthGrp.ValidFlag=1 And SysMonthTabDtl.MonthTabDtlType=0 And SysMonthGrp.MonthGrpIdx=SysMonthTabDtl.MonthGrpIdx And SysMonthTabDtl.MonthTabID=" & lTabID & "  Order By OrderIdx", False)
        While Not rsTmp.EOF
            ' Builds the link's call expression, e.g. JSFunName Open, MonthGrpIdx 4 and QueryIndex
            ' 9 give Open("?MonthGrpIdx=4&QueryIndex=9"); double quotes are used because the href
            ' attribute is single-quoted.
            strJSFunName = Me.G_objService.SB_MyTrim(rsTmp.Fields.Item("JSFunName").Value) & _
                            "(""?MonthGrpIdx=" & rsTmp.Fields.Item("MonthGrpIdx").Value & _
                            "&QueryIndex=" & rsTmp.Fields.Item("QueryIndex").Value & """)"
            If Me.G_objService.SB_MyVal(rsTmp.Fields.Item("GrpCaptionIdx").Value) > 0 Then
                strCaption = Me.G_objService.DB_GetFieldCaption(CInt(rsTmp.Fields.Item("GrpCaptionIdx").Value))
            Else
                strCaption = Me.G_objService.SB_MyTrim(rsTmp.Fields.Item("Description").Value)
            End If
            strCell = ""
            ' With 3 columns, idx 0, 3, 6 open a row and idx 2, 5, 8 close it.
            If idx Mod lColsPerRow = 0 Then strCell = "<TR>"
            strCell = strCell & "<TD style='WIDTH: 200px' align='center'>"
            strCell = strCell & "<a href='javascript:" & strJSFunName & "'><P><IMG src='..\SysBase\Images\Finance\Shape.jpg' border=0></P></a>"
            strCell = strCell & "<a href='javascript:" & strJSFunName & "'><P>" & strCaption & "</P></a>"
            strCell = strCell & "</TD>"
            If idx Mod lColsPerRow = lColsPerRow - 1 Then strCell = strCell & "</TR>"
            strHTML = strHTML & strCell
            idx = idx + 1
            rsTmp.MoveNext()
        End While

        ' These shape forms attach to the tab directly, with no ordering clause, and are placed
        ' after all group cells.
        rsTmp = Me.G_objService.DB_ExecSelectSQL("Select ShapeFormIndex,QueryIndex,Description,ShpCaptionIdx,PvValIndex,PvBitIndex,TotalCols From SysShpForm Where ValidFlag=1 And MonthTabID=" & lTabID.ToString, False)
        While Not rsTmp.EOF
            ' Every shape cell calls DoAnalysisShape, whatever JSFunName the group rows used.
            strJSFunName = "DoAnalysisShape(""?ShapeIdx=" & rsTmp.Fields.Item("ShapeFormIndex").Value & _
                            "&QueryIndex=" & rsTmp.Fields.Item("QueryIndex").Value & """)"
            If Me.G_objService.SB_MyVal(rsTmp.Fields.Item("ShpCaptionIdx").Value) > 0 Then
                strCaption = Me.G_objService.DB_GetFieldCaption(CInt(rsTmp.Fields.Item("ShpCaptionIdx").Value))
            Else
                strCaption = Me.G_objService.SB_MyTrim(rsTmp.Fields.Item("Description").Value)
            End If
            strCell = ""
            ' Continues the row count from the group loop, e.g. 2 groups and 3 columns put the
            ' first shape at idx 2, closing row one.
            If idx Mod lColsPerRow = 0 Then strCell = "<TR>"
            strCell = strCell & "<TD style='WIDTH: 200px' align='center'>"
            strCell = strCell & "<a href='javascript:" & strJSFunName & "'><P><IMG src='..\SysBase\Images\Finance\Shape.jpg' border=0></P></a>"
            strCell = strCell & "<a href='javascript:" & strJSFunName & "'><P>" & strCaption & "</P></a>"
            strCell = strCell & "</TD>"
            If idx Mod lColsPerRow = lColsPerRow - 1 Then strCell = strCell & "</TR>"
            strHTML = strHTML & strCell
            idx = idx + 1
            rsTmp.MoveNext()
        End While

        ' Closes a partly filled last row, e.g. 4 cells in 3 columns leave 4 Mod 3 = 1, so </TR>
        ' is added; a count that is a multiple of the column count, including zero, adds nothing.
        If idx Mod lColsPerRow <> 0 Then strHTML = strHTML & "</TR>"
        Return strHTML
    End Function
End Class
