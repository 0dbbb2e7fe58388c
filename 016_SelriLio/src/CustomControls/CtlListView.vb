' Renders a server control that turns a configured form list into a table hosting a client-side
' AW.UI.Grid, with a toolbar of standard and configured buttons and a set of JavaScript and
' VBScript helpers. OnInit obtains the page service and fills the row cap and virtual mode from
' system values; the public properties and Add methods only store settings or append script
' snippets to string fields. Render then loads the list definition into oForm and writes the parts
' in a fixed order: the XML data island, the paging header, the style block, the grid script, the
' bottom bar and the helper functions. m_lNewUpdate is a bitmask shared by all of these:
' InitSysFormStdBtn and InitSysFormListBtn clear bits from it, and the button and script builders
' read it afterwards. Button markup carries two placeholder tokens that ProcessDisableBtn replaces
' with true or false once the row count is known.
Option Explicit On
Imports System.Web.UI.WebControls
Imports CalvoBex.SysConst
Imports ADODB
Imports System.Text
Imports System.Web.UI
Imports System.ComponentModel
Imports Fennoza.SysScript

Namespace CustomControls
    Public Class CtlListView
        Inherits CtlBase
        ''' <summary>
        ''' Page-level service assigned in OnInit. Every database query, caption lookup, system
        ''' value and debug log in this class goes through it, so code that runs before OnInit sees
        ''' Nothing here.
        ''' </summary>
        Private G_oSvc As CalvoBex.SysServer = Nothing '本地服务器端
        ''' <summary>
        ''' Token that GetOneAddBtn places in a button's abbrdisabled expression when the button
        ''' needs data. ProcessDisableBtn later replaces it with "true" when there are no rows to
        ''' act on, and with "false" otherwise.
        ''' </summary>
        Private Const conBtnNoDataLocked As String = "%<disabled>%"
        ''' <summary>
        ''' Token that GetOneAddBtn adds for privilege-locked buttons. ProcessDisableBtn resolves it
        ''' from bDisableUpdate, not from the button's own flag.
        ''' </summary>
        Private Const conBtnPrvLocked As String = "%<prvdisabled>%"
        Private Const conBtnEasyUIClass = "easyui-linkbutton"
        ''' <summary>
        ''' Holds the list definition. It gets the service in OnInit and is loaded by LoadQueryList
        ''' in Render or CvtFDNameToIdx. It supplies the fields, the row count, the XML rows and the
        ''' script fragments returned by GetParaString.
        ''' </summary>
        Private oForm As New CalvoBex.SysFormList

        ''' <summary>
        ''' Fills m_lMaxRow and m_lVirturalMode from system values only while they are still 0, so a
        ''' value already set from markup or code is kept. If no service is found, both stay 0: no
        ''' row cap, and the default branch of the virtual-mode switch.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)
            G_GetPageSvc(Me.Page, G_oSvc)
            oForm.SetService(G_oSvc)
            If G_oSvc Is Nothing = False Then
                If m_lMaxRow = 0 Then m_lMaxRow = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10101))
                If m_lVirturalMode = 0 Then m_lVirturalMode = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10100))
            End If
            Exit Sub
        End Sub

#Region "Public Property"
        ''' <summary>
        ''' Index of the list definition. Render writes nothing unless this is above 0 and
        ''' LoadQueryList succeeds. It also names the data island xmlDataListViewMy&lt;index&gt;
        ''' and, in multi-grid mode, is appended to the grid variable name.
        ''' </summary>
        Public Property FormIndex() As Integer
            Get
                Return m_lFormIndex
            End Get
            Set(ByVal Value As Integer)
                m_lFormIndex = Value
            End Set
        End Property

        ''' <summary>
        ''' Frame whose sibling form lists fill the extended search menu in GetSearchBtnMenuSubMenu.
        ''' The default -1 leaves that menu empty.
        ''' </summary>
        Public Property FrameIndex() As Integer '设计时用
            Get
                Return m_lFrameIndex
            End Get
            Set(ByVal Value As Integer)
                m_lFrameIndex = Value
            End Set
        End Property

        ''' <summary>
        ''' Pixel height written into the grid's CSS rule when IsAutoHeight is False. The
        ''' constructor sets it to 370.
        ''' </summary>
        Public Property FormHeight() As Integer
            Get
                Return m_lFormHeight
            End Get
            Set(ByVal Value As Integer)
                m_lFormHeight = Value
            End Set
        End Property

        ''' <summary>
        ''' Passed to GetXMLList, caps the count given to setRowCount and sets m_bOverFlow when the
        ''' list returns more rows. OnInit fills it from a system value when it is still 0.
        ''' </summary>
        Public Property MaxRow() As Integer '最大行数，0为不限。
            Get
                Return m_lMaxRow
            End Get
            Set(ByVal Value As Integer)
                m_lMaxRow = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads as True when bit 32 (simple search) or bit 32768 (extended search menu) is set.
        ''' Setting True sets only bit 32. Setting False clears bits 32, 64 and 128, which hides
        ''' search, print and direct print, but leaves 32768, so the getter can still return True.
        ''' The default mask has 32 set, so a new control starts in paging mode.
        ''' </summary>
        Public Property IsPage() As Boolean
            Get
                If (m_lNewUpdate And 32) > 0 Or (m_lNewUpdate And 32768) > 0 Then Return True Else Return False
            End Get
            Set(ByVal Value As Boolean)
                If Value = True Then
                    m_lNewUpdate = (m_lNewUpdate Or 32)
                Else
                    m_lNewUpdate = (m_lNewUpdate And (Not 32))
                    m_lNewUpdate = (m_lNewUpdate And (Not 64))
                    m_lNewUpdate = (m_lNewUpdate And (Not 128))
                End If
            End Set
        End Property

        ''' <summary>
        ''' In multi-grid mode Render appends FormIndex to the grid variable name and skips the
        ''' global helper functions. The snippet builders append FormIndex themselves, so set this
        ''' and FormIndex before calling ToolTipFun, ImageColAdd or the color methods.
        ''' </summary>
        Public Property IsMultiGrid() As Boolean
            Get
                Return m_bMultiGrid
            End Get
            Set(ByVal Value As Boolean)
                m_bMultiGrid = Value
            End Set
        End Property

        ''' <summary>
        ''' Chooses 'multi-row' over 'single-row' selection. It is ignored when cell mode or check
        ''' boxes are on.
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
        ''' Starts the grid in 'single-cell' selection and adds a CELL-mode checkbox. The checkbox's
        ''' OnCellMode script switches back to the row mode that matches IsMultiSel.
        ''' </summary>
        Public Property IsCellMode() As Boolean
            Get
                Return m_bCellMode
            End Get
            Set(ByVal Value As Boolean)
                m_bCellMode = Value
            End Set
        End Property

        ''' <summary>
        ''' Forwarded as the last argument of oForm.GetXMLList when the data island is built.
        ''' </summary>
        Public Property IsWithQryPrv() As Boolean
            Get
                Return m_bWithQryPrv
            End Get
            Set(ByVal Value As Boolean)
                m_bWithQryPrv = Value
            End Set
        End Property

        Public Property AttSQL() As String
            Get
                Return m_strAttSQL
            End Get
            Set(ByVal Value As String)
                m_strAttSQL = Value
            End Set
        End Property

        ''' <summary>
        ''' JavaScript body for a function(row) that supplies each row's background.
        ''' GetGridHTMLScriptExe wires it through defineRowProperty and the row template.
        ''' </summary>
        Public Property ColorFunBack() As String
            Get
                Return m_strColorFunBack
            End Get
            Set(ByVal Value As String)
                m_strColorFunBack = Value
            End Set
        End Property

        ''' <summary>
        ''' Background of the selected row. An empty value switches to the alternative rule with
        ''' black text instead of blue.
        ''' </summary>
        Public Property ColorSelector() As String '选中行的颜色
            Get
                Return m_strColorSelector
            End Get
            Set(ByVal Value As String)
                m_strColorSelector = Value
            End Set
        End Property

        ''' <summary>
        ''' CSS declarations for .aw-item-text. When empty at render time, system value 10102 is
        ''' used, and failing that an 11px Arial rule. The resolved value is stored back into the
        ''' field.
        ''' </summary>
        Public Property FontStyleHeader() As String
            Get
                Return m_strFontHeader
            End Get
            Set(ByVal Value As String)
                m_strFontHeader = Value
            End Set
        End Property

        ''' <summary>
        ''' CSS declarations for grid cells. When empty at render time, system value 10103 is used,
        ''' and failing that a 12px Arial rule. The resolved value is stored back.
        ''' </summary>
        Public Property FontStyleText() As String
            Get
                Return m_strFontText
            End Get
            Set(ByVal Value As String)
                m_strFontText = Value
            End Set
        End Property

        ''' <summary>
        ''' Script appended into the grid script by GetGridHTMLScriptFooter, after the footer setup
        ''' and before check box handling.
        ''' </summary>
        Public Property RooterScript() As String
            Get
                Return m_strRooterScript
            End Get
            Set(ByVal Value As String)
                m_strRooterScript = Value
            End Set
        End Property

        ''' <summary>
        ''' When above 0, emitted as setHeaderHeight on the grid. 0 keeps the grid's default.
        ''' </summary>
        Public Property HeightHeader() As Integer
            Get
                Return m_lHeightHeader
            End Get
            Set(ByVal Value As Integer)
                m_lHeightHeader = Value
            End Set
        End Property

        ''' <summary>
        ''' When above 0, used both as a CSS height and line-height for .aw-grid-row and as
        ''' setRowHeight on the grid.
        ''' </summary>
        Public Property HeightRow() As Integer
            Get
                Return m_lHeightRow
            End Get
            Set(ByVal Value As Integer)
                m_lHeightRow = Value
            End Set
        End Property

        ''' <summary>
        ''' When 0 or more, InitSysFormListBtn keeps only button rows whose MatchIdx equals it or is
        ''' -1. The default -1 applies no filter.
        ''' </summary>
        Public Property MatchIdx() As Integer
            Get
                Return m_lMatchIdx
            End Get
            Set(ByVal Value As Integer)
                m_lMatchIdx = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter only ever sets disable flags and never clears them. Assigning a weaker
        ''' privilege after a stronger one re-enables nothing. PrvFormOpPrvNone also turns Running
        ''' off, so no data island or edit handlers are produced.
        ''' </summary>
        Public Property FormPrv() As Integer
            Get
                Return m_lListPrv
            End Get
            Set(ByVal Value As Integer)
                m_lListPrv = Value
                Select Case m_lListPrv
                    Case PrvFormOperatorConstants.PrvFormOpPrvQuery
                    Case PrvFormOperatorConstants.PrvFormOpPrvNew
                        bDisableDelete = True
                    Case PrvFormOperatorConstants.PrvFormOpPrvNone
                        bPrvAllDisable = True
                        m_bRunning = False
                    Case PrvFormOperatorConstants.PrvFormOpPrvRead
                        bDisableUpdate = True
                        bDisableDelete = True
                        bDisableNew = True
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Copies FormIndex into oForm before reading, so the privilege condition matches the list
        ''' currently configured even if Render has not loaded it yet.
        ''' </summary>
        Public ReadOnly Property ListPrvAttSQL() As String
            Get
                oForm.FormIndex = m_lFormIndex
                Return oForm.ListPrvAttSQL
            End Get
        End Property

        ''' <summary>
        ''' Raw button bitmask, as used by the builders: 2 New, 4 Update, 16 Delete, 32 Search, 64
        ''' Print, 128 Direct print, 256 Refresh, 512 Excel, 32768 extended search menu. Bits 4 and
        ''' 8 together with IsDblClickEvent also gate the double-click edit handler.
        ''' </summary>
        Public Property DoNewUpdate() As Integer '增 删 改  查 打 刷新 都组合了的值 
            Get
                Return m_lNewUpdate
            End Get
            Set(ByVal Value As Integer)
                m_lNewUpdate = Value
            End Set
        End Property

        ''' <summary>
        ''' Count of columns pinned on the left through setFixedLeft. The default is 1; 0 emits no
        ''' call.
        ''' </summary>
        Public Property FixColLeft() As Integer '左边特定列
            Get
                Return m_lFixColLeft
            End Get
            Set(ByVal Value As Integer)
                m_lFixColLeft = Value
            End Set
        End Property

        ''' <summary>
        ''' Count of columns pinned on the right through setFixedRight. 0, the default, emits no
        ''' call.
        ''' </summary>
        Public Property FixColRight() As Integer '右边特定列
            Get
                Return m_lFixColRight
            End Get
            Set(ByVal Value As Integer)
                m_lFixColRight = Value
            End Set
        End Property


        ''' <summary>
        ''' Template index handed to DoOpPrtDir by the direct-print button (bit 128).
        ''' </summary>
        Public Property PrtTempletIdx() As Integer  '打印索引
            Get
                Return m_lPrtTempletIdx
            End Get
            Set(ByVal Value As Integer)
                m_lPrtTempletIdx = Value
            End Set
        End Property

        ''' <summary>
        ''' When False, the data island and row edit handlers are skipped, and ProcessDisableBtn
        ''' resolves the no-data token to "true" in local data mode.
        ''' </summary>
        Public Property Running() As Boolean '是否运行状态
            Get
                Return m_bRunning
            End Get
            Set(ByVal Value As Boolean)
                m_bRunning = Value
            End Set
        End Property

        ''' <summary>
        ''' 1 always turns the grid's virtual mode off and 2 leaves the grid default. Any other
        ''' value turns it off only when the row count is above 0 and below system value 10099, or
        ''' 100 when that value is not positive.
        ''' </summary>
        Public Property VirturalMode() As Integer '虚模式
            Get
                Return m_lVirturalMode
            End Get
            Set(ByVal Value As Integer)
                m_lVirturalMode = Value
            End Set
        End Property

        ''' <summary>
        ''' Switches RefreshData from reloading or submitting the page to clicking the IDCtlReload
        ''' element.
        ''' </summary>
        Public Property IsDialog() As Boolean
            Get
                Return m_bDialog
            End Get
            Set(ByVal Value As Boolean)
                m_bDialog = Value
            End Set
        End Property

        ''' <summary>
        ''' Adds the double-click and Enter edit handlers even when bits 4 and 8 are both clear.
        ''' Rows must still exist.
        ''' </summary>
        Public Property IsDblClickEvent() As Boolean
            Get
                Return m_bDblClickEvent
            End Get
            Set(ByVal Value As Boolean)
                m_bDblClickEvent = Value
            End Set
        End Property

        ''' <summary>
        ''' When set and oForm has no privilege condition, GetGridHTMLXML writes an empty data
        ''' island and a red notice instead of the rows.
        ''' </summary>
        Public Property IsMustPrvQry() As Boolean
            Get
                Return m_bMustPrvQry
            End Get
            Set(ByVal Value As Boolean)
                m_bMustPrvQry = Value
            End Set
        End Property

        ''' <summary>
        ''' Puts the grid into 'multi-row-marker' mode with a header checkbox and makes column 0
        ''' visible at 20px by rewriting its style. It also shifts Excel column formats one column
        ''' right and suppresses the initial first-row selection.
        ''' </summary>
        Public Property IsCheckBox() As Boolean
            Get
                Return m_bCheckBox
            End Get
            Set(ByVal Value As Boolean)
                m_bCheckBox = Value
            End Set
        End Property

        ''' <summary>
        ''' Drops the fixed pixel height from the CSS, sets the grid's height and width to 100%, and
        ''' adds spacer rows under the bottom bar.
        ''' </summary>
        Public Property IsAutoHeight() As Boolean '自动调整高度
            Get
                Return m_bAutoHeight
            End Get
            Set(ByVal Value As Boolean)
                m_bAutoHeight = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting True goes through FormPrv with read privilege and sets all three disable flags.
        ''' Setting False only stores the field and does not undo earlier flags.
        ''' </summary>
        Public Property Locked() As Boolean
            Get
                Return m_bLocked
            End Get
            Set(ByVal Value As Boolean)
                m_bLocked = Value
                If Value Then
                    FormPrv = PrvFormOperatorConstants.PrvFormOpPrvRead
                    bDisableUpdate = True
                    bDisableDelete = True
                    bDisableNew = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' 0 binds the grid to the embedded XML island. Any other value skips that binding, always
        ''' shows the selector, and leaves no-data buttons enabled.
        ''' </summary>
        Public Property ReqDataType() As Integer '是否异步获取数据
            Get
                Return m_lReqDataType
            End Get
            Set(ByVal Value As Integer)
                m_lReqDataType = Value
            End Set
        End Property
        ''' <summary>
        ''' Page that LVDataShow requests rows from. The query string carries XMLHeader=0, the list
        ''' index, the base64-encoded condition and a request counter.
        ''' </summary>
        Public Property ReqDataURL() As String '如果异步获取数据，数服务器端获取数据的页面URL
            Get
                Return m_strReqDataURL
            End Get
            Set(ByVal Value As String)
                m_strReqDataURL = Value
            End Set
        End Property
        ''' <summary>
        ''' The same ten-slot array is passed to ConvertListViewPara and SysScript.Running when
        ''' button rows are processed. Scripts can therefore read and fill values that outlive a
        ''' single button.
        ''' </summary>
        Public ReadOnly Property BtnPara '为控制Server端获取按钮是否隐藏需要的参数
            Get
                Return m_ArrPara
            End Get
        End Property
