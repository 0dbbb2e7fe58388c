' Renders a browser-side data grid as raw HTML and script, with no child controls. Properties set
' before Render control the grid's data request, columns, height, selection and button bar. OnInit
' obtains the server service object, which caption lookup, parameter splitting and header parsing
' all need. A caption string set before that point is held and parsed in OnInit. Render then
' writes library links, styles, the grid script, the button bar and the client helper functions in
' that order, and the later functions rely on the global obj and data variables created by the
' grid script.
Option Explicit On

Imports CalvoBex.modSysConst
Imports CalvoBex.modSysCommon
Imports CalvoBex.SysDB
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System
Namespace CustomControls
    Public Class CtlUserView
        Inherits System.Web.UI.WebControls.WebControl
        Implements System.Web.UI.INamingContainer
        ''' <summary>
        ''' Service object used for caption lookup and comma splitting; it stays Nothing until
        ''' OnInit, and GetStandarBtn, GetParaString and PricessHeaderString all dereference it, so
        ''' Render depends on OnInit having filled it.
        ''' </summary>
        Private G_oSvc As CalvoBex.SysServer = Nothing
        ''' <summary>
        ''' Caption string set before the service existed; OnInit parses it once and clears it, and
        ''' it stays pending if the service is still Nothing.
        ''' </summary>
        Private m_strPendingHeader As String = Nothing
        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            G_GetPageSvc(Me.Page, G_oSvc)
            ' Replays a CaptionString assignment made before init, such as one from markup
            ' attributes, now that SB_SeperateGetItem is reachable.
            If Not m_strPendingHeader Is Nothing AndAlso Not G_oSvc Is Nothing Then
                PricessHeaderString(m_strPendingHeader)
                m_strPendingHeader = Nothing
            End If
            MyBase.OnInit(e)
        End Sub

        '********************************** PROPERTIES START*****************************
        Public Property FormHeight() As Integer
            Get
                ' Written in pixels as the height of the .active-controls-grid rule; the default
                ' is 370.
                Return m_lFormHeight
            End Get
            Set(ByVal Value As Integer)
                m_lFormHeight = Value
            End Set
        End Property
        ''' <summary>
        ''' True adds multiple selection to the grid; GetMulSelIDs and the selected-rows branch of
        ''' PrtDirect read the selection values.
        ''' </summary>
        Public Property IsMultiSel() As Boolean
            Get
                Return m_bMultiSel
            End Get
            Set(ByVal Value As Boolean)
                m_bMultiSel = Value
            End Set
        End Property

        ''' <summary>
        ''' False detaches the mousedown handler of the header items in the emitted script.
        ''' </summary>
        Public Property IsSort() As Boolean
            Get
                Return m_bSort
            End Get
            Set(ByVal Value As Boolean)
                m_bSort = Value
            End Set
        End Property
        ''' <summary>
        ''' Sent as the AttSQL request parameter, placed verbatim between double quotes in the
        ''' script.
        ''' </summary>
        Public Property AttSQL() As String
            Get
                Return m_strAttSQL
            End Get
            Set(ByVal Value As String)
                m_strAttSQL = Value
            End Set
        End Property
        ''' <summary>
        ''' The getter returns the parsed caption list, not the value set: setting Name(1500/0),Age
        ''' reads back as "Name","Age".
        ''' </summary>
        Public Property CaptionString() As String
            Get
                Return m_strHeaderCaption
            End Get
            Set(ByVal Value As String)
                If G_oSvc Is Nothing Then
                    m_strPendingHeader = Value
                Else
                    PricessHeaderString(Value)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Emitted verbatim between single quotes as the URL that the XML table requests.
        ''' </summary>
        Public Property URLRequest() As String
            Get
                Return m_strRequest
            End Get
            Set(ByVal Value As String)
                m_strRequest = Value
            End Set
        End Property
        ''' <summary>
        ''' Read by GetParaString as alternating names and values separated by commas; values are
        ''' emitted unquoted as script expressions, so Id,5,Kind,'A' yields setParameter('Id', 5)
        ''' and setParameter('Kind', 'A').
        ''' </summary>
        Public Property ParaString() As String
            Get
                Return m_strPara
            End Get
            Set(ByVal Value As String)
                m_strPara = Value
            End Set
        End Property
        ''' <summary>
        ''' Emitted verbatim at the top of the helper script block; the row template refers to a
        ''' function named alternate, so a replacement must still define it.
        ''' </summary>
        Public Property ColorFun() As String
            Get
                Return m_strColorFun
            End Get
            Set(ByVal Value As String)
                m_strColorFun = Value
            End Set
        End Property

        ''' <summary>
        ''' Baked as a literal argument into the onclick of the direct-print button, so it must be
        ''' set before Render.
        ''' </summary>
        Public Property PrtTempletIdx() As Integer
            Get
                Return m_lPrtTempletIdx
            End Get
            Set(ByVal Value As Integer)
                m_lPrtTempletIdx = Value
            End Set
        End Property
        ''' <summary>
        ''' Appends to the stored button markup and always returns True; buttons accumulate in call
        ''' order, nothing removes them, and they appear in the left cell of the bottom bar.
        ''' </summary>
        Public Function AddBtn(ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strClickFun As String, ByVal bUnLocked As Boolean) As Boolean
            m_strAddBtn = m_strAddBtn + GetOneAddBtn(strBtnName, strBtnCap, strClickFun, bUnLocked)
            Return True
        End Function
        '********************************** PROPERTIES END*****************************
        Public Sub New()
            MyBase.New()
        End Sub
        Private m_bSort As Boolean = True
        Private m_strAddBtn As String = ""
        Private m_lPrtTempletIdx As Integer = 0
        Private m_strRequest As String = ""
        Private m_strPara As String = ""
        Private m_strColorFun As String = "var alternate = function(){return this.getProperty('row/order')%2 ? '#eef7ff' : 'white';}"
        Private m_strHeaderCaption As String = ""
        ''' <summary>
        ''' CSS rules built by PricessHeaderString for each column's width and alignment, inserted
        ''' into the style block.
        ''' </summary>
        Private m_strHeaderAlign As String = ""
        Private m_lFormHeight As Integer = 370
        Private m_bMultiSel As Boolean = False
        Private m_strAttSQL As String = ""

        ''' <summary>
        ''' The grid script writes the grid in place through document.write, so the button bar lands
        ''' below it, and the helper functions come last because they use the obj and data globals.
        ''' </summary>
        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Dim strErr As String = ""
            Dim strRet As String = ""
            writer.Write(GetGridHTMLHead)
            writer.Write(GetGridHTMLStyle)
            writer.Write(GetGridHTMLScriptExe)
            writer.Write(GetGridHTMLBottomBtn + GetGridHTMLScriptFun)
        End Sub
        Private Function GetGridHTMLHead() As String
            Dim strRet As String = ""
            ' Relative paths require the page to sit one folder below the folder containing
            ' SysBase.
            strRet = strRet + "<script src='../SysBase/JScript/CtlGrid/Lib/grid.js'></script>" + vbCrLf
            strRet = strRet + "<LINK href='../SysBase/JScript/CtlGrid/styles/xp/grid.css' type='text/css' rel='stylesheet'></LINK>" + vbCrLf
            Return strRet
        End Function
        ''' <summary>
        ''' Builds a bar holding a spacer cell, the added buttons and an empty right cell, with none
        ''' of the standard buttons.
        ''' </summary>
        Private Function GetGridHTMLBottomPage() As String
            Dim strRet As String = ""
            strRet = strRet + "<div>"
            strRet = strRet + "<table width ='100%'>"
            strRet = strRet + "	 <TR>"
            strRet = strRet + "		<TD width =20>"
            strRet = strRet + "		</TD>"
            strRet = strRet + "		<TD align ='left'>"
            strRet = strRet + m_strAddBtn
            strRet = strRet + "		</TD>"
            strRet = strRet + "		<TD align='right'>"
            strRet = strRet + "		</TD>"
            strRet = strRet + "	</TR>"
            strRet = strRet + "</table>"
            strRet = strRet + "</div>"
            Return strRet
        End Function
        Private Function GetGridHTMLBottomBtn() As String
            Dim strRet As String = ""
            strRet = strRet + "<div>"
            strRet = strRet + "<table width ='100%'>"
            strRet = strRet + "	 <TR>"
            strRet = strRet + "		<TD align ='left'>"
            strRet = strRet + m_strAddBtn
            strRet = strRet + "		</TD>"
            ' Standard buttons go in their own right-aligned cell after the custom buttons,
            ' followed by a 20-wide spacer cell.
            strRet = strRet + GetStandarBtn(False)
            strRet = strRet + "		<TD width ='20'></TD>"
            strRet = strRet + "	</TR>"
            strRet = strRet + "</table>"
            strRet = strRet + "</div>"
            Return strRet
        End Function

        ''' <summary>
        ''' bAlignLeft only chooses the cell's align attribute; button captions come from
        ''' DB_GetFieldCaption by numeric id.
        ''' </summary>
        Private Function GetStandarBtn(ByVal bAlignLeft As Boolean) As String
            Dim strRet As String = ""
            Dim strAlign As String = ""
            If bAlignLeft Then
                strAlign = "left"
            Else
                strAlign = "right"
            End If
            strRet = strRet + "		<TD align =" + strAlign + ">" + vbCrLf
            strRet = strRet + "			<INPUT class='LVBtnNormal' id='BtnRefresh'  onclick='RefreshData()' type='button' value='" + G_oSvc.DB_GetFieldCaption(7004038) + "' name='BtnRefresh'>" + vbCrLf
            strRet = strRet + "			<INPUT class='LVBtnNormal' id='BtnPrint'  onclick='DoOpPrint()' type='button' value='" + G_oSvc.DB_GetFieldCaption(6000004) + "' name='BtnPrint'>" + vbCrLf
            strRet = strRet + "			<INPUT class='LVBtnNormal' id='BtnPrtDirect'  onclick='PrtDirect(" + CStr(m_lPrtTempletIdx) + ")' type='button' value='" + G_oSvc.DB_GetFieldCaption(6000006) + "' name='BtnPrtDirect'>" + vbCrLf
            strRet = strRet + "		</TD>" + vbCrLf
            Return strRet
        End Function
        Private Function GetGridHTMLStyle() As String
            Dim strRet As String = ""
            strRet = strRet + "<style> " + vbCrLf
            ' Interpolates FormHeight; the print media rules below hide the scroll parts and let
            ' the grid expand to its full content.
            strRet = strRet + ".active-controls-grid {height: " + Convert.ToString(m_lFormHeight) + "px; font: menu;border: 3px inset;}" + vbCrLf
            strRet = strRet + ".active-grid-column {border-right: 1px solid threedshadow;}" + vbCrLf
            strRet = strRet + ".active-grid-row {border-bottom: 1px solid threedlightshadow;}" + vbCrLf
            strRet = strRet + ".active-scroll-top * {text-align: center;}" + vbCrLf
            strRet = strRet + ".active-selection-true, .active-selection-true .active-row-cell{color: red!important;background-color: yellow!important;}" + vbCrLf
            strRet = strRet + ".active-box-item {background: #F7F1B3}" + vbCrLf
            strRet = strRet + ".active-scroll-bars {scrollbar-face-color: #F0E68C; scrollbar-track-color: buttonface;}" + vbCrLf
            strRet = strRet + m_strHeaderAlign + vbCrLf
            strRet = strRet + "@media print " + vbCrLf
            strRet = strRet + "{ " + vbCrLf
            strRet = strRet + "    .active-scroll-bars,.active-scroll-left,.active-scroll-top,.active-scroll-corner{display: none;}" + vbCrLf
            strRet = strRet + "    .active-controls-grid {overflow: visible;height: auto;width: auto;}" + vbCrLf
            strRet = strRet + "    .active-scroll-data {position: relative;overflow: visible;width: auto!important;height: auto!important;}" + vbCrLf
            strRet = strRet + "}" + vbCrLf
            strRet = strRet + "</style>" + vbCrLf
            Return strRet
        End Function
        Private Function GetGridHTMLScriptExe() As String
            Dim strRet As String = ""
            strRet = strRet + "<script>" + vbCrLf
            ' obj and data are page globals that RefreshData, GetMulSelIDs and PrtDirect use
            ' later.
            strRet = strRet + "var obj = new Active.Controls.Grid;" + vbCrLf
            strRet = strRet + "var data = new Active.XML.Table;" + vbCrLf
            ' Emitted before the data request, so the header handler is detached before the grid
            ' is built.
            If Not m_bSort Then
                strRet = strRet + "obj.getTemplate('top/item').setEvent('onmousedown', null); "
            End If
            strRet = strRet + "data.setURL('" + m_strRequest + "');" + vbCrLf
            strRet = strRet + GetParaString()
            ' Parameters are set before data.request() so that they go with the first request.
            strRet = strRet + "data.setParameter('AttSQL', """ + m_strAttSQL + """);" + vbCrLf
            strRet = strRet + "data.request();	" + vbCrLf
            strRet = strRet + "obj.setDataModel(data);" + vbCrLf
            ' Keeps the table's original response handler so that the override can install the
            ' alternating-row template and then chain to it.
            strRet = strRet + "var _response = data.response; " + vbCrLf
            strRet = strRet + "data.response = function(xml) " + vbCrLf
            strRet = strRet + "{ " + vbCrLf
            strRet = strRet + "var row = new Active.Templates.Row;" + vbCrLf
            strRet = strRet + "var row = new Active.Templates.Row;" + vbCrLf
            strRet = strRet + "row.setStyle('background', alternate);" + vbCrLf
            strRet = strRet + "obj.setTemplate('row', row);" + vbCrLf
            strRet = strRet + "_response.call(this, xml); " + vbCrLf
            strRet = strRet + "}" + vbCrLf
            ' m_strHeaderCaption already holds quoted, comma-joined captions, so it forms the
            ' array literal; an empty caption gives [].
            strRet = strRet + "obj.setColumnProperty('texts', [" + m_strHeaderCaption + "]);" + vbCrLf
            If m_bMultiSel Then
                strRet = strRet + "obj.setSelectionProperty('multiple', true);" + vbCrLf
            End If
            strRet = strRet + "document.write(obj);" + vbCrLf
            strRet = strRet + "</script>" + vbCrLf
            Return strRet
        End Function
        Private Function GetGridHTMLScriptFun() As String
            Dim strRet As String = ""
            strRet = strRet + "<script>" + vbCrLf
            'color fun
            strRet = strRet + m_strColorFun + vbCrLf
            'refresh data fun
            strRet = strRet + "function RefreshData()"
            strRet = strRet + "{"
            ' RefreshData saves the scroll offsets, requests the data again, refreshes the grid,
            ' then looks the scrollbars content up again before restoring the offsets.
            strRet = strRet + "	var scrollbars = obj.getTemplate(""layout"").getContent(""scrollbars""); "
            strRet = strRet + "	var x = scrollbars.element().scrollLeft; "
            strRet = strRet + "	var y = scrollbars.element().scrollTop; "
            strRet = strRet + "	data.request(); "
            strRet = strRet + "	obj.refresh(); "
            strRet = strRet + "	scrollbars = obj.getTemplate(""layout"").getContent(""scrollbars""); "
            strRet = strRet + "	scrollbars.element().scrollLeft = x; "
            strRet = strRet + "	scrollbars.element().scrollTop = y; "
            strRet = strRet + "}" + vbCrLf
            strRet = strRet + "function GetMulSelIDs()"
            strRet = strRet + "{"
            ' Prepending an empty string turns the selection values into a string.
            strRet = strRet + "	var strRet="""" + obj.getSelectionProperty(""values"");"
            strRet = strRet + "	return strRet;"
            strRet = strRet + "	}" + vbCrLf
            strRet = strRet + "</script>"
            strRet = strRet + "<SCRIPT LANGUAGE=""VBScript"">" + vbCrLf
            ' Builds a rows-by-columns array for MyReport; in both branches only the first array
            ' row stores each cell as column caption, |!|, then cell text, while later rows hold
            ' plain text. For example, with columns Name and Age and first row Ann, 30, row 0
            ' holds Name|!|Ann and Age|!|30.
            strRet = strRet + "Function PrtDirect(lTempletIdx)" + vbCrLf
            strRet = strRet + "Dim lRows, lCols" + vbCrLf
            strRet = strRet + "Dim i, j" + vbCrLf
            strRet = strRet + "lCols = obj.getColumnProperty(""count"")" + vbCrLf
            strRet = strRet + "Dim aGrid" + vbCrLf
            ' OK on the prompt takes every grid row; Cancel takes only the selected rows, whose
            ' indices come from the selection values.
            strRet = strRet + "If confirm(""Print All Rows?(Yes For All Rows, Cancel For Select Rows Only)"") = True Then" + vbCrLf
            strRet = strRet + "lRows = obj.getRowProperty(""count"")" + vbCrLf
            strRet = strRet + "ReDim aGrid(lRows - 1, lCols - 1)" + vbCrLf
            strRet = strRet + "For i = 0 To lRows - 1" + vbCrLf
            strRet = strRet + "If i <> 0 Then" + vbCrLf
            strRet = strRet + "For j = 0 To lCols - 1" + vbCrLf
            strRet = strRet + "aGrid(i, j) = obj.getDataProperty(""text"", i, j)" + vbCrLf
            strRet = strRet + "Next" + vbCrLf
            strRet = strRet + "Else" + vbCrLf
            strRet = strRet + "For j = 0 To lCols - 1" + vbCrLf
            strRet = strRet + "aGrid(i, j) = obj.getColumnProperty(""text"", j) & ""|!|"" & obj.getDataProperty(""text"", i, j)" + vbCrLf
            strRet = strRet + "Next" + vbCrLf
            strRet = strRet + "End If" + vbCrLf
            strRet = strRet + "Next" + vbCrLf
            strRet = strRet + "Else" + vbCrLf
            strRet = strRet + "Dim strIdxs" + vbCrLf
            strRet = strRet + "strIdxs = obj.getSelectionProperty(""values"")" + vbCrLf
            strRet = strRet + "lRows = SeperateGetCount(strIdxs)" + vbCrLf
            strRet = strRet + "ReDim aGrid(lRows - 1, lCols - 1)" + vbCrLf
            ' This loop is 1-based because SeperateGetItem is called with positions counted from
            ' 1, so the array index is shifted by one.
            strRet = strRet + "For i = 1 To lRows" + vbCrLf
            strRet = strRet + "If i <> 1 Then" + vbCrLf
            strRet = strRet + "For j = 0 To lCols - 1" + vbCrLf
            strRet = strRet + "aGrid(i - 1, j) = obj.getDataProperty(""text"", SeperateGetItem(strIdxs, i), j)" + vbCrLf
            strRet = strRet + "Next" + vbCrLf
            strRet = strRet + "Else" + vbCrLf
            strRet = strRet + "For j = 0 To lCols - 1" + vbCrLf
            strRet = strRet + "aGrid(i - 1, j) = obj.getColumnProperty(""text"", j) & ""|!|"" & obj.getDataProperty(""text"", SeperateGetItem(strIdxs, i), j)" + vbCrLf
            strRet = strRet + "Next" + vbCrLf
            strRet = strRet + "End If" + vbCrLf
            strRet = strRet + "Next" + vbCrLf
            strRet = strRet + "End If" + vbCrLf
            strRet = strRet + "If lRows < 1 Then" + vbCrLf
            strRet = strRet + "Exit Function" + vbCrLf
            strRet = strRet + "End If" + vbCrLf
            strRet = strRet + "Call MyReport.ClearData" + vbCrLf
            strRet = strRet + "MyReport.AddGridData (aGrid)" + vbCrLf
            strRet = strRet + "call MyReport.Show (lTempletIdx)" + vbCrLf
            strRet = strRet + "End Function" + vbCrLf
            strRet = strRet + "</SCRIPT>" + vbCrLf
            Return strRet
        End Function
        ''' <summary>
        ''' bUnLocked False adds the disabled attribute; the name, caption and click script are
        ''' inserted as they are into single-quoted attributes, and the name is used for both id and
        ''' name.
        ''' </summary>
        Private Function GetOneAddBtn(ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strClickFun As String, ByVal bUnLocked As Boolean) As String
            Dim strRet As String = ""
            Dim strCap As String = ""
            Dim strLocked As String = ""
            If Not bUnLocked Then
                strLocked = "disabled"
            End If
            strRet = strRet + "<INPUT class='LVBtnNormal' id='" + strBtnName + "'  onclick='" + strClickFun + "' type='button' value='" + strBtnCap + "' name='" + strBtnName + "' " + strLocked + ">" + vbCrLf
            Return strRet
        End Function
        Private Function GetParaString() As String
            Dim strRet As String = ""
            ' The item count is halved and passed through CInt, which rounds half to even, so 4 or
            ' 5 items give 2 pairs, while 3 items also give 2, the second pair reading items 3 and
            ' 4.
            For i As Integer = 1 To CInt(G_oSvc.SB_SeperateGetCount(m_strPara, ",") / 2)
                strRet = strRet + "data.setParameter('" + G_oSvc.SB_SeperateGetItem(m_strPara, i * 2 - 1, ",") + "', " + G_oSvc.SB_SeperateGetItem(m_strPara, i * 2, ",") + ");" + vbCrLf
            Next
            Return strRet
        End Function
        ''' <summary>
        ''' Parses fields of the form Caption(width/align) into the caption list and per-column CSS,
        ''' and always returns an empty string because its results land in the two fields. Both
        ''' fields are reset first, so each call replaces the previous header.
        ''' </summary>
        Private Function PricessHeaderString(ByVal strHeader As String) As String
            Dim strFieldId As String = ""
            Dim lIdx As Integer = 0
            Dim lTemp As Integer = 0
            Dim lPosL As Integer = 0
            Dim strField As String = ""
            Dim strColAlign As String = ".active-column-"
            Dim strWidthCss As String
            m_strHeaderCaption = ""
            m_strHeaderAlign = ""
            '.active-column-0 {width: 70px; background-color: red;}
            'analysis the strheader to search out width para and align para
            For idxCol As Integer = 1 To G_oSvc.SB_SeperateGetCount(strHeader, ",")
                strField = G_oSvc.SB_SeperateGetItem(strHeader, idxCol, ",")
                lTemp = InStr(strField, "(")
                If lTemp > 0 Then
                    ' Only the text before the first ( becomes the caption.
                    m_strHeaderCaption = m_strHeaderCaption & """" & Left(strField, lTemp - 1) & ""","
                    lPosL = lTemp
                    Dim strWA As String = Right(strField, Len(strField) - lPosL)
                    ' Drops the last character, which is expected to be the closing parenthesis,
                    ' leaving width/align.
                    strWA = Left(strWA, Len(strWA) - 1)
                    ' Width is divided by 15 and rounded: 1500 gives 100px, while 50 gives 3 and
                    ' hides the column; a missing width gives 0 through Val and also hides it.
                    Dim lWidth As Integer = CInt(Val(G_oSvc.SB_SeperateGetItem(strWA, 1, "/")) / 15)
                    Dim lAlign As Integer = CInt(Val(G_oSvc.SB_SeperateGetItem(strWA, 2, "/")))
                    If lWidth > 3 Then
                        strWidthCss = "width: " & Convert.ToString(lWidth) & "px;"
                    Else
                        strWidthCss = "display: none!important;"
                    End If
                    ' Alignment 0 adds no text-align, 1 right-aligns and 2 centres; any other
                    ' value emits no rule at all, so that column's width and hiding are lost as
                    ' well. Column classes are zero-based, so the first field becomes
                    ' .active-column-0.
                    Select Case lAlign
                        Case 0
                            m_strHeaderAlign = m_strHeaderAlign & strColAlign & Trim(CStr(idxCol - 1)) & "{" & strWidthCss & "}"
                        Case 2
                            m_strHeaderAlign = m_strHeaderAlign & strColAlign & Trim(CStr(idxCol - 1)) & "{text-align: center;" & strWidthCss & "}"
                        Case 1
                            m_strHeaderAlign = m_strHeaderAlign & strColAlign & Trim(CStr(idxCol - 1)) & "{text-align: right;" & strWidthCss & "}"
                    End Select
                Else
                    ' A field without parentheses keeps its whole text as the caption and gets no
                    ' CSS rule.
                    m_strHeaderCaption = m_strHeaderCaption & """" & strField & ""","
                End If
            Next
            If Len(m_strHeaderCaption) > 0 Then
                ' Removes the trailing comma left by the loop.
                m_strHeaderCaption = Left(m_strHeaderCaption, Len(m_strHeaderCaption) - 1)
            End If
            Return ""
        End Function

    End Class
End Namespace