#End Region

#Region "Public Methods"
        ''' <summary>
        ''' Appends a setCellTooltip call that GetGridHTMLScriptExe emits after the color and image
        ''' snippets. Calls accumulate, so each one adds another tooltip function.
        ''' </summary>
        Public Sub ToolTipFun(ByVal strFun As String)
            If m_bMultiGrid Then
                m_strToolTipFun = m_strToolTipFun & m_strGridObjeName & m_lFormIndex.ToString & ".setCellTooltip(" & strFun & ");"
            Else
                m_strToolTipFun = m_strToolTipFun & m_strGridObjeName & ".setCellTooltip(" & strFun & ");"
            End If
        End Sub

        ''' <summary>
        ''' Sets the ImageText template on column lCol and routes cell clicks to OnImageClick. Each
        ''' call reassigns the same onCellClicked handler. The last non-empty strFun becomes the
        ''' single argument of setCellImage.
        ''' </summary>
        Public Sub ImageColAdd(ByVal lCol As Integer, ByVal strFun As String)
            If m_bMultiGrid Then
                m_strImageCol = m_strImageCol & m_strGridObjeName & m_lFormIndex.ToString & ".setCellTemplate(new AW.Templates.ImageText," & lCol.ToString & ");"
                m_strImageCol = m_strImageCol & m_strGridObjeName & m_lFormIndex.ToString & ".onCellClicked=function(event, col, row){OnImageClick(col,row);};"
            Else
                m_strImageCol = m_strImageCol & m_strGridObjeName & ".setCellTemplate(new AW.Templates.ImageText," & lCol.ToString & ");"
                m_strImageCol = m_strImageCol & m_strGridObjeName & ".onCellClicked=function(event, col, row){OnImageClick(col,row);};"
            End If
            If strFun.Length > 0 Then m_strImageFun = strFun
        End Sub

        ''' <summary>
        ''' Appends a script that gives column lCol's header box the background strColor. The
        ''' snippet is emitted after the cell color functions.
        ''' </summary>
        Public Sub ColorFunHeaderAdd(ByVal lCol As Integer, ByVal lColorType As Integer, ByVal strColor As String) '0背景，1前景
            If m_bMultiGrid Then
                m_strColorHeader = m_strColorHeader & m_strGridObjeName & m_lFormIndex.ToString & ".getHeaderTemplate(" & lCol.ToString & ").getContent('box').setStyle('background','" & strColor & "');"
            Else
                m_strColorHeader = m_strColorHeader & m_strGridObjeName & ".getHeaderTemplate(" & lCol.ToString & ").getContent('box').setStyle('background','" & strColor & "');"
            End If
        End Sub

        ''' <summary>
        ''' Appends the style function built by GetColorFun. Several calls on the same column are
        ''' all emitted in order.
        ''' </summary>
        Public Sub ColorFunCellAdd(ByVal lCol As Integer, ByVal lColorType As Integer, ByVal strFun As String)
            m_strColorFunText = m_strColorFunText & GetColorFun(lCol, lColorType, strFun)
        End Sub

        ''' <summary>
        ''' Builds a template style function that runs strFun with row bound to the cell's row.
        ''' Example: single grid, lCol 3, lColorType 1 yields
        ''' obj.getCellTemplate(3).setStyle('color', function(){ var row =
        ''' this.$1;&lt;strFun&gt;});. strFun must return the color itself.
        ''' </summary>
        Private Function GetColorFun(ByVal lCol As Integer, ByVal lColorType As Integer, ByVal strFun As String) As String
            Dim strRet As String
            Dim strColor As String
            If lColorType = 0 Then strColor = "background" Else strColor = "color"
            If m_bMultiGrid Then
                strRet = m_strGridObjeName & CType(m_lFormIndex, String) & ".getCellTemplate(" & lCol.ToString & ").setStyle(" & "'" & strColor & "'" & ", function(){ "
            Else
                strRet = m_strGridObjeName & ".getCellTemplate(" & lCol.ToString & ").setStyle(" & "'" & strColor & "'" & ", function(){ "
            End If
            strRet = strRet & "var row = this.$1;"
            strRet = strRet & strFun
            strRet = strRet & "});"

            Return strRet
        End Function

        ''' <summary>
        ''' Forwards to the full overload with no access key and no icon.
        ''' </summary>
        Public Function AddBtn(ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strClickFun As String, ByVal bNoDataEnable As Boolean, Optional ByVal lWidth As Integer = 50, Optional ByVal bPrvLocked As Boolean = True) As Boolean
            Return AddBtn(strBtnName, strBtnCap, "", "", strClickFun, bNoDataEnable, lWidth, bPrvLocked)
        End Function

        ''' <summary>
        ''' Returns False and adds nothing when GetAWErrorValue gives 5. Otherwise it appends the
        ''' button to m_strAddBtn, which is rendered in the bottom bar after ProcessDisableBtn.
        ''' bNoDataEnable True keeps the button usable on an empty grid; bPrvLocked adds the
        ''' privilege token.
        ''' </summary>
        Public Function AddBtn(ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strAccessKey As String, ByVal strIconCss As String, ByVal strClickFun As String, ByVal bNoDataEnable As Boolean, Optional ByVal lWidth As Integer = 50, Optional ByVal bPrvLocked As Boolean = True) As Boolean

            If GetAWErrorValue(G_oSvc) = 5 Then
                Return False
            End If
            If lWidth = 0 Then lWidth = 50
            m_strAddBtn = m_strAddBtn & GetOneAddBtn(strBtnName, strBtnCap, strAccessKey, strIconCss, strClickFun, bNoDataEnable, bPrvLocked)
            Return True
        End Function
        ''' <summary>
        ''' Adds a drop-down menu button of fixed 70px width. strSubItems is a comma list of
        ''' value,caption pairs, and strClickFun is called with the clicked item's value.
        ''' </summary>
        Public Function AddBtnMenu(ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strClickFun As String, ByVal strSubItems As String, ByVal bNoDataEnable As Boolean, Optional ByVal bPrvLocked As Boolean = True, Optional ByVal bDropDown As Boolean = True) As Boolean
            m_strAddBtn = m_strAddBtn & GetOneAddBtnMenu(strBtnName, strBtnCap, strClickFun, strSubItems, bNoDataEnable, 70, bPrvLocked, bDropDown)
            Return True
        End Function

        ''' <summary>
        ''' Loads the list definition on demand when no fields are known yet. It matches BaseField
        ''' case-insensitively first, then the text of DBFieldIndex. Example: "12" returns the first
        ''' field whose BaseField is "12" if any, else the first with DBFieldIndex 12, else -1.
        ''' </summary>
        Public Function CvtFDNameToIdx(ByVal strFieldName As String) As Integer
            If oForm.FieldCount = 0 Then
                If m_lFormIndex > 0 And oForm.LoadQueryList(m_lFormIndex, True) = True Then
                End If
            End If
            strFieldName = strFieldName.ToLower
            Dim i As Integer
            For i = 0 To oForm.FieldCount - 1
                If oForm.Fields(i).BaseField.ToLower = strFieldName Then Return i
            Next
            For i = 0 To oForm.FieldCount - 1
                If oForm.Fields(i).DBFieldIndex.ToString = strFieldName Then Return i
            Next
            Return -1
        End Function

#End Region

        ''' <summary>
        ''' Errors are logged through G_oSvc, which is still Nothing while the constructor runs.
        ''' </summary>
        Public Sub New()
            On Error GoTo L0
            m_lFormIndex = 0
            m_lFormHeight = 370
            m_bMultiSel = False
            m_strAttSQL = ""
            Exit Sub
L0:
            G_oSvc.Sys_WriteDebug("CtlListView New", ErrorToString)
        End Sub

#Region "Private"
        Private m_bLocked As Boolean = False '锁定不可用编辑
        Private m_lFormIndex As Integer
        Private m_lFormHeight As Integer
        Private m_lFrameIndex As Integer = -1
        Private m_strAttSQL As String
        Private m_bMultiSel As Boolean
        Private m_bCellMode As Boolean = False
        Private m_lPrtTempletIdx As Integer = 0
        Private m_strAddBtn As String = ""
        Private m_lListPrv As PrvFormOperatorConstants = PrvFormOperatorConstants.PrvFormOpPrvQuery
        ''' <summary>
        ''' &amp;HFFFF7FFF sets every bit except 32768, so all standard buttons and the simple
        ''' search start enabled and the extended search menu starts disabled. As an Integer the
        ''' value is negative.
        ''' </summary>
        Private m_lNewUpdate As Integer = &HFFFF7FFF '  增 删 改  查 打 刷新 都
        Private m_bMustPrvQry As Boolean = False
        Private m_bDblClickEvent As Boolean
        Private m_bRunning As Boolean = True
        Private m_strRooterScript As String = ""
        Private m_bAutoHeight As Boolean = False
        Private m_bWithQryPrv As Boolean = True
        Private m_bDialog As Boolean = False
        Private m_lVirturalMode As Integer = 0
        ''' <summary>
        ''' Base name of the client grid variable and element id. The generated helpers default to a
        ''' global obj, so they fit the single-grid case.
        ''' </summary>
        Private m_strGridObjeName As String = "obj"
        Private m_bMultiGrid As Boolean = False
        Private m_lMaxRow As Integer = 0
        ''' <summary>
        ''' Set by GetGridHTMLXML when more rows exist than MaxRow. It is read afterwards by the
        ''' header to show the over-rows notice.
        ''' </summary>
        Private m_bOverFlow As Boolean = False
        Private m_lShowMSGType As Integer = 0
        Private m_strColorFunBack As String = ""
        Private m_strColorFunText As String = ""
        Private m_strColorHeader As String = ""
        Private m_strImageCol As String = ""
        Private m_strImageFun As String = ""
        Private m_lHeightHeader As Integer = 0
        Private m_lHeightRow As Integer = 0
        Private m_lMatchIdx As Integer = -1
        Private m_strToolTipFun As String = ""
        ''' <summary>
        ''' Selected-row color used by the global .aw-rows-selected rule.
        ''' </summary>
        Private m_strColorSelector As String = "#FFFF66"
        ''' <summary>
        ''' Pins one left column by default, which keeps the first column in view while scrolling
        ''' horizontally.
        ''' </summary>
        Private m_lFixColLeft As Integer = 1
        Private m_lFixColRight As Integer = 0
        Private m_strFontHeader As String = ""
        Private m_strFontText As String = ""
        Private m_bCheckBox As Boolean = False
        ''' <summary>
        ''' When True, GetOneAddBtn ends every button's abbrdisabled expression with "|| true", and
        ''' the menu builders add a disabled attribute.
        ''' </summary>
        Private bPrvAllDisable As String = False '执行时所有按钮都禁止
        ''' <summary>
        ''' Besides hiding Update, this drives the privilege token in ProcessDisableBtn for every
        ''' button and disables menu buttons.
        ''' </summary>
        Private bDisableUpdate As String = False '是否disable Updat
        Private bDisableDelete As String = False '是否disable Delete
        Private bDisableNew As Boolean = False '是否disable New
        Private m_lReqDataType As Integer = 0
        Private m_strReqDataURL As String = "../SysBase/SysData/GetDataFormList.aspx"
        ''' <summary>
        ''' Custom client function names read from SysFormListBtn rows of types 1, 2, 4 and 6. When
        ''' non-empty they replace DoOpNew, DoOpEdit, DoOpDel and DoOpPrint in GetStandarBtn.
        ''' </summary>
        Private strSettingFunNew As String = ""
        Private strSettingFunUpdate As String = ""
        Private strSettingFunDelete As String = ""
        Private strSettingFunPrint As String = ""

        ''' <summary>
        ''' Ten slots (0 to 9), exposed through BtnPara and passed by reference into script
        ''' conversion and execution.
        ''' </summary>
        Private m_ArrPara(9) As Object

        ''' <summary>
        ''' Writes nothing unless the list definition loads. Any runtime error jumps to the logging
        ''' handler, leaving whatever was already written in the output.
        ''' </summary>
        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
            Dim strHead As String = ""
            Dim strBottom As String = ""
            On Error GoTo L0
            If (m_lFormIndex > 0 And oForm.LoadQueryList(m_lFormIndex, True) = True) Then '有时在这个时候因systemerror中止写入到数据库，则主表和自表就差了一个记录.
                ' Runs on each Render, so the suffix is appended to the name once per render pass.
                If m_bMultiGrid Then m_strGridObjeName = m_strGridObjeName & CType(m_lFormIndex, String)
                ' Must come before any button HTML, because it clears bits in m_lNewUpdate that
                ' GetStandarBtn and the script builder read.
                InitSysFormStdBtn()
                writer.Write("<table width='100%' bgcolor='#eef7ff' height='100%' cellSpacing='0' cellPadding='0' border='0'>")
                If m_bRunning Then
                    writer.Write("<TR><TD>")
                    ' Writing the data island first also sets m_bOverFlow and the row count that
                    ' the header and scripts rely on.
                    GetGridHTMLXML(writer)
                    writer.Write("</TD></TR>")
                End If
                ' Header with search, row count and standard buttons appears only in paging mode
                ' (bit 32 or 32768).
                If (m_lNewUpdate And 32) <> 0 Or (m_lNewUpdate And 32768) <> 0 Then
                    writer.Write("<TR><TD>")
                    writer.Write(GetGridHTMLHead)
                    writer.Write("</TD></TR>")
                End If
                ' The style block goes before the script so the #id rules exist when
                ' document.write inserts the grid.
                writer.Write(GetGridHTMLStyle)
                writer.Write("<TR height='100%'><TD width='100%'>")
                writer.Write(GetGridHTMLScriptExe)
                writer.Write("</TD></TR>")
                ' Paging mode puts custom buttons and the row count in the bottom bar. Otherwise
                ' the bottom bar holds both the custom and the standard buttons.
                If (m_lNewUpdate And 32) <> 0 Or (m_lNewUpdate And 32768) <> 0 Then
                    strBottom = GetGridHTMLBottomPage()
                    If strBottom.Length > 0 Then
                        writer.Write("<TR><TD>")
                        writer.Write(strBottom)
                        writer.Write("</TD></TR>")
                        If m_bAutoHeight Then writer.Write("<TR height=5><TD></TD></TR>")
                    End If
                Else
                    strBottom = GetGridHTMLBottomBtn()
                    If strBottom.Length > 0 Then
                        writer.Write("<TR><TD>")
                        writer.Write(strBottom)
                        writer.Write("</TD></TR>")
                        If m_bAutoHeight Then writer.Write("<TR><TD></TD></TR>")
                    End If
                End If
                writer.Write("</TABLE>")
                ' Helpers are emitted only in single-grid mode; they all fall back to the global
                ' obj when no grid is passed.
                If m_bMultiGrid = False Then writer.Write(GetGridHTMLScriptFun)
            End If
            Exit Sub
L0:
            G_oSvc.Sys_WriteDebug("CtlListView Render", "FormList=" & m_lFormIndex.ToString & " " & ErrorToString)
        End Sub

#Region "按钮部分"

        ''' <summary>
        ''' Builds the paging header: search buttons and the row count on the left, the over-rows
        ''' notice, then the standard buttons. A hidden txtListQry field carries the base64 of
        ''' AttSQL plus the privilege condition with the posted form. It runs before
        ''' InitSysFormListBtn, so custom function names from button rows are not yet set here.
        ''' </summary>
        Private Function GetGridHTMLHead() As String
            Dim sb As New System.Text.StringBuilder("")
            sb.Append("<div>")
                sb.Append("<table width ='100%' height=25 bgcolor='#eef7ff'>")
                    sb.Append("<TR>")
                        ' A 10px spacer cell is added only when simple search is on.
                        If (m_lNewUpdate And 32) <> 0 Then sb.Append("<TD width =10></TD>")
                        sb.Append("<TD align ='left'>")
                            sb.Append(GetGridHTMLPageRowCount(True))
                            If m_bOverFlow Then sb.Append(GetGridHTMLOverRows)
                        sb.Append("</TD>")
                        sb.Append(ProcessDisableBtn(GetStandarBtn(False)))
                        sb.Append("<TD width ='20'><input type='hidden' name='txtListQry' id='txtListQry' value='" & G_oSvc.SB_Base64Encode(Me.m_strAttSQL & " " & oForm.ListPrvAttSQL) & "'/></TD>")

                    sb.Append("</TR>")
                sb.Append("</table>")
            sb.Append("</div>")

            Return sb.ToString
        End Function

        ''' <summary>
        ''' Combines AddBtn markup with the configured SysFormListBtn buttons and puts the row count
        ''' on the right. It returns an empty string when there are no such buttons, and Render then
        ''' writes no bottom row.
        ''' </summary>
        Private Function GetGridHTMLBottomPage() As String
            Dim sb As New System.Text.StringBuilder("")
            Dim strBtn As String
            strBtn = ProcessDisableBtn(m_strAddBtn & InitSysFormListBtn)
            If strBtn.Length > 0 Then
                sb.Append("<div>")
                sb.Append("<table width ='100%' height=25 bgcolor='#eef7ff'>")
                sb.Append("<TR>")
                sb.Append("<TD width =20>")
                sb.Append("</TD>")
                sb.Append("<TD align ='left'>")
                sb.Append(strBtn)
                sb.Append("</TD>")
                sb.Append("<TD align='right'>")
                sb.Append(GetGridHTMLPageRowCount(False))
                sb.Append("</TD>")
                sb.Append("</TR>")
                sb.Append("</table>")
                sb.Append("</div>")
            End If

            Return sb.ToString
        End Function

        ''' <summary>
        ''' InitSysFormListBtn runs before GetStandarBtn here, so custom function names and bits
        ''' cleared by hidden rows already apply to the standard buttons. The bar is skipped only
        ''' when there are no custom buttons and the mask is exactly 1. Errors are logged and yield
        ''' an empty bar.
        ''' </summary>
        Private Function GetGridHTMLBottomBtn() As String
            Dim strRet As String = ""
            Dim strBtn As String
            Dim strStdBtn As String
            Try
                strBtn = ProcessDisableBtn(m_strAddBtn & InitSysFormListBtn)
                strStdBtn = ProcessDisableBtn(GetStandarBtn(False))
                If strBtn.Length > 0 Or m_lNewUpdate <> 1 Then
                    strRet = "<div><table width ='100%' height=25 bgcolor='#eef7ff'><TR><TD width =20></TD><TD align ='left'>" & strBtn & "</TD><TD align='right'>" & strStdBtn & "</TD><TD width ='20'></TD></TR></table></div>"
                End If
            Catch ex As Exception
                G_oSvc.Sys_WriteDebug("GetGridHTMLBottomBtn", "FormList=" & m_lFormIndex.ToString & " " & ex.Message)
            End Try

            Return strRet
        End Function

        ''' <summary>
        ''' Builds one table cell of standard buttons in a fixed order: Refresh, New, Update,
        ''' Delete, Print, Direct print, Excel. Each is gated by its bit in m_lNewUpdate. Captions
        ''' come as "caption,title" pairs from two caption ids.
        ''' </summary>
        Private Function GetStandarBtn(ByVal bAlignLeft As Boolean) As String
            Dim sb As New System.Text.StringBuilder("")
            Dim strBtn As String = ""


            If bAlignLeft Then sb.Append("<TD align='left'>") Else sb.Append("<TD align='right'>")

            ' The cell-mode toggle script refers to the global obj, so it targets the single-grid
            ' variable.
            If m_bCellMode Then
                sb.Append("<INPUT id='ChkCellMode' type='checkbox' checked='true' onclick=""OnCellMode(this.document.all('ChkCellMode').checked)""><font style='FONT-WEIGHT:bold; COLOR:#ff0097'>CELL模式</font>&nbsp;&nbsp;&nbsp;")
                If m_bMultiSel Then
                    sb.Append("<script>function OnCellMode(bChk){if(bChk)obj.setSelectionMode('single-cell');else obj.setSelectionMode('multi-row');}</script>")
                Else
                    sb.Append("<script>function OnCellMode(bChk){if(bChk)obj.setSelectionMode('single-cell');else obj.setSelectionMode('single-row');}</script>")
                End If
            End If

            ' Refresh is created as usable without rows and without the privilege token, so only
            ' bPrvAllDisable can lock it.
            If (m_lNewUpdate And 256) <> 0 Then strBtn = GetOneAddBtn("BtnRefresh", G_oSvc.DB_GetFieldCaption(7004038) & "," & G_oSvc.DB_GetFieldCaption(7004039), "R", CtlButton.EButtonIcon.Reload.ToString, "RefreshData()", True, False)
            If (m_lNewUpdate And 2) <> 0 Then
                If strSettingFunNew.Length = 0 Then
                    ' New carries the no-data token. bDisableNew only decides whether the
                    ' privilege token is added, and ProcessDisableBtn resolves that token from
                    ' bDisableUpdate.
                    strBtn = strBtn & GetOneAddBtn("BtnNew", G_oSvc.DB_GetFieldCaption(7004000) & "," & G_oSvc.DB_GetFieldCaption(7004001), "A", CtlButton.EButtonIcon.Add.ToString, ConvertGridJSFuntion(m_bMultiGrid, "", Me.oForm.FormIndex, "DoOpNew", 0), False, bDisableNew)
                Else
                    strBtn = strBtn & GetOneAddBtn("BtnNew", G_oSvc.DB_GetFieldCaption(7004000) & "," & G_oSvc.DB_GetFieldCaption(7004001), "A", CtlButton.EButtonIcon.Add.ToString, ConvertGridJSFuntion(m_bMultiGrid, "", Me.oForm.FormIndex, strSettingFunNew, 0), False, bDisableNew)
                End If
            End If

            ' With bDisableUpdate set, the whole block is skipped, so read-only lists get no
            ' Update button instead of a disabled one.
            If (m_lNewUpdate And 4) <> 0 AndAlso (Not CBool(bDisableUpdate)) Then
                If strSettingFunUpdate.Length = 0 Then
                    strBtn = strBtn & GetOneAddBtn("BtnUpdate", G_oSvc.DB_GetFieldCaption(7004020) & "," & G_oSvc.DB_GetFieldCaption(7004021), "U", CtlButton.EButtonIcon.Edit.ToString, ConvertGridJSFuntion(m_bMultiGrid, "0", Me.oForm.FormIndex, "DoOpEdit", 0), False, bDisableUpdate)
                Else
                    strBtn = strBtn & GetOneAddBtn("BtnUpdate", G_oSvc.DB_GetFieldCaption(7004020) & "," & G_oSvc.DB_GetFieldCaption(7004021), "U", CtlButton.EButtonIcon.Edit.ToString, ConvertGridJSFuntion(m_bMultiGrid, "0", Me.oForm.FormIndex, strSettingFunUpdate, 0), False, False)
                End If
            End If

            If (m_lNewUpdate And 16) <> 0 Then
                If strSettingFunDelete.Length = 0 Then
                    strBtn = strBtn & GetOneAddBtn("BtnDel", G_oSvc.DB_GetFieldCaption(7004016) & "," & G_oSvc.DB_GetFieldCaption(7004017), "D", CtlButton.EButtonIcon.Remove.ToString, ConvertGridJSFuntion(m_bMultiGrid, "", Me.oForm.FormIndex, "DoOpDel", 0), False, bDisableDelete)
                Else
                    strBtn = strBtn & GetOneAddBtn("BtnDel", G_oSvc.DB_GetFieldCaption(7004016) & "," & G_oSvc.DB_GetFieldCaption(7004017), "D", CtlButton.EButtonIcon.Remove.ToString, ConvertGridJSFuntion(m_bMultiGrid, "", Me.oForm.FormIndex, strSettingFunDelete, 0), False, bDisableDelete)
                End If
            End If
            ' Print and Direct print carry only the no-data token, so privilege flags do not lock
            ' them.
            If (m_lNewUpdate And 64) <> 0 Then
                If strSettingFunPrint.Length = 0 Then
                    strBtn = strBtn & GetOneAddBtn("BtnPrint", G_oSvc.DB_GetFieldCaption(7004006) & "," & G_oSvc.DB_GetFieldCaption(7004007), "P", CtlButton.EButtonIcon.Print.ToString, ConvertGridJSFuntion(m_bMultiGrid, "", Me.oForm.FormIndex, "DoOpPrint", 0), False, False)
                Else
                    strBtn = strBtn & GetOneAddBtn("BtnPrint", G_oSvc.DB_GetFieldCaption(7004006) & "," & G_oSvc.DB_GetFieldCaption(7004007), "P", CtlButton.EButtonIcon.Print.ToString, ConvertGridJSFuntion(m_bMultiGrid, "", Me.oForm.FormIndex, strSettingFunPrint, 0), False, False)
                End If
            End If
            If (m_lNewUpdate And 128) <> 0 Then
                ' The template index is passed through ConvertGridJSFuntion as the first argument
                ' of DoOpPrtDir.
                strBtn = strBtn & GetOneAddBtn("BtnPrtDirect", G_oSvc.DB_GetFieldCaption(7004042) & "," & G_oSvc.DB_GetFieldCaption(7004043), "", CtlButton.EButtonIcon.Print.ToString, ConvertGridJSFuntion(m_bMultiGrid, CType(Me.m_lPrtTempletIdx, String), Me.oForm.FormIndex, "DoOpPrtDir", 0), False, False)
            End If
            ' ExpExcel is called without a grid, so it exports obj.
            If (m_lNewUpdate And 512) <> 0 Then strBtn = strBtn & GetOneAddBtn("BtnExcel", G_oSvc.DB_GetFieldCaption(7004050) & "," & G_oSvc.DB_GetFieldCaption(7004051), "E", CtlButton.EButtonIcon.Save.ToString, "ExpExcel()", False, False)

            sb.Append(strBtn)
            sb.Append("</TD>")

            Return sb.ToString
        End Function

#End Region

        ''' <summary>
        ''' Rules are scoped by the grid id, except the selected-row and row-height rules, which are
        ''' global and apply to every grid on the page.
        ''' </summary>
        Private Function GetGridHTMLStyle() As String '显示header的style
            Dim sb As New System.Text.StringBuilder("")
            sb.Append("<style> " & vbCrLf)
            Dim i As Integer
            If m_bAutoHeight = False Then
                sb.Append("#" & m_strGridObjeName & " {height: " & Convert.ToString(m_lFormHeight) & "px; width: 100%;}" & vbCrLf)
            Else
                sb.Append("#" & m_strGridObjeName & " {width: 100%;}" & vbCrLf)
            End If
            sb.Append("#" & m_strGridObjeName & " .aw-row-selector {text-align: center;}" & vbCrLf)


            ' The font fallbacks are written back to the fields, so later renders reuse the
            ' resolved values without asking the service again.
            If m_strFontText.Length = 0 Then
                m_strFontText = G_oSvc.DB_GetSystemValue(10103)
                If m_strFontText.Length = 0 Then m_strFontText = "font-family: Arial;font-size: 12px;"
            End If
            If m_strFontHeader.Length = 0 Then
                m_strFontHeader = G_oSvc.DB_GetSystemValue(10102)
                If m_strFontHeader.Length = 0 Then m_strFontHeader = "font-family: Arial;font-size: 11px;"
            End If
            sb.Append("#" & m_strGridObjeName & " .aw-grid-cell {" & m_strFontText & "}" & vbCrLf)
            sb.Append("#" & m_strGridObjeName & " .aw-item-text {" & m_strFontHeader & "}" & vbCrLf)

            sb.Append("#" & m_strGridObjeName & " .aw-scroll-bars {scrollbar-face-color: Lavender; scrollbar-track-color: buttonface;}") '伸缩用滚动条

            If m_strColorSelector.Length > 0 Then
                sb.Append(".aw-rows-selected{font-weight: bold;COLOR: blue!important;background-color:" & m_strColorSelector & "!important;} " & vbCrLf) '选中行的颜色
            Else
                sb.Append(".aw-rows-selected{font-weight: bold;COLOR: black!important;background-color:this.getTemplate('row', 0).Style.backgroundcolor!important;} " & vbCrLf) '选中行的颜色
            End If

            ' Footer cells are right-aligned for fields whose SQLOperator is SysSqlOpCount or
            ' higher, the computed-result columns.
            For i = 0 To oForm.FieldCount - 1 '计算结果部分的右齐
                If oForm.Fields(i).SQLOperator >= SysSqlOpCountConstants.SysSqlOpCount Then
                    sb.Append("#" & m_strGridObjeName & " .aw-grid-footers .aw-column-" & i.ToString & "{text-align: right};" & vbCrLf)
                End If
            Next
            ' Column styles come from oForm. In check box mode the exact rule that hides column 0
            ' is swapped for a visible 20px centered column; if the text differs in any way,
            ' nothing is replaced.
            Dim sColStyle As String = Me.oForm.GetParaString(100, m_strGridObjeName)
            If Me.m_bCheckBox Then sColStyle = sColStyle.Replace(".aw-column-0{text-align: center;display: none!important;}", ".aw-column-0{text-align: center;width: 20px;}")
            sb.Append(sColStyle & vbCrLf)
            sb.Append("#" & m_strGridObjeName & " .aw-grid-row {border-bottom: 1px solid threedlightshadow;}")
            sb.Append("#" & m_strGridObjeName & " .aw-grid-cell {border-right: 1px solid threedlightshadow;}") '竖线
            sb.Append(".aw-strict #" & m_strGridObjeName & " .aw-grid-cell {padding-right: 3px;}")
            sb.Append(".aw-strict #" & m_strGridObjeName & " .aw-grid-row {padding-bottom: 3px;}")
            sb.Append("#" & m_strGridObjeName & " .aw-alternate-odd {background: #eef7ff} ") 'Grid内容背景色
            ' Row height goes into a global CSS rule here and is also passed to setRowHeight in
            ' the grid script.
            If m_lHeightRow > 0 Then sb.Append(".aw-grid-row {height:" & m_lHeightRow.ToString & "px;line-height:" & m_lHeightRow.ToString & "px;}" & vbCrLf)

            sb.Append("</style>" & vbCrLf)

            Return sb.ToString
        End Function

        ''' <summary>
        ''' Returns the row count label, with the search buttons in front when used for the header.
        ''' lblPerPage shows caption + RowCount + caption.
        ''' </summary>
        Private Function GetGridHTMLPageRowCount(ByVal bTop As Boolean) As String
            Dim strHtml As String = ""

            If bTop Then strHtml = strHtml & GetSearchBtn()

            strHtml = strHtml & "<font style='font-weight:bold;color:blue'><span id='lblPerPage'>  " & G_oSvc.DB_GetFieldCaption(6000032) & " " & oForm.RowCount & " " & G_oSvc.DB_GetFieldCaption(6000033) & "</span></font>" & vbCrLf

            Return strHtml
        End Function

#Region "XMLGrid Scripts"

        ''' <summary>
        ''' Builds the script that creates the grid, binds data, wires handlers and writes it with
        ''' document.write. Models are cleared before setCellModel, selection mode is set before
        ''' check box mode overrides it, and setSelectedRows runs only after the grid is written.
        ''' </summary>
        Private Function GetGridHTMLScriptExe() As String
            Dim sb As New System.Text.StringBuilder("")

            sb.Append("<script>" & vbCrLf & vbCrLf)

            ' The variable name and the element id are the same, which is how the CSS #id rules
            ' reach the grid.
            sb.Append("var " & m_strGridObjeName & " = new AW.UI.Grid;" & vbCrLf)
            sb.Append(m_strGridObjeName & ".clearCellModel();" & vbCrLf)
            sb.Append(m_strGridObjeName & ".clearRowModel();" & vbCrLf)
            sb.Append(m_strGridObjeName & ".clearScrollModel();" & vbCrLf)
            sb.Append(m_strGridObjeName & ".clearSelectedModel();" & vbCrLf)
            sb.Append(m_strGridObjeName & ".clearSortModel();" & vbCrLf)
            sb.Append(m_strGridObjeName & ".setId('" & m_strGridObjeName & "');" & vbCrLf)

            ' A data table is created even when it is not bound. In async mode LVDataShow creates
            ' its own.
            sb.Append("var data = new AW.XML.Table;" & vbCrLf)
            If m_bRunning = False Then
                m_lShowMSGType = 1  'for aw.htc line20343
            End If

            If m_bRunning Then
                ' Local mode binds to the island written by GetGridHTMLXML; the id must match
                ' xmlDataListViewMy<FormIndex>.
                If m_lReqDataType = 0 Then
                    sb.Append("var xml = document.getElementById('xmlDataListViewMy" & m_lFormIndex & "');" & vbCrLf)
                    sb.Append("data.setXML(xml);")
                    sb.Append(m_strGridObjeName & ".setCellModel(data);" & vbCrLf)
                End If

                ' Double-click and Enter open DoOpEdit only when rows exist. The third argument is
                ' "1" when update is disabled and "0" otherwise, and GetAWErrorValue 6 suppresses
                ' both handlers.
                If ((m_lNewUpdate And 4) <> 0 Or (m_lNewUpdate And 8) <> 0 Or m_bDblClickEvent = True) And oForm.RowCount > 0 Then
                    Dim sU As String = "0"
                    If Me.bDisableUpdate Then sU = "1"
                    If GetAWErrorValue(G_oSvc) <> 6 Then
                        sb.Append(m_strGridObjeName & ".onRowDoubleClicked = function(event, rowidx){DoOpEdit(" & m_strGridObjeName & "," & CType(oForm.FormIndex, String) & "," & sU & ",rowidx)};" & vbCrLf)
                        sb.Append(m_strGridObjeName & ".onKeyEnter = function(event){DoOpEdit(" & m_strGridObjeName & "," & CType(oForm.FormIndex, String) & "," & sU & ")};" & vbCrLf)
                    End If
                End If
            Else
                ' When not running but fetching data asynchronously, edit handlers are still
                ' attached with the disable argument fixed at 1.
                If m_lReqDataType <> 0 Then
                    sb.Append(m_strGridObjeName & ".onRowDoubleClicked = function(event, rowidx){DoOpEdit(" & m_strGridObjeName & "," & CType(oForm.FormIndex, String) & ",1,rowidx)};" & vbCrLf)
                    sb.Append(m_strGridObjeName & ".onKeyEnter = function(event){DoOpEdit(" & m_strGridObjeName & "," & CType(oForm.FormIndex, String) & ",1)};" & vbCrLf)
                End If
            End If

            ' GetAWErrorValue 7 adds a header-click handler that returns true; GetAWErrorValue 8
            ' omits the header text.
            If GetAWErrorValue(G_oSvc) = 7 Then sb.Append(m_strGridObjeName & ".onHeaderClicked = function(event, index){return true;};" & vbCrLf)

            If GetAWErrorValue(G_oSvc) <> 8 Then sb.Append(m_strGridObjeName & ".setHeaderText([" & oForm.GetParaString(1, "") & "]);" & vbCrLf)

            sb.Append(m_strGridObjeName & ".setColumnCount(" & Me.oForm.FieldCount.ToString & ");" & vbCrLf)

            If m_lFixColLeft > 0 Then sb.Append(m_strGridObjeName & ".setFixedLeft(" & m_lFixColLeft.ToString & ");" & vbCrLf)
            If m_lFixColRight > 0 Then sb.Append(m_strGridObjeName & ".setFixedRight(" & m_lFixColRight.ToString & ");" & vbCrLf)

            sb.Append(Me.oForm.GetParaString(103, m_strGridObjeName) & vbCrLf)

            ' Example: RowCount 1500 with MaxRow 1000 gives setRowCount(1000); MaxRow 0 leaves
            ' 1500.
            Dim lMaxRow As Integer = oForm.RowCount
            If m_lMaxRow > 0 And lMaxRow > m_lMaxRow Then lMaxRow = m_lMaxRow
            sb.Append(m_strGridObjeName & ".setRowCount(" & lMaxRow.ToString & ");" & vbCrLf)

            ' Selector width follows the digits of the row count: below 10 gives 20px, below 100
            ' 25px, below 1000 32px, else 38px. Example: 250 rows gives 32px.
            If m_lReqDataType = 0 Then
                If oForm.RowCount > 0 Then
                    sb.Append(m_strGridObjeName & ".setSelectorVisible(true);" & vbCrLf)
                    sb.Append(m_strGridObjeName & ".setSelectorText(function(i){return this.getRowPosition(i)+1});" & vbCrLf)
                    If oForm.RowCount < 10 Then
                        sb.Append(m_strGridObjeName & ".setSelectorWidth(20);" & vbCrLf)
                    ElseIf oForm.RowCount < 100 Then
                        sb.Append(m_strGridObjeName & ".setSelectorWidth(25);" & vbCrLf)
                    ElseIf oForm.RowCount < 1000 Then
                        sb.Append(m_strGridObjeName & ".setSelectorWidth(32);" & vbCrLf)
                    Else
                        sb.Append(m_strGridObjeName & ".setSelectorWidth(38);" & vbCrLf)
                    End If
                End If
            Else
                sb.Append(m_strGridObjeName & ".setSelectorVisible(true);" & vbCrLf)
                sb.Append(m_strGridObjeName & ".setSelectorText(function(i){return this.getRowPosition(i)+1});" & vbCrLf)
                sb.Append(m_strGridObjeName & ".setSelectorWidth(32);" & vbCrLf)
            End If


            ' Runs whatever the data mode is, after the block above, so this width is the one that
            ' ends up applied; an empty grid gets 32px.
            If oForm.RowCount > 0 Then
                If oForm.RowCount < 10 Then
                    sb.Append(m_strGridObjeName & ".setSelectorWidth(20);" & vbCrLf)
                ElseIf oForm.RowCount < 100 Then
                    sb.Append(m_strGridObjeName & ".setSelectorWidth(25);" & vbCrLf)
                ElseIf oForm.RowCount < 1000 Then
                    sb.Append(m_strGridObjeName & ".setSelectorWidth(32);" & vbCrLf)
                Else
                    sb.Append(m_strGridObjeName & ".setSelectorWidth(38);" & vbCrLf)
                End If
            Else
                sb.Append(m_strGridObjeName & ".setSelectorWidth(32);" & vbCrLf)
            End If

            sb.Append(Me.oForm.GetParaString(101, m_strGridObjeName) & vbCrLf)
            ' Check box mode later overrides this with 'multi-row-marker'.
            If m_bCellMode Then
                sb.Append(m_strGridObjeName & ".setSelectionMode('single-cell'); " & vbCrLf)
            Else
                If m_bMultiSel Then
                    sb.Append(m_strGridObjeName & ".setSelectionMode('multi-row'); " & vbCrLf)
                Else
                    sb.Append(m_strGridObjeName & ".setSelectionMode('single-row');" & vbCrLf)
                End If
            End If
            ' Row background is defined as a row property computed by ColorFunBack, and the row
            ' template reads that property back.
            If m_strColorFunBack.Length > 0 Then
                sb.Append(m_strGridObjeName & ".defineRowProperty('background', function(row){" & m_strColorFunBack & "});")
                sb.Append(m_strGridObjeName & ".getRowTemplate().setStyle('background', function(){return this.getRowProperty('background')});")
            End If
            If m_strColorFunText.Length > 0 Then sb.Append(m_strColorFunText)
            If m_strColorHeader.Length > 0 Then sb.Append(m_strColorHeader)
            ' setCellImage is emitted with the last non-empty function given to ImageColAdd.
            If m_strImageCol.Length > 0 Then
                sb.Append(m_strImageCol)
                sb.Append(m_strGridObjeName & ".setCellImage(" & m_strImageFun & ");")
            End If

            If m_strToolTipFun.Length > 0 Then sb.Append(m_strToolTipFun)
            If m_lHeightHeader > 0 Then sb.Append(m_strGridObjeName & ".setHeaderHeight(" & m_lHeightHeader.ToString & ");")
            If m_lHeightRow > 0 Then sb.Append(m_strGridObjeName & ".setRowHeight(" & m_lHeightRow.ToString & ");")

            sb.Append(GetGridHTMLScriptFooter())

            ' The header checkbox calls AllCheck on this grid. The current row starts at -1, and
            ' selecting a row makes it current, so the current row follows the checked rows.
            If m_bCheckBox Then
                sb.Append(m_strGridObjeName & ".setSelectionMode('multi-row-marker');")
                sb.Append("var oChk = new AW.UI.CheckBox;")
                sb.Append("oChk.setId('lvChk');")
                sb.Append("oChk.onControlValueChanged = function(value){AllCheck(" & m_strGridObjeName & ",value);};")
                sb.Append(m_strGridObjeName & ".setHeaderTemplate(oChk, 0);")
                sb.Append(m_strGridObjeName & ".setCurrentRow(-1);")
                sb.Append(m_strGridObjeName & ".onRowSelectedChanged=function(bselect,index){if(bselect)" & m_strGridObjeName & ".setCurrentRow(index);};")
            End If
            ' Example: system value 10099 unset gives a limit of 100, so a 40-row list turns
            ' virtual mode off and an empty list leaves it on.
            Select Case Me.m_lVirturalMode
                Case 1
                    sb.Append(m_strGridObjeName & ".setVirtualMode(false);")
                Case 2
                Case Else '如果是xml格式则用XMLCli合理一点，因为每次显示不需去服务器上取.
                    Dim lMaxRowLayOut As Integer = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10099))
                    If lMaxRowLayOut <= 0 Then lMaxRowLayOut = 100
                    If oForm.RowCount > 0 And oForm.RowCount < lMaxRowLayOut Then sb.Append(m_strGridObjeName & ".setVirtualMode(false);")
            End Select

            If Me.m_bAutoHeight Then '自动调整高度
                sb.Append(m_strGridObjeName & ".setStyle('height', '100%');" & vbCrLf)
                sb.Append(m_strGridObjeName & ".setStyle('width', '100%');" & vbCrLf)
            End If

            ' GetAWErrorValue 4 suppresses inserting the grid into the page.
            If GetAWErrorValue(G_oSvc) <> 4 Then sb.Append("document.write(" & m_strGridObjeName & ");" & vbCrLf)

            ' The first row is preselected only when rows exist and check boxes are off, so a
            ' check box grid starts with nothing marked.
            If oForm.RowCount > 0 And Me.m_bCheckBox = False Then sb.Append(m_strGridObjeName & ".setSelectedRows([0]);" & vbCrLf)

            sb.Append("</script>")

            Return sb.ToString
        End Function

        ''' <summary>
        ''' Shows a footer only when oForm supplies footer text. It then appends RooterScript and
        ''' the fragment GetParaString(104) builds from FormIndex.
        ''' </summary>
        Private Function GetGridHTMLScriptFooter() As String
            Dim sb As New System.Text.StringBuilder("")
            Dim strFoot As String = Me.oForm.GetParaString(102, "")
            If strFoot.Length > 0 Then
                sb.Append(m_strGridObjeName & ".setFooterVisible(true);" & vbCrLf)
                sb.Append(m_strGridObjeName & ".setFooterText(" & strFoot & ");" & vbCrLf)
                sb.Append(m_strGridObjeName & ".getFooterTemplate().setStyle('background', 'pink'); " & vbCrLf)
            End If

            If m_strRooterScript.Length > 0 Then sb.Append(m_strRooterScript & vbCrLf)
            sb.Append(Me.RooterScript & vbCrLf & Me.oForm.GetParaString(104, CType(Me.m_lFormIndex, String)) & vbCrLf)

            Return sb.ToString
        End Function

        ''' <summary>
        ''' Emits global client helpers that take an optional grid and fall back to obj. It also
        ''' emits LVDataShow, the field-name lookup and the VBScript direct-print routine.
        ''' </summary>
        Private Function GetGridHTMLScriptFun() As String
            Dim sb As New System.Text.StringBuilder("")

            sb.Append("<script>" & vbCrLf)

            sb.Append("function RefreshData()")
            sb.Append("{")
            If m_bDialog = False Then
                ' In paging mode the form is submitted so the search state posts back; otherwise
                ' the page reloads at the same URL.
                If (m_lNewUpdate And 32) <> 0 Or (m_lNewUpdate And 32768) <> 0 Then
                    sb.Append("window.Form1.submit();")
                Else
                    sb.Append("window.location.replace(window.location.href);")
                End If
            Else
                sb.Append("IDCtlReload.click();")
            End If
            sb.Append("}" & vbCrLf)

            sb.Append("function RefreshDataGrid(oGrid)")
            sb.Append("{")
            sb.Append("if(oGrid==undefined)oGrid=obj;")
            ' The combined condition is placed inside a double-quoted JavaScript string, so it
            ' must not contain a double quote itself.
            sb.Append("oGrid.showData(" & Me.m_lFormIndex & ",""" & m_strAttSQL & " " & oForm.ListPrvAttSQL & """);")
            sb.Append("}" & vbCrLf)

            ' These wrappers take row before column and pass them to the grid in column-row order.
            sb.Append("function GetCellValue(lRow,lCol,oGrid){if(oGrid==undefined) oGrid=obj;return oGrid.getCellText(lCol,lRow)}")
            sb.Append("function SetCellValue(strValue,lRow,lCol,oGrid){if(oGrid==undefined) oGrid=obj;oGrid.setCellText(strValue,lCol,lRow)}")
            sb.Append("function GetRowCurr(oGrid){if(oGrid==undefined) oGrid=obj; return oGrid.getCurrentRow()}")
            sb.Append("function DeleteRow(lRow,oGrid){if(oGrid==undefined) oGrid=obj; return oGrid.deleteRow(lRow)}")

            ' Joins column lCol (default 0) of the selected rows with commas. SeperateGetCount and
            ' SeperateGetItem walk the selection list 1-based. Example: rows 2 and 5 holding 17
            ' and 42 give "17,42".
            sb.Append("function GetMulSelIDs(oGrid,lCol)")
            sb.Append("{var strRet=new String('');")
            sb.Append("if (oGrid==undefined) oGrid=obj;")
            sb.Append("if (lCol==undefined) lCol=0;")

            sb.Append("var strIdxs=oGrid.getSelectedRows();")
            sb.Append(vbTab & "var i=0;")
            sb.Append(vbTab & "for(i=1;i<=SeperateGetCount(strIdxs);i++){strRet=strRet+GetCellValue(SeperateGetItem(strIdxs,i),lCol,oGrid)+',';}")
            sb.Append(" if (strRet.length>0) strRet=strRet.substr(0,strRet.length-1);")
            sb.Append(vbTab & "return strRet;")

            sb.Append(vbTab & "}" & vbCrLf)

            sb.Append("function ExpExcel(oGrid)")
            ' At or above the row count in system value 10105 (when positive), export runs on the
            ' server. Form1 is pointed at the download page and a tiny window placed off screen,
            ' then its action and target are restored. Below it, Excel is driven in the browser
            ' through ActiveX.
            If G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10105)) > 0 And oForm.RowCount >= G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10105)) Then
                sb.Append("{var straction=document.getElementById('Form1').action;document.getElementById('Form1').action = '../SysForm/SysExcelDownFormList.aspx?FormListIndex=" & Me.oForm.FormIndex & "';")
                sb.Append("var strLocate='left='+(screen.availWidth+20)+',top='+(screen.availHeight+20)+',height=5,width=10,status=no,toolbar=no,menubar=no,location=no';")
                sb.Append("window.open('about:blank', 'win', strLocate);")
                sb.Append("document.getElementById('Form1').target = 'win';")
                sb.Append("document.getElementById('Form1').submit();")
                sb.Append("document.getElementById('Form1').action = straction;")
                sb.Append("document.getElementById('Form1').target = '';}")
            Else
                sb.Append("{var oXMLDoc=new ActiveXObject('MSXML2.DOMDocument');oXMLDoc.async = false;oXMLDoc.load(document.getElementById('xmlDataListViewMy" & Me.m_lFormIndex.ToString & "'));var oNodeBase = oXMLDoc.documentElement;")
                sb.Append("if(oGrid==undefined)oGrid=obj;try{var oXL=new ActiveXObject('Excel.Application');")
                sb.Append("oXL.Visible = true;var oWB=oXL.Workbooks.Add();var oSheet = oWB.ActiveSheet;var i,j;var lColIdx=0;")
                sb.Append("var lCols=oGrid.getColumnCount();var lRows=oGrid.getRowCount();lColIdx=0;")
                ' Only columns wider than 5px are exported. Headers fill row 1, widths are divided
                ' by 7, and columns are preset to text format.
                sb.Append("for(j=0;j<lCols;j++){if (oGrid.getColumnWidth(j)>5){oSheet.Cells(1,lColIdx+1).value=oGrid.getHeaderText(j);")
                sb.Append("oSheet.Columns(lColIdx+1).ColumnWidth=oGrid.getColumnWidth(j)/7;oSheet.Columns(lColIdx+1).NumberFormatLocal= '@';")
                sb.Append("lColIdx=lColIdx+1;}}")
                ' Date and float formats from GetExpExcelColunFormat are applied after the text
                ' format, so they override it for those columns.
                sb.Append(GetExpExcelColunFormat)
                sb.Append("var aWidth=new Array();for(j=0;j<lCols;j++)if(oGrid.getColumnWidth(j)>5)aWidth[j]=1;else aWidth[j]=0;")
                ' Data starts in sheet row 2 and is read from the XML island, not from the grid.
                ' Footers go to row lRows+3, leaving one blank row.
                sb.Append("for(i=0;i<lRows;i++){var lColIdx=0;for(j=0;j<lCols;j++){if(aWidth[j]>0){if(oNodeBase.childNodes(i).childNodes(j)!=null)oSheet.Cells(i+2,lColIdx+1).value=oNodeBase.childNodes(i).childNodes(j).text;lColIdx=lColIdx+1;}}}")
                sb.Append("if (oGrid.getFooterVisible()){lColIdx=0;for(j=0;j<lCols;j++){if (oGrid.getColumnWidth(j)>5){oSheet.Cells(lRows+3,lColIdx+1).value=oGrid.getFooterText(j);lColIdx=lColIdx+1;}}}")
                sb.Append("}catch(err){alert('Pls Check IE Setting!\n" & G_oSvc.DB_GetFieldCaption(6000335) & "')}}")
            End If


            If Me.m_bMultiGrid = False Then '多数据源共存时另有解决办法
                ' lreqidx changes each call, so every request URL differs. The condition is
                ' base64-encoded before it goes into the query string.
                sb.Append("var lreqidx=0;function LVDataShow(obj,lListIndex,strAttSQL){" &
                              "lreqidx=lreqidx+1;" &
                              "var strPara=base64encode(strAttSQL);" &
                              "var data = new AW.XML.Table;" &
                              "data.setURL('" & Me.m_strReqDataURL & "?XMLHeader=0&FormListIndex='+lListIndex+'&AttSQL='+strPara+'&ReqIdx='+lreqidx);" &
                              "data.request();" &
                              "obj.clearCellModel();" &
                              "obj.clearRowModel();" &
                              "obj.clearScrollModel();" &
                              "obj.setCellModel(data);" &
                              "obj.refresh();}")
            End If
            ' The client-side field lookup is built from the same oForm used for the server-side
            ' version.
            sb.Append(GetHTMLCvtFDScript(Me.oForm))
            sb.Append("</script>")

            ' DoOpPrtDir asks whether to print all rows or only the selected ones and copies the
            ' cells from the XML island into a 2D array. It prefixes each first-row cell with its
            ' header text and a "|!|" separator, then hands the array to MyReport.
            sb.Append("<SCRIPT LANGUAGE=""VBScript"">" & vbCrLf)
            sb.Append("Function DoOpPrtDir(oGrid, lTempletIdx,strPara,lCurrRow)" & vbCrLf)
            sb.Append("Dim aGrid, lCols, lRows, xmlDoc, i, j, strIdxs" & vbCrLf)
            sb.Append("If oGrid = undefined Then oGrid = obj" & vbCrLf)
            sb.Append("lCols = oGrid.getColumnCount()" & vbCrLf)
            sb.Append("lRows = oGrid.getRowCount()" & vbCrLf)
            sb.Append("Set xmlDoc = CreateObject(""MSXML2.DOMDocument"")" & vbCrLf)
            sb.Append("xmlDoc.Load (document.getElementById(""xmlDataListViewMy" & Me.m_lFormIndex & """))" & vbCrLf)
            sb.Append("Set oNodeBase = xmlDoc.documentElement" & vbCrLf)
            sb.Append("If confirm(""打印所有行?(确定为所有数据,取消为仅选中的数据)"") = True Then" & vbCrLf)
            sb.Append("ReDim aGrid(lRows - 1, lCols - 1)" & vbCrLf)
            sb.Append("For i = 0 To lRows - 1" & vbCrLf)
            sb.Append("For j = 0 To lCols - 1" & vbCrLf)
            sb.Append("aGrid(i, j) = oNodeBase.childNodes(i).childNodes(j).Text" & vbCrLf)
            sb.Append("Next" & vbCrLf)
            sb.Append("Next" & vbCrLf)
            sb.Append("Else" & vbCrLf)
            sb.Append("strIdxs = oGrid.getSelectedRows()" & vbCrLf)
            sb.Append("lCount = SeperateGetCount(strIdxs)" & vbCrLf)
            ' At least one row is sized so the ReDim bounds stay valid when nothing is selected.
            sb.Append("If lCount < 1 Then lCount = 1" & vbCrLf)
            sb.Append("ReDim aGrid(lCount - 1, lCols - 1)" & vbCrLf)
            sb.Append("For i = 0 To lCount - 1" & vbCrLf)
            sb.Append("For j = 0 To lCols - 1" & vbCrLf)
            sb.Append("aGrid(i, j) = oNodeBase.childNodes(SeperateGetItem(strIdxs, i + 1)).childNodes(j).Text" & vbCrLf)
            sb.Append("Next" & vbCrLf)
            sb.Append("Next" & vbCrLf)
            sb.Append("End If" & vbCrLf)
            sb.Append("For j = 0 To lCols - 1" & vbCrLf)
            sb.Append("aGrid(0, j) = oGrid.getHeaderText(j) & ""|!|"" & aGrid(0, j)" & vbCrLf)
            sb.Append("Next" & vbCrLf)
            sb.Append("Call MyReport.ClearData" & vbCrLf)
            sb.Append("Call MyReport.SetParaInt(998877665, 100)" & vbCrLf)

            ' The server address passed to Sys_GetSysPara omits the port when it is 80 and adds
            ' ":port" otherwise. It is followed by the second "/"-separated item of the request
            ' URL.
            If Me.Page.Request.Url.Port = 80 Then
                sb.Append(G_oSvc.Sys_GetSysPara(101, 0, "MyReport", Me.Page.Request.ServerVariables("SERVER_NAME") & "/" & G_oSvc.SB_SeperateGetItem(Me.Page.Request.ServerVariables("URL"), 2, "/")))
            Else
                sb.Append(G_oSvc.Sys_GetSysPara(101, 0, "MyReport", Me.Page.Request.ServerVariables("SERVER_NAME") & ":" & Me.Page.Request.Url.Port.ToString & "/" & G_oSvc.SB_SeperateGetItem(Me.Page.Request.ServerVariables("URL"), 2, "/")))
            End If


            sb.Append("MyReport.AddGridData (aGrid)" & vbCrLf)
            sb.Append("call MyReport.Show (lTempletIdx)" & vbCrLf)
            sb.Append("End Function" & vbCrLf)
            sb.Append("</SCRIPT>" & vbCrLf)


            Return sb.ToString
        End Function

#End Region

#Region "Standard Btn Function From ListView"
        ''' <summary>
        ''' Forwards without an access key or icon.
        ''' </summary>
        Private Function GetOneAddBtn(ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strClickFun As String,
                                      ByVal bUnLocked As Boolean, ByVal lWidth As Integer, ByVal bPrvLocked As Boolean) As String
            Return GetOneAddBtn(strBtnName, strBtnCap, "", "", strClickFun, bUnLocked, bPrvLocked)
        End Function
        ''' <summary>
        ''' Builds an easyui link button whose abbrdisabled holds three terms joined by "||": the
        ''' no-data token or false, the privilege token or false, and the all-disabled flag.
        ''' Example: bUnLocked False, bPrvLocked True, bPrvAllDisable False gives
        ''' "%&lt;disabled&gt;% || %&lt;prvdisabled&gt;% || false".
        ''' </summary>
        Private Function GetOneAddBtn(ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strAccessKey As String, ByVal strIconCss As String, ByVal strClickFun As String,
                                      ByVal bUnLocked As Boolean, ByVal bPrvLocked As Boolean) As String
            Dim strBtn As String = ""
            Dim strLocked As String = ""
            Dim strTitle As String
            Dim strCap As String
            ' Single quotes in the click function become double quotes, because the onclick
            ' attribute is single-quoted.
            strClickFun = strClickFun.Replace("'", """")

            ' strBtnCap is "caption,title". The title becomes a Title attribute only when present.
            strCap = G_oSvc.SB_SeperateGetItem(strBtnCap, 1, ",")
            strTitle = G_oSvc.SB_SeperateGetItem(strBtnCap, 2, ",")
            If Len(strTitle) > 0 Then strTitle = "Title='" & strTitle & "'"

            If bUnLocked = False Then
                strLocked = conBtnNoDataLocked
            Else
                strLocked = "false"
            End If
            If bPrvLocked Then
                strLocked = strLocked & " || " & conBtnPrvLocked
            Else
                strLocked = strLocked & " || false"
            End If

            If bPrvAllDisable Then
                strLocked = strLocked &
                    " || true"
            Else
                strLocked = strLocked &
                 " || false"
            End If

            ' Example: Reload becomes iconCls:'icon-reload' inside data-options.
            If strIconCss <> "" Then
                strIconCss = "iconCls:'icon-" + strIconCss.ToLower() + "'"
            End If

            strBtn = strBtn & "<a href='javascript:void(0)' accesskey='" & strAccessKey & "' class='easyui-linkbutton'" & strTitle &
                    " data-options=""" & strIconCss & """" &
                    " abbrdisabled='" & strLocked & "' id='" & strBtnName &
                    "' onclick='" & strClickFun & "' name='" & strBtnName &
                    "'>" & strCap & "</a>" & vbCrLf

            Return strBtn
        End Function

        ''' <summary>
        ''' Builds a BUTTON with its menu and a MenuButton script. Here the tokens are bare
        ''' attributes separated by spaces, so ProcessDisableBtn leaves literal true or false text
        ''' in the tag. bDropDown chooses the MenuButton flag and whether divQry.offsetHeight is
        ''' used as offset.
        ''' </summary>
        Private Function GetOneAddBtnMenu(ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strClickFun As String, ByVal strSubItems As String,
                                          ByVal bUnLocked As Boolean, ByVal lWidth As Integer, ByVal bPrvLocked As Boolean, ByVal bDropDown As Boolean) As String
            Dim strBtn As String = ""
            Dim strLocked As String = ""
            Dim strTitle As String
            Dim strCap As String
            Dim strDisable As String
            Dim strDisableUpd As String

            strCap = G_oSvc.SB_SeperateGetItem(strBtnCap, 1, ",")
            strTitle = G_oSvc.SB_SeperateGetItem(strBtnCap, 2, ",")
            If Len(strTitle) > 0 Then strTitle = "Title='" & strTitle & "'"

            If bUnLocked = False Then strLocked = conBtnNoDataLocked
            If bPrvLocked Then strLocked = strLocked & " " & conBtnPrvLocked

            strDisable = ""
            strDisableUpd = ""
            If bPrvAllDisable Then strDisable = "disabled"
            If bDisableUpdate Then strDisableUpd = "disabled"

            strBtn = strBtn & "&nbsp;<BUTTON class='menubutton'" & strTitle & " id='" & strBtnName & "' style='WIDTH: " & CType(lWidth, String) & "px; HEIGHT: " & CType(20, String) & "px' name='" & strBtnName & "' " & strLocked & " " & strDisable & " " & strDisableUpd & ">" & strCap & "</BUTTON>" & vbCrLf
            strBtn = strBtn & (GetOneAddBtnMenuAttach(strBtnName, strSubItems) & vbCrLf)

            If bDropDown Then
                strBtn = strBtn & "<script>function " & strBtnName & "MenuClick(){var oLI=this.Sender.tagName=='LI'?this.Sender:this.Sender.parentNode;" & strClickFun & "(oLI.value)};var oMoveBottom = new MenuButton('" & strBtnName & "','" & strBtnName & "Menu'," & strBtnName & "MenuClick,true,0);</script>" & vbCrLf
            Else
                strBtn = strBtn & "<script>function " & strBtnName & "MenuClick(){var oLI=this.Sender.tagName=='LI'?this.Sender:this.Sender.parentNode;" & strClickFun & "(oLI.value)};var oMoveBottom = new MenuButton('" & strBtnName & "','" & strBtnName & "Menu'," & strBtnName & "MenuClick,false,divQry.offsetHeight);</script>" & vbCrLf
            End If

            Return strBtn
        End Function


        ''' <summary>
        ''' Reads strSubItems as value,caption pairs. Example: "3,Open,5,Close" gives LI value=3
        ''' "Open" and LI value=5 "Close".
        ''' </summary>
        Private Function GetOneAddBtnMenuAttach(ByVal strBtnName As String, ByVal strSubItems As String) As String
            Dim i As Integer
            Dim strScript As String = ""

            strScript = "<DIV class=buttonmenu id='" & strBtnName & "Menu'>"
            strScript = strScript & "<UL>"
            For i = 1 To G_oSvc.SB_SeperateGetCount(strSubItems, ",") / 2
                strScript = strScript & "<LI value=" & G_oSvc.SB_SeperateGetItem(strSubItems, (i - 1) * 2 + 1, ",") & " locked=0>" & G_oSvc.SB_SeperateGetItem(strSubItems, (i - 1) * 2 + 2, ",") & "</LI>"
            Next
            strScript = strScript & "</UL>"
            strScript = strScript & "</DIV>"

            Return strScript
        End Function

        ''' <summary>
        ''' Writes the XML island even when empty, so the id is always present for the scripts. The
        ''' row count used for the overflow check comes from GetXMLList.
        ''' </summary>
        Private Sub GetGridHTMLXML(ByVal writer As System.Web.UI.HtmlTextWriter)
            Dim strRet As String

            strRet = oForm.GetXMLList(m_lFormIndex, m_strAttSQL, m_lMaxRow, m_bWithQryPrv)
            If strRet.Length > 0 Then
                If m_lMaxRow > 0 And oForm.RowCount > m_lMaxRow Then m_bOverFlow = True
                ' With IsMustPrvQry set and no privilege condition, the rows are dropped and a
                ' notice goes straight to the response.
                If oForm.ListPrvAttSQL.Length = 0 And m_bMustPrvQry Then
                    strRet = ""
                    Me.Page.Response.Write("<font color='red'>This Form Must With Query Previlige!</font>")
                End If
            End If

            writer.Write("<xml id='xmlDataListViewMy" & Me.m_lFormIndex & "'>")
            writer.Write(strRet)
            writer.Write("</xml>")
        End Sub

        ''' <summary>
        ''' Generates the client-side CvtFDNameToIdx. Names without a dot are matched against the
        ''' GetParaString(2) array, names with a dot against the GetParaString(4) array, both
        ''' case-insensitively. No match returns -1.
        ''' </summary>
        Private Function GetHTMLCvtFDScript(ByRef oForm As CalvoBex.SysFormList) As String
            Dim sb As New System.Text.StringBuilder("function CvtFDNameToIdx(strFDName)")
            Dim strRet As String
            sb.Append("{")
            sb.Append("var ArrFD=new Array(" & oForm.GetParaString(2, "") & ");")
            sb.Append("var ArrFDTab=new Array(" & oForm.GetParaString(4, "") & ");")
            sb.Append("var i = 0;")
            sb.Append("var lRet=-1;")
            sb.Append("strFDName=new String(strFDName);")
            sb.Append("strFDName=strFDName.toUpperCase();")
            sb.Append("var Item=/\./;")
            sb.Append("var lIndex=strFDName.search(Item);")
            sb.Append("if (lIndex<0){")
            sb.Append(" for(i=0;i<ArrFD.length;i++)")
            sb.Append(" if (strFDName==ArrFD[i].toUpperCase())")
            sb.Append(" return i;")
            sb.Append("}else{")
            sb.Append("for(i=0;i<ArrFDTab.length;i++)")
            sb.Append("if (strFDName==ArrFDTab[i].toUpperCase())")
            sb.Append("return i;")
            sb.Append("}")
            sb.Append(" return lRet;")
            sb.Append(" }" & vbCrLf)
            strRet = sb.ToString

            Return strRet
        End Function

        ''' <summary>
        ''' BtnSearch posts back using the event reference of a throwaway Button with ID BtnSearch.
        ''' A reset button calling QueryClear is added when system value 10104 is positive, and bit
        ''' 32768 adds the extended search menu.
        ''' </summary>
        Private Function GetSearchBtn() As String '定制查询菜单，否则隐藏调用默认的查询菜单，暂仅为标准版适用
            Dim strBtn As String = ""

            If (m_lNewUpdate And 32) <> 0 Then
                Dim ABtn As New Button
                ABtn.ID = "BtnSearch"
                strBtn = strBtn & GetOneAddBtn("BtnSearch", G_oSvc.DB_GetFieldCaption(7004002) & "," & G_oSvc.DB_GetFieldCaption(7004003), "Q", CtlButton.EButtonIcon.Search.ToString, Me.Page.GetPostBackEventReference(ABtn), True, False)
                If G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10104)) > 0 Then strBtn = strBtn & GetOneAddBtn("BtnQryReset", G_oSvc.DB_GetFieldCaption(7003996) & "," & G_oSvc.DB_GetFieldCaption(7003997), "Q", CtlButton.EButtonIcon.Search.ToString, "QueryClear", True, False)
            End If
            If (m_lNewUpdate And 32768) <> 0 Then strBtn = strBtn & GetSearchBtnMenu("BtnSearchEx")

            strBtn = strBtn & "&nbsp;&nbsp;&nbsp;&nbsp;"

            Return strBtn
        End Function

        ''' <summary>
        ''' The extended search menu opens SysQueryEx modally for the chosen form. A returned value
        ''' is stored in txtSysQueryEx and Form1 is submitted; cancelling clears the field.
        ''' </summary>
        Private Function GetSearchBtnMenu(ByVal strBtnName As String) As String
            Dim strBtn As String = ""
            Dim strBtnCap As String
            Dim strTitle As String
            Dim strSubItems As String
            Dim strClickFun As String
            Dim strDisable As String

            strBtnCap = G_oSvc.DB_GetFieldCaption(7003998)
            strTitle = G_oSvc.DB_GetFieldCaption(7003999)
            If Len(strTitle) > 0 Then strTitle = "Title='" & strTitle & "'"

            strSubItems = GetSearchBtnMenuSubMenu()
            strClickFun = "OnSearchEx"
            strDisable = ""
            If bPrvAllDisable Then strDisable = "disabled"

            strBtn = strBtn & "&nbsp;<BUTTON class='menubutton80'" & strTitle & " id='" & strBtnName & "' style='WIDTH:80px' name='" & strBtnName & "' " & strDisable & ">" & strBtnCap & "</BUTTON>" & vbCrLf
            strBtn = strBtn & GetOneAddBtnMenuAttach(strBtnName, strSubItems) & vbCrLf
            strBtn = strBtn & "<script>function " & strBtnName & "MenuClick(){var oLI=this.Sender.tagName=='LI'?this.Sender:this.Sender.parentNode;ShowQueryEx(oLI.value)};var oMoveBottom = new MenuButton('" & strBtnName & "','" & strBtnName & "Menu'," & strBtnName & "MenuClick);" & vbCrLf
            strBtn = strBtn & "function ShowQueryEx(lFormIdx){var strPara='?FormIndex='+lFormIdx;"
            strBtn = strBtn & "strcWinStyle='dialogWidth:265pt;dialogHeight:438pt;center:yes;resizable:on;status:no;toolbar:no;menubar:no;scrollbars:no;location:no';"
            strBtn = strBtn & "var strRet=window.showModalDialog('../SysForm/SysQueryEx.aspx'+strPara,'',strcWinStyle);if (strRet != undefined){document.all('txtSysQueryEx').value=strRet;Form1.submit();}else document.all('txtSysQueryEx').value='';}</script>"

            Return strBtn
        End Function

        ''' <summary>
        ''' Lists the other forms of FrameIndex as "index,caption" pairs and removes the trailing
        ''' comma. The caption comes from FormCaptionIdx when positive, otherwise FormName. With
        ''' FrameIndex 0 or less the result is empty.
        ''' </summary>
        Private Function GetSearchBtnMenuSubMenu() As String
            Dim rsTmp As Recordset
            Dim strRet As String = ""
            If m_lFrameIndex > 0 Then
                rsTmp = G_oSvc.DB_ExecSelectSQL("Select FormListIndex,FormName,FormCaptionIdx from SysFormList Where FrameIndex=" & m_lFrameIndex.ToString, False)
                Do While rsTmp.EOF = False
                    If G_oSvc.SB_MyVal(rsTmp.Fields("FormCaptionIdx").Value) > 0 Then
                        strRet = strRet & G_oSvc.SB_MyTrim(rsTmp.Fields("FormListIndex").Value) & "," & G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(rsTmp.Fields("FormCaptionIdx").Value)) & ","
                    Else
                        strRet = strRet & G_oSvc.SB_MyTrim(rsTmp.Fields("FormListIndex").Value) & "," & G_oSvc.SB_MyTrim(rsTmp.Fields("FormName").Value) & ","
                    End If
                    rsTmp.MoveNext()
                Loop
                rsTmp.Close()
            End If
            If strRet.Length > 0 Then strRet = Left(strRet, strRet.Length - 1)

            Return strRet
        End Function
#End Region
        ''' <summary>
        ''' Resolves the two tokens. No-data becomes "true" only in local data mode when not running
        ''' or when there are no rows; privilege becomes bDisableUpdate as text. Example: empty
        ''' local grid with update allowed gives "true || false || false".
        ''' </summary>
        Private Function ProcessDisableBtn(ByVal strBtn As String) As String
            If strBtn.Length = 0 Then Return ""
            Dim strRet As String
            Dim strTmp As String = ""

            If m_lReqDataType = 0 Then
                If m_bRunning And oForm.RowCount > 0 Then
                    strTmp = Replace(strBtn, conBtnNoDataLocked, "false")
                Else
                    strTmp = Replace(strBtn, conBtnNoDataLocked, "true")
                End If
            Else
                strTmp = Replace(strBtn, conBtnNoDataLocked, "false")
            End If

            If bDisableUpdate = False Then
                strTmp = Replace(strTmp, conBtnPrvLocked, "false")
            Else
                strTmp = Replace(strTmp, conBtnPrvLocked, "true")
            End If

            strRet = strTmp

            Return strRet
        End Function

        ''' <summary>
        ''' Over-rows notice showing MaxRow between two captions.
        ''' </summary>
        Private Function GetGridHTMLOverRows() As String
            GetGridHTMLOverRows =
                               "<font style='FONT-WEIGHT:bold;color:red;'>&nbsp;&nbsp;<span id='lbluuu'>" &
                               G_oSvc.DB_GetFieldCaption(6000027) & " " & CType(m_lMaxRow, String) & " " & G_oSvc.DB_GetFieldCaption(6000028) & "!</span></font>"
        End Function

        ''' <summary>
        ''' Counts fields wider than 50 as exported columns and assigns date or float formats by
        ''' 1-based column number. Example: check boxes on, first two fields wide, second a date
        ''' gives Columns(3) a date format.
        ''' </summary>
        Private Function GetExpExcelColunFormat() As String
            Dim i As Integer
            Dim strScript As String = ""
            Dim lCount As Integer = 0
            Dim lOff As Integer = 0
            If (Me.m_bCheckBox) Then lOff = 1

            For i = 0 To oForm.FieldCount - 1
                If Me.oForm.Fields(i).Width > 50 Then
                    lCount = lCount + 1
                    Select Case oForm.Fields(i).DataType
                        Case SysFieldTypeConstants.sysFieldTypeDateTime
                            strScript = strScript & "oSheet.Columns(" & (lCount + lOff).ToString & ").NumberFormatLocal= 'yyyy-mm-dd';"
                        Case SysFieldTypeConstants.sysFieldTypeFloat
                            strScript = strScript & "oSheet.Columns(" & (lCount + lOff).ToString & ").NumberFormatLocal= '#,##0.00';"
                    End Select
                End If
            Next

            Return strScript
        End Function

        ''' <summary>
        ''' Reads active type-0 buttons of this form in OrderIdx order, optionally filtered by
        ''' MatchIdx. Each row's visibility comes from its VisibleBody script and privilege bit;
        ''' visible rows become buttons, and their FunctionBody scripts are collected into one
        ''' SCRIPT block. Hidden rows of other types clear their bit in m_lNewUpdate.
        ''' </summary>
        Private Function InitSysFormListBtn() As String
            Dim strSQL As String = ""
            Dim rsTmp As Recordset
            Dim strBtn As String = ""
            Dim strScript As String = ""
            Dim strTitle As String = ""
            Dim strCap As String = ""

            Dim bShow As Boolean
            Dim lOperator As Integer
            Dim lPV As Long
            Dim strPrvToRun As String
            Dim strRunningScript As String
            Dim objArrAct() As Object
            Try
                ' Form indexes of 1 or less produce no buttons, only the trailing line break.
                If m_lFormIndex <= 1 Then Exit Try
                strSQL = "Select * from SysFormListBtn Where FormListIndex=" & m_lFormIndex & " And ValidFlag=1 And ListBtnType=0 Order By OrderIdx"
                If m_lMatchIdx >= 0 Then strSQL = G_oSvc.SB_AddSQLString(strSQL, " And (MatchIdx=" & m_lMatchIdx & " OR MatchIdx=-1)")
                rsTmp = G_oSvc.DB_ExecSelectSQL(strSQL, False)
                Do While rsTmp.EOF = False
                    bShow = True

                    strPrvToRun = G_oSvc.SB_MyTrim(rsTmp.Fields("VisibleBody").Value)
                    strPrvToRun = ConvertListViewPara(G_oSvc, strPrvToRun, m_ArrPara)
                    If strPrvToRun.Length > 0 Then
                        ReDim objArrAct(0)
                        Dim ascTmp1 As New SysScript(True)
                        ascTmp1.SourceCode = strPrvToRun
                        Try
                            ' The button is hidden only when the script runs and returns False in
                            ' its first output slot. A script error is logged and leaves the
                            ' button visible.
                            If ascTmp1.Running(G_oSvc, Me.m_ArrPara, objArrAct) AndAlso objArrAct(0) = False Then bShow = False
                        Catch ex As Exception
                            G_oSvc.Sys_WriteDebug("InitSysFormListBtn", "BtnID=" & G_oSvc.SB_MyVal(rsTmp.Fields("FormListBtnID").Value) & "--" & ex.Message)
                        End Try
                    End If
                    ' Example: PrvBtnBitIdx 3 tests mask 8 of the privilege value; a clear bit
                    ' hides the button. If both fields are 0 the check is skipped.
                    If G_oSvc.SB_MyVal(rsTmp.Fields("PrvBtnValIdx").Value) + G_oSvc.SB_MyVal(rsTmp.Fields("PrvBtnBitIdx").Value) > 0 Then
                        lPV = G_oSvc.PV_GetPreviligeValue(G_oSvc.SB_MyVal(rsTmp.Fields("PrvBtnValIdx").Value))
                        If (lPV And (2 ^ G_oSvc.SB_MyVal(rsTmp.Fields("PrvBtnBitIdx").Value))) = 0 Then bShow = False
                    End If

                    Select Case G_oSvc.SB_MyVal(rsTmp.Fields("ListBtnType").Value)
                        Case 0
                            If bShow Then
                                ' Caption and title indexes above 1 are looked up in the caption
                                ' table; otherwise the literal columns are used.
                                If G_oSvc.SB_MyVal(rsTmp.Fields("BtnCaptionIdx").Value) > 1 Then
                                    strCap = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(rsTmp.Fields("BtnCaptionIdx").Value))
                                Else
                                    strCap = G_oSvc.SB_MyTrim(rsTmp.Fields("BtnCaption").Value)
                                End If
                                If G_oSvc.SB_MyVal(rsTmp.Fields("BtnTitleIdx").Value) > 1 Then
                                    strTitle = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(rsTmp.Fields("BtnTitleIdx").Value))
                                Else
                                    strTitle = G_oSvc.SB_MyTrim(rsTmp.Fields("BtnTitle").Value)
                                End If
                                ' DisableType above 0 keeps the button usable without rows, and
                                ' PrvLockType above 0 adds the privilege token.
                                strBtn = strBtn & GetOneAddBtn(G_oSvc.SB_MyTrim(rsTmp.Fields("BtnName").Value), strCap & "," & strTitle, G_oSvc.SB_MyTrim(rsTmp.Fields("FunctionName").Value), CBool(IIf(G_oSvc.SB_MyVal(rsTmp.Fields("DisableType").Value) > 0, True, False)), CInt(G_oSvc.SB_MyVal(rsTmp.Fields("BtnWidth").Value)), CBool(IIf(G_oSvc.SB_MyVal(rsTmp.Fields("PrvLockType").Value) > 0, True, False)))
                            End If
                        Case 1 '"NEW"
                            If bShow Then
                                strSettingFunNew = G_oSvc.SB_MyTrim(rsTmp.Fields("FunctionName").Value)
                            Else
                                ' Type n clears bit 2^n. Example: type 1 clears 2, type 2 clears
                                ' 4, type 4 clears 16 and type 6 clears 64, which line up with the
                                ' bits GetStandarBtn tests.
                                m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ (G_oSvc.SB_MyVal(rsTmp.Fields("ListBtnType").Value)))
                            End If
                        Case 2 '"UPDATE"
                            If bShow Then
                                strSettingFunUpdate = G_oSvc.SB_MyTrim(rsTmp.Fields("FunctionName").Value)
                            Else
                                m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ (G_oSvc.SB_MyVal(rsTmp.Fields("ListBtnType").Value)))
                            End If
                        Case 4 ' "DELETE"
                            If bShow Then
                                strSettingFunDelete = G_oSvc.SB_MyTrim(rsTmp.Fields("FunctionName").Value)
                            Else
                                m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ (G_oSvc.SB_MyVal(rsTmp.Fields("ListBtnType").Value)))
                            End If
                        Case 6 '"PRINT"
                            If bShow Then
                                strSettingFunPrint = G_oSvc.SB_MyTrim(rsTmp.Fields("FunctionName").Value)
                            Else
                                m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ (G_oSvc.SB_MyVal(rsTmp.Fields("ListBtnType").Value)))
                            End If
                        Case Else
                            If bShow = False Then m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ (G_oSvc.SB_MyVal(rsTmp.Fields("ListBtnType").Value)))
                    End Select

                    If bShow And G_oSvc.SB_MyTrim(rsTmp.Fields("FunctionBody").Value).Length > 0 Then
                        ' @BtnID@, @PrtIdx@ and @PrtSQL@ are filled before parameter conversion,
                        ' so converted scripts see the concrete values.
                        strRunningScript = Replace(G_oSvc.SB_MyTrim(rsTmp.Fields("FunctionBody").Value), "@BtnID@", rsTmp.Fields("FormListBtnID").Value)
                        strRunningScript = Replace(strRunningScript, "@PrtIdx@", oForm.TempletIndex)
                        strRunningScript = Replace(strRunningScript, "@PrtSQL@", Me.m_strAttSQL & " " & Me.oForm.ListPrvAttSQL)

                        strRunningScript = ConvertListViewPara(G_oSvc, strRunningScript, m_ArrPara) '转换Running的as 为标准的开始
                        strScript = strScript & strRunningScript & vbCrLf
                    End If

                    rsTmp.MoveNext()
                Loop
            Catch ex As Exception
                G_oSvc.Sys_WriteDebug("SvrCtrol-InitSysFormListBtn", "未找到SysFormListBtn表！" & ex.Message)
            Finally
                ' Closes the recordset whether the loop finished or threw.
                If rsTmp IsNot Nothing AndAlso rsTmp.State <> ObjectStateEnum.adStateClosed Then rsTmp.Close()
            End Try

            If strScript.Length > 0 Then strScript = "<SCRIPT>" & vbCrLf & strScript & "</SCRIPT>" & vbCrLf
            InitSysFormListBtn = strBtn & vbCrLf & strScript
        End Function

        ''' <summary>
        ''' Reads the non-zero-type rows of this form and clears the standard-button bit for each
        ''' one whose privilege bit the user lacks. Example: a type-4 row without its privilege
        ''' clears 16, so Delete is not rendered.
        ''' </summary>
        Private Sub InitSysFormStdBtn()
            Dim strSQL As String = ""
            Dim rsTmp As Recordset
            Dim lPV As Long
            Try
                If m_lFormIndex <= 1 Then Exit Try
                strSQL = "Select * from SysFormListBtn Where FormListIndex=" & m_lFormIndex & " And ValidFlag=1 And ListBtnType!=0 Order By OrderIdx"
                rsTmp = G_oSvc.DB_ExecSelectSQL(strSQL, False)
                Do While rsTmp.EOF = False

                    If G_oSvc.SB_MyVal(rsTmp.Fields("PrvBtnValIdx").Value) + G_oSvc.SB_MyVal(rsTmp.Fields("PrvBtnBitIdx").Value) > 0 Then
                        lPV = G_oSvc.PV_GetPreviligeValue(G_oSvc.SB_MyVal(rsTmp.Fields("PrvBtnValIdx").Value))
                        If (lPV And (2 ^ G_oSvc.SB_MyVal(rsTmp.Fields("PrvBtnBitIdx").Value))) = 0 Then m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ (G_oSvc.SB_MyVal(rsTmp.Fields("ListBtnType").Value)))
                    End If
                    rsTmp.MoveNext()
                Loop
            Catch ex As Exception
                G_oSvc.Sys_WriteDebug("SvrCtrol-InitSysFormStdBtn", "未找到SysFormListBtn表！" & ex.Message)
            Finally
                If rsTmp IsNot Nothing AndAlso rsTmp.State <> ObjectStateEnum.adStateClosed Then rsTmp.Close()
            End Try
        End Sub
        ''' <summary>
        ''' -1 Xor lExcept is the bitwise complement, so only the bits in lExcept are cleared.
        ''' Example: mask 31 with lExcept 4 gives 27, and clearing a bit that is already clear
        ''' changes nothing.
        ''' </summary>
        Private Function ListviewButtonExcept(ByVal lBtnShowValue As Integer, ByVal lExcept As Integer) As Integer
            ListviewButtonExcept = lBtnShowValue And (-1 Xor lExcept)
        End Function
#End Region
    End Class
End Namespace
