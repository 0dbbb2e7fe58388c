' Renders a server-side list grid for one configured form list as an HTML table plus client script
' that builds an AW grid object. OnInit gets the page's service object and fills unset limits from
' system values. Properties and the public Add methods store flags, button HTML and script
' fragments in fields. Render then loads the form list, writes the XML data island, reads
' SysFormListBtn rows and column colour settings into more fields, and only after that builds the
' toolbars, grid script, message bar and helper functions, so these steps depend on their order.
' The bit mask m_lNewUpdate is read by nearly every builder and decides which standard buttons,
' layouts and handlers appear.
Imports CalvoBex

Namespace CustomControls
Public Class CtlListView
    Inherits System.Web.UI.WebControls.WebControl
    Implements System.Web.UI.INamingContainer
    ''' <summary>
    ''' Stays Nothing until OnInit fetches it from the page. Captions, system values, queries and
    ''' debug logging all go through it, so members that use it must run after OnInit.
    ''' </summary>
    Private G_oSvc As CalvoBex.SysServer = Nothing
    ''' <summary>
    ''' Holds the loaded form-list definition: fields, row count, parameter strings and privilege
    ''' SQL. Most members read it only after Render or CvtFDNameToIdx has called LoadQueryList.
    ''' </summary>
    Private oForm As New CalvoBex.SysFormList

    'Form Parameter
    Private m_bLocked As Boolean = False
    Private m_lFormIndex As Integer
    Private m_lFormHeight As Integer
    Private m_lFrameIndex As Integer = -1
    Private m_bMultiSel As Boolean
    Private m_bCellMode As Boolean = False
    Private m_strAttSQL As String
    Private m_lPrtTempletIdx As Integer = 0
    Private m_strAddBtn As String = ""
    ''' <summary>
    ''' Starts at full privilege. Only the FormPrv setter narrows it and sets the disable flags
    ''' declared further down.
    ''' </summary>
    Private m_lListPrv As CalvoBex.SysConst.PrvFormOperatorConstants = CalvoBex.SysConst.PrvFormOperatorConstants.PrvFOpAllPriv
    ''' <summary>
    ''' Button and layout bit mask. 2 ^ 15 is 32768, and 32768 Xor -1 gives -32769, which has every
    ''' bit set except 32768. Bits tested below: 2 new, 4 update, 4 or 8 row double-click, 16
    ''' delete, 32 search and paged layout, 64 print, 128 direct print, 256 refresh, 512 Excel,
    ''' 32768 extended search menu, and 65536, which hides the query reset button when set.
    ''' </summary>
    Private m_lNewUpdate As Integer = 2 ^ 15 Xor (-1)
    Private m_bMustPrvQry As Boolean = False
    Private m_bDblClickEvent As Boolean = False
    ''' <summary>
    ''' When False, Render skips the XML island. GetGridHTMLScriptExe forces the message bar type to
    ''' 1, ProcessDisableBtn disables buttons, and SysFormListBtn rows use their NewShowFlag.
    ''' </summary>
    Private m_bRunning As Boolean = True
    Private m_strRooterScript As String = ""
    Private m_bAutoHeight As Boolean = False
    Private m_bWithQryPrv As Boolean = True
    Private m_bDialog As Boolean = False
    Private m_bWait As Boolean = False
    ''' <summary>
    ''' A value of 0 is replaced in OnInit by system value 10100. GetGridHTMLScriptExe treats 1 as
    ''' virtual mode off, 2 as leave the grid default, and any other value as off only for short
    ''' lists.
    ''' </summary>
    Private m_lVirturalMode As Integer = 0
    Private m_bMultiLine As Boolean = False
    ''' <summary>
    ''' Client variable name and element id of the grid. Render appends the form index when
    ''' IsMultiGrid is on, so grids for forms 12 and 15 become obj12 and obj15.
    ''' </summary>
    Private m_strGridObjeName As String = "obj"
    Private m_bMultiGrid As Boolean = False
    ''' <summary>
    ''' A value of 0 is replaced in OnInit by system value 10101. If it is still 0 afterwards, rows
    ''' are not capped.
    ''' </summary>
    Private m_lMaxRow As Integer = 0
    ''' <summary>
    ''' Set by GetGridHTMLXML when the query returned more rows than m_lMaxRow. GetGridHTMLHead then
    ''' adds the red overflow text.
    ''' </summary>
    Private m_bOverFlow As Boolean = False
    Private m_lShowMSGType As Integer = 0
    Private m_lMsgBarHeight As Integer = 0
    Private m_strColorFunBack As String = ""
    Private m_strColorFunText As String = ""
    Private m_strColorHeader As String = ""
    Private m_strImageColFun As String = ""
    Private m_strImageMatchFun As String = ""
    Private m_strImageCol As String = ""
    Private m_strImageFun As String = ""
    Private m_strRowBtnFun As String = ""
    Private m_strColURLFun As String = ""
    Private m_lHeightHeader As Integer = 0
    Private m_lHeightRow As Integer = 0
    ''' <summary>
    ''' A value of -1 leaves the SysFormListBtn query unfiltered. Any value &gt;= 0 keeps rows whose
    ''' MatchIdx equals it or is -1.
    ''' </summary>
    Private m_lMatchIdx As Integer = -1
    Private m_strToolTipFun As String = ""
    Private m_strColorSelector As String = "#FFFF66"
    ''' <summary>
    ''' One left column is frozen by default. A value of 0 omits setFixedLeft.
    ''' </summary>
    Private m_lFixColLeft As Integer = 1
    Private m_lFixColRight As Integer = 0
    Private m_strFontHeader As String = ""
    Private m_strFontText As String = ""
    Private m_bCheckBox As Boolean = False
    Private m_bCheckAll As Boolean = False
    ''' <summary>
    ''' These four flags are set only by FormPrv and Locked and are never reset to False here.
    ''' Lowering privilege therefore lasts for the life of the control.
    ''' </summary>
    Private bPrvAllDisable As Boolean = False
    Private bDisableUpdate As Boolean = False
    Private bDisableDelete As Boolean = False
    Private bDisableNew As Boolean = False

    ''' <summary>
    ''' A value of 0 binds the grid to the inline XML island. Any other value skips that binding,
    ''' always shows the row selector, and makes ProcessDisableBtn disable buttons.
    ''' </summary>
    Private m_lReqDataType As Integer = 0
    Private m_strReqDataURL As String = "../SysBase/SysData/GetDataFormList.aspx"
    ''' <summary>
    ''' Filled by InitSysFormListBtn: extra footer buttons, raw script written after the table, and
    ''' handler names. A non-empty handler name replaces the default new, update, delete or print
    ''' function.
    ''' </summary>
    Private strSettingAddBtn As String = ""
    Private strSettingAddBody As String = ""
    Private strSettingFunNew As String = ""
    Private strSettingFunUpdate As String = ""
    Private strSettingFunDelete As String = ""
    Private strSettingFunPrint As String = ""
    ''' <summary>
    ''' Ten parameters exposed through BtnPara. They are passed to ConvertListViewPara and to
    ''' visibility scripts, so page code fills them before Render.
    ''' </summary>
    Private m_ArrPara(9) As Object

    ''' <summary>
    ''' Only settings still at their zero defaults are filled from system values, so values set
    ''' before OnInit win. Row height is overridden only when its system value is positive. Nothing
    ''' is filled when the page supplies no service.
    ''' </summary>
    Protected Overrides Sub OnInit(e As EventArgs)
        MyBase.OnInit(e)
        G_GetPageSvc(MyBase.Page, G_oSvc)   '需要页面去获取Server，等所有都Bind完成后再执行
        oForm.SetService(G_oSvc)
        If G_oSvc Is Nothing = False Then
            If m_lMaxRow = 0 Then m_lMaxRow = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10101))
            If m_lVirturalMode = 0 Then m_lVirturalMode = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10100))
            If G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10106)) > 0 Then
                m_lHeightRow = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10106))
            End If
        End If
    End Sub

    Public Property FormIndex As Integer
        Get
            Return m_lFormIndex
        End Get
        Set(value As Integer)
            m_lFormIndex = value
        End Set
    End Property

    Public Property FrameIndex As Integer
        Get
            Return m_lFrameIndex
        End Get
        Set(value As Integer)
            m_lFrameIndex = value
        End Set
    End Property

    Public Property FormHeight As Integer
        Get
            Return m_lFormHeight
        End Get
        Set(value As Integer)
            m_lFormHeight = value
        End Set
    End Property

    Public Property MaxRow As Integer
        Get
            Return m_lMaxRow
        End Get
        Set(value As Integer)
            m_lMaxRow = value
        End Set
    End Property

    ''' <summary>
    ''' True when bit 32 or bit 32768 is set; Render uses the same test to choose the
    ''' header-and-paging layout. Setting False clears bits 32, 64 and 128, since &amp;HFFFFFFDF,
    ''' &amp;HFFFFFFBF and &amp;HFFFFFF7F are Not 32, Not 64 and Not 128. Bit 32768 is left alone,
    ''' so the getter still returns True while that bit is on.
    ''' </summary>
    Public Property IsPage As Boolean
        Get
            If (m_lNewUpdate And 32) > 0 _
                Or (m_lNewUpdate And 32768) > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If value = True Then
                m_lNewUpdate = m_lNewUpdate Or 32
            Else
                m_lNewUpdate = m_lNewUpdate And &HFFFFFFDF
                m_lNewUpdate = m_lNewUpdate And &HFFFFFFBF
                m_lNewUpdate = m_lNewUpdate And &HFFFFFF7F
            End If
        End Set
    End Property

    Public Property IsMultiGrid As Boolean
        Get
            Return m_bMultiGrid
        End Get
        Set(value As Boolean)
            m_bMultiGrid = value
        End Set
    End Property

    Public Property IsWait As Boolean
        Get
            Return m_bWait
        End Get
        Set(value As Boolean)
            m_bWait = value
        End Set
    End Property

    Public Property IsMultiSel As Boolean
        Get
            Return m_bMultiSel
        End Get
        Set(value As Boolean)
            m_bMultiSel = value
        End Set
    End Property

    Public Property IsCellMode As Boolean
        Get
            Return m_bCellMode
        End Get
        Set(value As Boolean)
            m_bCellMode = value
        End Set
    End Property

    Public Property IsMultiLine As Boolean
        Get
            Return m_bMultiLine
        End Get
        Set(value As Boolean)
            m_bMultiLine = value
        End Set
    End Property

    Public Property IsWithQryPrv As Boolean
        Get
            Return m_bWithQryPrv
        End Get
        Set(value As Boolean)
            m_bWithQryPrv = value
        End Set
    End Property

    Public Property AttSQL As String
        Get
            Return m_strAttSQL
        End Get
        Set(value As String)
            m_strAttSQL = value
        End Set
    End Property

    Public Property ColorFunBack As String
        Get
            Return m_strColorFunBack
        End Get
        Set(value As String)
            m_strColorFunBack = value
        End Set
    End Property

    Public Property ColorSelector As String
        Get
            Return m_strColorSelector
        End Get
        Set(value As String)
            m_strColorSelector = value
        End Set
    End Property

    Public Property FontStyleHeader As String
        Get
            Return m_strFontHeader
        End Get
        Set(value As String)
            m_strFontHeader = value
        End Set
    End Property

    Public Property FontStyleText As String
        Get
            Return m_strFontText
        End Get
        Set(value As String)
            m_strFontText = value
        End Set
    End Property

    Public Property RooterScript As String
        Get
            Return m_strRooterScript
        End Get
        Set(value As String)
            m_strRooterScript = value
        End Set
    End Property

    Public Property HeightHeader As Integer
        Get
            Return m_lHeightHeader
        End Get
        Set(value As Integer)
            m_lHeightHeader = value
        End Set
    End Property

    Public Property HeightRow As Integer
        Get
            Return m_lHeightRow
        End Get
        Set(value As Integer)
            m_lHeightRow = value
        End Set
    End Property

    '消息栏: 类型>0且高度>0时, 表格下显示一行记录数
    Public Property MsgBarShowType As Integer
        Get
            Return m_lShowMSGType
        End Get
        Set(value As Integer)
            m_lShowMSGType = value
        End Set
    End Property

    Public Property MsgBarHeight As Integer
        Get
            Return m_lMsgBarHeight
        End Get
        Set(value As Integer)
            m_lMsgBarHeight = value
        End Set
    End Property

    Public Property MatchIdx As Integer
        Get
            Return m_lMatchIdx
        End Get
        Set(value As Integer)
            m_lMatchIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Each assignment only adds restrictions. Modify changes nothing; Query disables delete;
    ''' NoPriv disables every generated button through bPrvAllDisable and stops data loading; View
    ''' disables new, update and delete. Any other value is only stored.
    ''' </summary>
    Public Property FormPrv As Integer
        Get
            Return m_lListPrv
        End Get
        Set(value As Integer)
            m_lListPrv = value
            Select Case m_lListPrv
                Case CalvoBex.SysConst.PrvFormOperatorConstants.PrvFOpModify
                Case CalvoBex.SysConst.PrvFormOperatorConstants.PrvFOpQuery
                    bDisableDelete = True
                Case CalvoBex.SysConst.PrvFormOperatorConstants.PrvFOpNoPriv
                    bPrvAllDisable = True
                    m_bRunning = False
                Case CalvoBex.SysConst.PrvFormOperatorConstants.PrvFOpView
                    bDisableUpdate = True
                    bDisableDelete = True
                    bDisableNew = True
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Sets oForm's index first so the privilege SQL matches the current FormIndex, even before
    ''' Render has loaded the form.
    ''' </summary>
    Public ReadOnly Property ListPrvAttSQL As String
        Get
            oForm.FormIndex = m_lFormIndex
            Return oForm.ListPrvAttSQL
        End Get
    End Property

    ''' <summary>
    ''' Raw bit mask. Render overwrites it with the form definition's own mask when that is
    ''' non-zero, so a value set here holds only for forms whose mask is 0.
    ''' </summary>
    Public Property DoNewUpdate As Integer
        Get
            Return m_lNewUpdate
        End Get
        Set(value As Integer)
            m_lNewUpdate = value
        End Set
    End Property

    Public Property FixColLeft As Integer
        Get
            Return m_lFixColLeft
        End Get
        Set(value As Integer)
            m_lFixColLeft = value
        End Set
    End Property

    Public Property FixColRight As Integer
        Get
            Return m_lFixColRight
        End Get
        Set(value As Integer)
            m_lFixColRight = value
        End Set
    End Property

    Public Property PrtTempletIdx As Integer
        Get
            Return m_lPrtTempletIdx
        End Get
        Set(value As Integer)
            m_lPrtTempletIdx = value
        End Set
    End Property

    Public Property Running As Boolean
        Get
            Return m_bRunning
        End Get
        Set(value As Boolean)
            m_bRunning = value
        End Set
    End Property

    Public Property VirturalMode As Integer
        Get
            Return m_lVirturalMode
        End Get
        Set(value As Integer)
            m_lVirturalMode = value
        End Set
    End Property

    Public Property IsDialog As Boolean
        Get
            Return m_bDialog
        End Get
        Set(value As Boolean)
            m_bDialog = value
        End Set
    End Property

    Public Property IsDblClickEvent As Boolean
        Get
            Return m_bDblClickEvent
        End Get
        Set(value As Boolean)
            m_bDblClickEvent = value
        End Set
    End Property
    Public Property IsMustPrvQry As Boolean
        Get
            Return m_bMustPrvQry
        End Get
        Set(value As Boolean)
            m_bMustPrvQry = value
        End Set
    End Property
    Public Property IsCheckBox As Boolean
        Get
            Return m_bCheckBox
        End Get
        Set(value As Boolean)
            m_bCheckBox = value
        End Set
    End Property
    Public Property IsCheckAll As Boolean
        Get
            Return m_bCheckAll
        End Get
        Set(value As Boolean)
            m_bCheckAll = value
        End Set
    End Property

    Public Property IsAutoHeight As Boolean
        Get
            Return m_bAutoHeight
        End Get
        Set(value As Boolean)
            m_bAutoHeight = value
        End Set
    End Property
    ''' <summary>
    ''' Setting True goes through FormPrv with View, which disables new, update and delete.
    ''' m_bLocked is also passed as the locked state of each SysFormListBtn footer button. Setting
    ''' False undoes none of these restrictions.
    ''' </summary>
    Public Property Locked As Boolean
        Get
            Return m_bLocked
        End Get
        Set(value As Boolean)
            m_bLocked = value
            If value Then
                FormPrv = CalvoBex.SysConst.PrvFormOperatorConstants.PrvFOpView
                bDisableUpdate = True
                bDisableDelete = True
                bDisableNew = True
            End If
        End Set
    End Property

    Public Property ReqDataType As Integer
        Get
            Return m_lReqDataType
        End Get
        Set(value As Integer)
            m_lReqDataType = value
        End Set
    End Property
    Public Property ReqDataURL As String
        Get
            Return m_strReqDataURL
        End Get
        Set(value As String)
            m_strReqDataURL = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the array itself, so callers set parameters by writing into its elements before
    ''' Render.
    ''' </summary>
    Public ReadOnly Property BtnPara As Object
        Get
            Return m_ArrPara
        End Get
    End Property

    ''' <summary>
    ''' In multi-grid mode the form index is added to the name here, because m_strGridObjeName gets
    ''' its suffix only later, in Render. Calls accumulate, so each one adds another setCellTooltip
    ''' statement.
    ''' </summary>
    Public Sub ToolTipFun(strFun As String)
        If m_bMultiGrid Then
            m_strToolTipFun += m_strGridObjeName & m_lFormIndex.ToString & ".setCellTooltip(" & strFun & ");"
        Else
            m_strToolTipFun += m_strGridObjeName & ".setCellTooltip(" & strFun & ");"
        End If
    End Sub
    ''' <summary>
    ''' Each call makes column lCol an image-text cell and rebinds onCellClicked to OnImageClick,
    ''' which page script must provide. A non-empty strFun replaces the single function later passed
    ''' to setCellImage, which is emitted only when some image column was added.
    ''' </summary>
    Public Sub ImageColAdd(lCol As Integer, strFun As String)
        If m_bMultiGrid Then
            m_strImageCol += m_strGridObjeName & m_lFormIndex.ToString & ".setCellTemplate(new AW.Templates.ImageText," & lCol.ToString & ");"
            m_strImageCol += m_strGridObjeName & m_lFormIndex.ToString & ".onCellClicked=function(event, col, row){OnImageClick(col,row);};"
        Else
            m_strImageCol += m_strGridObjeName & ".setCellTemplate(new AW.Templates.ImageText," & lCol.ToString & ");"
            m_strImageCol += m_strGridObjeName & ".onCellClicked=function(event, col, row){OnImageClick(col,row);};"
        End If
        If strFun.Length > 0 Then m_strImageFun = strFun
    End Sub

    ''' <summary>
    ''' Emits a fixed background colour strColor for the box of header column lCol. Calls accumulate
    ''' in m_strColorHeader, which is written near the end of the grid script.
    ''' </summary>
    Public Sub ColorFunHeaderAdd(lCol As Integer, lColorType As Integer, strColor As String)
        If m_bMultiGrid Then
            m_strColorHeader += "" & m_strGridObjeName & m_lFormIndex.ToString & ".getHeaderTemplate(" & lCol.ToString & ").getContent('box').setStyle('background','" & strColor & "');"
        Else
            m_strColorHeader += "" & m_strGridObjeName & ".getHeaderTemplate(" & lCol.ToString & ").getContent('box').setStyle('background','" & strColor & "');"
        End If
    End Sub
    ''' <summary>
    ''' Appends a per-cell style function to m_strColorFunText; InitListviewColor calls it for
    ''' ColorType 1 fields.
    ''' </summary>
    Public Sub ColorFunCellAdd(lCol As Integer, lColorType As Integer, strFun As String)
        Me.m_strColorFunText += GetColorFun(lCol, lColorType, strFun)
    End Sub
    ''' <summary>
    ''' lColorType 0 styles the cell background and any other value the text colour. strFun runs in
    ''' a closure with a local row taken from this.$1. Example: lCol 2, type 0, strFun "return
    ''' row%2?'red':'';" yields obj.getCellTemplate(2).setStyle('background', function(){ var row =
    ''' this.$1;return row%2?'red':'';});
    ''' </summary>
    Private Function GetColorFun(lCol As Integer, lColorType As Integer, strFun As String) As String
        Dim strType As String
        If lColorType = 0 Then strType = "background" Else strType = "color"
        Dim oSB As New System.Text.StringBuilder("")
        If m_bMultiGrid Then
            oSB.Append("" & m_strGridObjeName & CStr(m_lFormIndex) & ".getCellTemplate(" & lCol.ToString & ").setStyle('" & strType & "', function(){ ")
        Else
            oSB.Append("" & m_strGridObjeName & ".getCellTemplate(" & lCol.ToString & ").setStyle('" & strType & "', function(){ ")
        End If
        oSB.Append("var row = this.$1;")
        oSB.Append(strFun)
        oSB.Append("});")
        Return oSB.ToString
    End Function

    ''' <summary>
    ''' Returns the script instead of storing it. The script turns column lCol into links whose href
    ''' calls a generated OnLVLink&lt;lCol&gt;(col,row) that wraps strFun. Example: lCol 3 defines
    ''' oLink3, sets it as column 3's link and defines OnLVLink3. It uses m_strGridObjeName as it is
    ''' at call time.
    ''' </summary>
    Public Function URLFunCellAdd(lCol As Integer, strFun As String) As String
        Dim strRet As String = ""
        strRet = "var oLink" & CStr(lCol) & "= function(lCol,lRow){ "
        strRet += "return 'javascript:OnLVLink" & CStr(lCol) & "(' + lCol + ',' + lRow + ')'};"
        strRet += m_strGridObjeName & ".setCellLink(oLink" & CStr(lCol) & "," & CStr(lCol) & "); "
        strRet += m_strGridObjeName & ".setCellTemplate(new AW.Templates.Link," & CStr(lCol) & ");"
        strRet += "function OnLVLink" & CStr(lCol) & "(lCol,lRow){"
        strRet += strFun
        strRet += "};"
        Return strRet
    End Function

    ''' <summary>
    ''' Returns False and adds nothing when GetAWErrorValue gives 5. Otherwise it appends a link
    ''' button to m_strAddBtn, which goes to the left of the bottom bar and through
    ''' ProcessDisableBtn. strBtnCap holds the caption and tooltip separated by a comma.
    ''' </summary>
    Public Function AddBtn(strBtnName As String, strBtnCap As String, strClickFun As String, bNoDataEnable As Boolean, Optional lWidth As Integer = 0, Optional bPrvLocked As Boolean = False) As Boolean
        If GetAWErrorValue(G_oSvc) = 5 Then Return False
        If lWidth = 0 Then lWidth = 0
        m_strAddBtn += GetOneAddBtn(0, strBtnName, strBtnCap, "", "", strClickFun, bNoDataEnable, bPrvLocked, lWidth)
        Return True
    End Function
    ''' <summary>
    ''' Same as the first overload but with an icon class. Because strIconCss is a String in the
    ''' fifth position, the argument types decide which overload is called.
    ''' </summary>
    Public Function AddBtn(strBtnName As String, strBtnCap As String, strClickFun As String, bNoDataEnable As Boolean, strIconCss As String, Optional bPrvLocked As Boolean = False, Optional lWidth As Integer = 0) As Boolean
        If GetAWErrorValue(G_oSvc) = 5 Then Return False
        If lWidth = 0 Then lWidth = 0
        m_strAddBtn += GetOneAddBtn(0, strBtnName, strBtnCap, strIconCss, "", strClickFun, bNoDataEnable, bPrvLocked, lWidth)
        Return True
    End Function
    ''' <summary>
    ''' Appends a 70-pixel menu button. strSubItems is a comma list of value,caption pairs, and
    ''' strClickFun receives the value of the clicked item.
    ''' </summary>
    Public Function AddBtnMenu(strBtnName As String, strBtnCap As String, strClickFun As String, strSubItems As String, bNoDataEnable As Boolean, Optional bPrvLocked As Boolean = True, Optional bDropDown As Boolean = True) As Boolean
        m_strAddBtn += GetOneAddBtnMenu(strBtnName, strBtnCap, strClickFun, strSubItems, bNoDataEnable, 70, bPrvLocked, bDropDown)
        Return True
    End Function

    ''' <summary>
    ''' Loads the form definition on demand when it has no fields yet, so this works before Render.
    ''' Names are compared without case against FieldNameAS and then BaseField, one field at a time;
    ''' only if none match is the text compared with each DBFieldIndex. Example: "5" returns the
    ''' field with DBFieldIndex 5 unless a field is named "5". Returns -1 on no match or when
    ''' FormIndex is 0.
    ''' </summary>
    Public Function CvtFDNameToIdx(strFieldName As String) As Integer
        If oForm.FieldCount = 0 Then
            If m_lFormIndex > 0 And oForm.LoadQueryList(m_lFormIndex, True) = True Then
            End If
        End If
        strFieldName = LCase(strFieldName)
        Dim i As Integer
        For i = 0 To oForm.FieldCount - 1
            If LCase(oForm.Fields(i).FieldNameAS) = strFieldName Then Return i
            If LCase(oForm.Fields(i).BaseField) = strFieldName Then Return i
        Next
        Dim L As Integer
        For i = 0 To oForm.FieldCount - 1
            L = oForm.Fields(i).DBFieldIndex
            If CStr(L) = strFieldName Then
                Return i
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Sets defaults: no form, 370-pixel height, single selection and empty extra SQL.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        On Error GoTo LocalError
        m_lFormIndex = 0
        m_lFormHeight = 370
        m_bMultiSel = False
        m_strAttSQL = ""
        Exit Sub
LocalError:
        G_oSvc.Sys_WriteDebug("CtlListView New", ErrorToString())
    End Sub

    ''' <summary>
    ''' Writes nothing when FormIndex is 0 or the form list fails to load. GetGridHTMLXML writes the
    ''' XML island to the writer at once, while the table is buffered in oSB and written last, so
    ''' the island comes before the table in the output.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        Dim strCSS As String = ""
        Dim strHTML As String = ""
        On Error GoTo LocalError
        Dim oSB As New System.Text.StringBuilder("")
        If m_lFormIndex > 0 And oForm.LoadQueryList(m_lFormIndex, True) = True Then
            SubCvtFieldPara()
            ' The form definition's non-zero mask replaces any mask set through properties before
            ' any builder reads it.
            If oForm.DoNewUpdate <> 0 Then
                m_lNewUpdate = oForm.DoNewUpdate
            End If
            ' Done here, before every builder that writes the grid name into HTML or script.
            If m_bMultiGrid Then m_strGridObjeName &= m_lFormIndex

            oSB.Append("<table width='100%' class='MyCtlLv' height='100%' cellSpacing='0' cellPadding='0' border='0'>")
            If m_bRunning Then
                oSB.Append("<TR><TD>")
                GetGridHTMLXML(writer)
                oSB.Append("</TD></TR>")
            End If
            ' Must run before the header and bottom builders. It fills strSettingAddBtn and the
            ' handler names, and it may clear bits in m_lNewUpdate that those builders test.
            InitSysFormListBtn()
            ' Fills the colour, link and image script fields that GetGridHTMLScriptExe emits.
            InitListviewColor()

            ' The top toolbar row appears only in the layout for bit 32 or 32768.
            If (m_lNewUpdate And 32) <> 0 Or (m_lNewUpdate And 2 ^ 15) <> 0 Then
                oSB.Append("<TR><TD>")
                oSB.Append(GetGridHTMLHead)
                oSB.Append("</TD></TR>")
            End If
            oSB.Append(GetGridHTMLStyle)
            oSB.Append("<TR height='100%'><TD width='100%'>")
            ' Builds the grid script. When the grid is not running this call sets m_lShowMSGType
            ' to 1, which the message-bar test just below then sees.
            oSB.Append(GetGridHTMLScriptExe)
            oSB.Append("</TD></TR>")
            ' Shown only when both type and height are positive. The text is oForm.RowCount
            ' between two captions, in a span whose id includes the form index so several grids
            ' stay apart.
            If m_lShowMSGType > 0 And m_lMsgBarHeight > 0 Then
                oSB.Append("<TR height='" & m_lMsgBarHeight & "'><TD><span id='lblMsgBar" & m_lFormIndex & "' style='font-weight:bold;color:blue'>" & G_oSvc.DB_GetFieldCaption(6000032) & " " & oForm.RowCount & " " & G_oSvc.DB_GetFieldCaption(6000033) & "</span></TD></TR>")
            End If
            ' The paged layout puts extra buttons and the row count at the bottom, and shows
            ' nothing there when there are no extra buttons. Otherwise the bottom bar has extra
            ' buttons on the left and standard buttons on the right.
            If (m_lNewUpdate And 32) <> 0 Or (m_lNewUpdate And 2 ^ 15) <> 0 Then
                Dim sPage As String = GetGridHTMLBottomPage
                If sPage.Length > 0 Then
                    oSB.Append("<TR><TD>")
                    oSB.Append(sPage)
                    oSB.Append("</TD></TR>")
                    If m_bAutoHeight Then oSB.Append("<TR height=5><TD></TD></TR>")
                End If
            Else
                Dim sBtn As String = GetGridHTMLBottomBtn()
                If sBtn.Length > 0 Then
                    oSB.Append("<TR><TD>")
                    oSB.Append(sBtn)
                    oSB.Append("</TD></TR>")
                    If m_bAutoHeight Then oSB.Append("<TR><TD></TD></TR>")
                End If
            End If
            oSB.Append("</TABLE>")
            ' Global helpers such as RefreshData, ExpExcel and CvtFDNameToIdx are emitted only
            ' when IsMultiGrid is off; their default grid is obj.
            If m_bMultiGrid = False Then oSB.Append(GetGridHTMLScriptFun)
            ' Raw FunctionBody scripts from SysFormListBtn go after the table in their own script
            ' block.
            If strSettingAddBody.Length > 0 Then
                oSB.Append("<script>" & vbCrLf)
                oSB.Append(strSettingAddBody)
                oSB.Append("</script>" & vbCrLf)
            End If
            writer.Write(oSB.ToString)
        End If
        Exit Sub
' On any failure the form index and error are logged. The XML island may already be written while
' the buffered table is discarded.
LocalError:
        G_oSvc.Sys_WriteDebug("CtlListView Render", "FormList=" & m_lFormIndex.ToString & " " & ErrorToString)
    End Sub

    ''' <summary>
    ''' Top toolbar for the paged layout: a spacer cell only with bit 32, search buttons and row
    ''' count, the overflow warning, standard buttons and a settings icon. The hidden txtListQry
    ''' holds the Base64 of the extra SQL plus privilege SQL, which ExpExcel reads.
    ''' GetGridHTMLBottomBtn writes the same field, but Render calls only one of the two for a given
    ''' mask.
    ''' </summary>
    Private Function GetGridHTMLHead() As String
        Dim oSB As New System.Text.StringBuilder("")
        oSB.Append("<div>")
        oSB.Append("<table width ='100%' height=25 class='MyCtlLv'>")
        oSB.Append("<TR>")
        If (m_lNewUpdate And 32) <> 0 Then oSB.Append("<TD width =10></TD>")
        oSB.Append("<TD align ='left'>")
        oSB.Append(GetGridHTMLPageRowCount(True))
        If m_bOverFlow Then oSB.Append(GetGridHTMLOverRows)
        oSB.Append("</TD>")

        oSB.Append(ProcessDisableBtn(GetStandarBtn(False)))

        oSB.Append("<TD width ='33'><a class='syssetbtn' onclick='DoSettingListview(0," & m_lFormIndex & "," & m_strGridObjeName & ")' Title='自定义表格显示内容'><i class='fa fa-cog' ></i></a><input type='hidden' name='txtListQry' id='txtListQry' value='" & G_oSvc.SB_Base64Encode(m_strAttSQL & " " & oForm.ListPrvAttSQL) & "'/></TD>")
        oSB.Append("</TR>")
        oSB.Append("</table>")
        oSB.Append("</div>")
        Return oSB.ToString
    End Function

    ''' <summary>
    ''' Returns an empty string when there are no extra buttons, and the bottom row count is then
    ''' omitted too.
    ''' </summary>
    Private Function GetGridHTMLBottomPage() As String
        Dim oSB As New System.Text.StringBuilder("")
        Dim sBtn As String = ProcessDisableBtn(m_strAddBtn & strSettingAddBtn)
        If sBtn.Length > 0 Then
            oSB.Append("<div>")
            oSB.Append("<table width ='100%' class='MyCtlLv' cellSpacing='4px'>")
            oSB.Append("<TR>")
            oSB.Append("<TD width =10>")
            oSB.Append("</TD>")
            oSB.Append("<TD align ='left'>")
            oSB.Append(sBtn)
            oSB.Append("</TD>")
            oSB.Append("<TD align='right'>")
            oSB.Append(GetGridHTMLPageRowCount(False))
            oSB.Append("</TD>")
            oSB.Append("</TR>")
            oSB.Append("</table>")
            oSB.Append("</div>")
        End If
        Return oSB.ToString
    End Function

    ''' <summary>
    ''' The bar is omitted only when there are no extra buttons and the mask is exactly 1. Standard
    ''' buttons and the settings icon go on the right. Exceptions are logged, and whatever was built
    ''' so far is returned.
    ''' </summary>
    Private Function GetGridHTMLBottomBtn() As String
        Dim strRes As String = ""
        Try
            Dim bBottomAdd As String = ProcessDisableBtn(m_strAddBtn & strSettingAddBtn)
            Dim bBottomStd As String = ProcessDisableBtn(GetStandarBtn(False))
            If bBottomAdd.Length > 0 Or m_lNewUpdate <> 1 Then
                strRes = "<div><table width ='100%' class='MyCtlLv' cellSpacing='4px'><TR><TD width =20></TD><TD align ='left'>" & bBottomAdd & "</TD><TD align='right'>" & bBottomStd & "</TD>"
                strRes += "<TD width ='33'><a class='sysbutton' onclick='DoSettingListview(0," & m_lFormIndex & "," & m_strGridObjeName & ")' Title='自定义表格显示内容'><i class='fa fa-cog iconBtn' ></i></a><input type='hidden' name='txtListQry' id='txtListQry' value='" & G_oSvc.SB_Base64Encode(m_strAttSQL & " " & oForm.ListPrvAttSQL) & "'/></TD>"
                strRes += "</TR></table></div>"
            End If
        Catch ex As Exception
            G_oSvc.Sys_WriteDebug("GetGridHTMLBottomBtn", "FormList=" & m_lFormIndex.ToString & " " & ex.Message)
        End Try
        Return strRes
    End Function


    ''' <summary>
    ''' Each standard button appears only when its bit is set in m_lNewUpdate. Its icon class comes
    ''' from a system value, with a Font Awesome class as fallback, and its caption and tooltip are
    ''' joined by a comma for GetOneAddBtn to split. A handler name from SysFormListBtn replaces the
    ''' default DoOp function. bAlignLeft only sets the cell alignment.
    ''' </summary>
    Private Function GetStandarBtn(bAlignLeft As Boolean) As String
        Dim oSB As New System.Text.StringBuilder("")
        Dim strJS As String = ""
        If bAlignLeft Then oSB.Append("<TD align='left'>") Else oSB.Append("<TD align='right'>")
        ' The OnCellMode helper always targets obj. It switches between single-cell mode and the
        ' row mode that matches IsMultiSel.
        If m_bCellMode Then
            If m_bMultiSel Then
                oSB.Append("<script>function OnCellMode(bChk){if(bChk)obj.setSelectionMode('single-cell');else obj.setSelectionMode('multi-row');}</script>")
            Else
                oSB.Append("<script>function OnCellMode(bChk){if(bChk)obj.setSelectionMode('single-cell');else obj.setSelectionMode('single-row');}</script>")
            End If
        End If
        Dim strImg As String = ""
        strImg = G_oSvc.DB_GetSystemValue(10152)
        If strImg.Length = 0 Then strImg = "fa fa-refresh iconBtn"
        ' Refresh (bit 256) shows the wait overlay when IsWait is on and disables its own button
        ' before calling RefreshData.
        If (m_lNewUpdate And 256) <> 0 Then oSB.Append(GetOneAddBtn(0, "BtnRefresh", G_oSvc.DB_GetFieldCaption(7004038) & "," & G_oSvc.DB_GetFieldCaption(7004039), strImg, "", IIf(m_bWait = True, "G_ShowWaitQry();", "") & " $('#BtnRefresh').linkbutton('disable');" & "RefreshData()", True, False))
        strImg = G_oSvc.DB_GetSystemValue(10153)
        If strImg.Length = 0 Then strImg = "fa fa-plus iconBtn"
        If (m_lNewUpdate And 2) <> 0 Then
            If strSettingFunNew.Length = 0 Then
                oSB.Append(GetOneAddBtn(0, "BtnNew", G_oSvc.DB_GetFieldCaption(7004000) & "," & G_oSvc.DB_GetFieldCaption(7004001), strImg, "", modCtlCommon.ConvertGridJSFuntion(m_bMultiGrid, "", oForm.FormIndex, "DoOpNew", 0), True, bDisableNew))
            Else
                oSB.Append(GetOneAddBtn(0, "BtnNew", G_oSvc.DB_GetFieldCaption(7004000) & "," & G_oSvc.DB_GetFieldCaption(7004001), strImg, "", modCtlCommon.ConvertGridJSFuntion(m_bMultiGrid, "", oForm.FormIndex, strSettingFunNew, 0), True, bDisableNew))
            End If
        End If
        strImg = G_oSvc.DB_GetSystemValue(10154)
        If strImg.Length = 0 Then strImg = "fa fa-pencil iconBtn"
        ' In this single-line nested If, the Else belongs to the innermost If. With bit 4 set and
        ' update not disabled, an empty strSettingFunUpdate gives DoOpEdit and a non-empty one
        ' gives the custom handler. With update disabled no button appears.
        If (m_lNewUpdate And 4) <> 0 Then If bDisableUpdate = False Then If strSettingFunUpdate.Length = 0 Then oSB.Append(GetOneAddBtn(0, "BtnUpdate", G_oSvc.DB_GetFieldCaption(7004020) & "," & G_oSvc.DB_GetFieldCaption(7004021), strImg, "", modCtlCommon.ConvertGridJSFuntion(m_bMultiGrid, "0", oForm.FormIndex, "DoOpEdit", 0), False, bDisableUpdate)) Else oSB.Append(GetOneAddBtn(0, "BtnUpdate", G_oSvc.DB_GetFieldCaption(7004020) & "," & G_oSvc.DB_GetFieldCaption(7004021), strImg, "", modCtlCommon.ConvertGridJSFuntion(m_bMultiGrid, "0", oForm.FormIndex, strSettingFunUpdate, 0), False, False))
        strImg = G_oSvc.DB_GetSystemValue(10155)
        If strImg.Length = 0 Then strImg = "fa fa-times iconBtn"
        If (m_lNewUpdate And 16) <> 0 Then
            If strSettingFunDelete.Length = 0 Then
                oSB.Append(GetOneAddBtn(0, "BtnDel", G_oSvc.DB_GetFieldCaption(7004016) & "," & G_oSvc.DB_GetFieldCaption(7004017), strImg, "", modCtlCommon.ConvertGridJSFuntion(m_bMultiGrid, "", oForm.FormIndex, "DoOpDel", 0), False, bDisableDelete))
            Else
                oSB.Append(GetOneAddBtn(0, "BtnDel", G_oSvc.DB_GetFieldCaption(7004016) & "," & G_oSvc.DB_GetFieldCaption(7004017), strImg, "", modCtlCommon.ConvertGridJSFuntion(m_bMultiGrid, "", oForm.FormIndex, strSettingFunDelete, 0), False, bDisableDelete))
            End If
        End If
        strImg = G_oSvc.DB_GetSystemValue(10156)
        If strImg.Length = 0 Then strImg = "fa fa-print iconBtn"
        ' The Else again belongs to the inner test. With bit 64 set, DoOpPrint is used unless
        ' strSettingFunPrint names a custom print handler.
        If (m_lNewUpdate And 64) <> 0 Then If strSettingFunPrint.Length = 0 Then oSB.Append(GetOneAddBtn(0, "BtnPrint", G_oSvc.DB_GetFieldCaption(7004006) & "," & G_oSvc.DB_GetFieldCaption(7004007), strImg, "", modCtlCommon.ConvertGridJSFuntion(m_bMultiGrid, "", oForm.FormIndex, "DoOpPrint", 0), False, False)) Else oSB.Append(GetOneAddBtn(0, "BtnPrint", G_oSvc.DB_GetFieldCaption(7004006) & "," & G_oSvc.DB_GetFieldCaption(7004007), strImg, "", modCtlCommon.ConvertGridJSFuntion(m_bMultiGrid, "", oForm.FormIndex, strSettingFunPrint, 0), False, False))
        strImg = G_oSvc.DB_GetSystemValue(10157)
        If strImg.Length = 0 Then strImg = "fa fa-external-link iconBtn"
        ' Direct print (bit 128) passes the form index and the same Base64 SQL text as txtListQry
        ' straight into the onclick call.
        If (m_lNewUpdate And 128) <> 0 Then oSB.Append(GetOneAddBtn(0, "BtnPrtDirect", G_oSvc.DB_GetFieldCaption(7004042) & "," & G_oSvc.DB_GetFieldCaption(7004043), strImg, "", "DoOpPrtDir(" & oForm.FormIndex & ",""" & G_oSvc.SB_Base64Encode(m_strAttSQL & " " & oForm.ListPrvAttSQL) & """)", False, False))
        strImg = G_oSvc.DB_GetSystemValue(10158)
        If strImg.Length = 0 Then strImg = "fa fa-file-excel-o iconBtn"
        If (m_lNewUpdate And 512) <> 0 Then oSB.Append(GetOneAddBtn(0, "BtnExcel", G_oSvc.DB_GetFieldCaption(7004050) & "," & G_oSvc.DB_GetFieldCaption(7004051), strImg, "", "ExpExcel()", False, False))
        oSB.Append("</TD>")
        Return oSB.ToString
    End Function


    ''' <summary>
    ''' Every rule is scoped to #&lt;grid name&gt; except the selected-row rule and the row-height
    ''' rule, which apply to all grids on the page. With IsAutoHeight on, no fixed height is written
    ''' and the script later sets 100%.
    ''' </summary>
    Private Function GetGridHTMLStyle() As String
        Dim i As Integer
        Dim strFontControl As String
        Dim strSelColor As String
        Dim strSelFontColor As String
        Dim strTemp As String
        Dim oSB As New System.Text.StringBuilder("")
        oSB.Append("<style> " & vbCrLf)
        If m_bAutoHeight = False Then
            oSB.Append("#" & m_strGridObjeName & " {height: " & System.Convert.ToString(m_lFormHeight) & "px; width: 100%;}" & vbCrLf)
        Else
            oSB.Append("#" & m_strGridObjeName & " {width: 100%;}" & vbCrLf)
        End If
        oSB.Append("#" & m_strGridObjeName & " .aw-row-selector {text-align: center;width:" & SubGetIndexColWid() & "px}" & vbCrLf)
        ' Fallbacks are written back to the fields, so FontStyleText and FontStyleHeader return
        ' the resolved value afterwards.
        If m_strFontText.Length = 0 Then
            m_strFontText = G_oSvc.DB_GetSystemValue(10103)
            If m_strFontText.Length = 0 Then m_strFontText = "font-family:Arial;font-size:12px;"
        End If
        If m_strFontHeader.Length = 0 Then
            m_strFontHeader = G_oSvc.DB_GetSystemValue(10102)
            If m_strFontHeader.Length = 0 Then m_strFontHeader = "font-family:Arial;font-size:11px;"
        End If
        oSB.Append("#" & m_strGridObjeName & " .aw-grid-cell {" & m_strFontText & "}" & vbCrLf)
        oSB.Append("#" & m_strGridObjeName & " .aw-item-text {" & m_strFontHeader & "}" & vbCrLf)
        oSB.Append("#" & m_strGridObjeName & " .aw-scroll-bars {scrollbar-face-color: Lavender; scrollbar-track-color: buttonface;}")
        strSelColor = G_oSvc.DB_GetSystemValue(10146)
        If strSelColor.Length = 0 Then strSelColor = "#FFFF66"
        strSelFontColor = G_oSvc.DB_GetSystemValue(10147)
        If strSelFontColor.Length = 0 Then strSelFontColor = "blue"
        oSB.Append(".aw-rows-selected{font-weight: bold;COLOR: " & strSelFontColor & "!important;background-color:" & strSelColor & "!important;} " & vbCrLf)
        ' Columns whose SQLOperator is 1 or more get right-aligned footer cells.
        For i = 0 To oForm.FieldCount - 1
            If oForm.Fields(i).SQLOperator >= 1 Then oSB.Append("#" & m_strGridObjeName & " .aw-grid-footers .aw-column-" & i.ToString & "{text-align: right}" & vbCrLf)
        Next
        Dim strCvtStyle As String = oForm.GetParaString(100, m_strGridObjeName)
        ' The replacement needs that exact rule text from GetParaString(100). It shows column 0 at
        ' 22 pixels for the check boxes instead of hiding it.
        If m_bCheckBox Then strCvtStyle = strCvtStyle.Replace(".aw-column-0{text-align: center;display: none!important;}", ".aw-column-0{text-align: center;width: 22px;}")
        oSB.Append(InitListviewLinkStyle(m_strGridObjeName))
        oSB.Append(strCvtStyle & vbCrLf)
        oSB.Append("#" & m_strGridObjeName & " .aw-grid-row {border-bottom: 1px solid threedlightshadow;}")
        oSB.Append("#" & m_strGridObjeName & " .aw-grid-cell {border-right: 1px solid threedlightshadow;}")

        oSB.Append(".aw-strict #" & m_strGridObjeName & " .aw-grid-cell {padding-right: 3px;}")
        oSB.Append(".aw-strict #" & m_strGridObjeName & " .aw-grid-row {padding-bottom: 3px;}")

        strSelColor = G_oSvc.DB_GetSystemValue(10145)
        If strSelColor.Length = 0 Then strSelColor = "#eef7ff"
        oSB.Append("#" & m_strGridObjeName & " .aw-alternate-odd {background: " & strSelColor & "} ")
        ' Row height is set only when positive, from the property or from system value 10106 read
        ' in OnInit.
        If m_lHeightRow > 0 Then oSB.Append(".aw-grid-row {height:" & m_lHeightRow.ToString & "px;line-height:" & m_lHeightRow.ToString & "px;}" & vbCrLf)
        oSB.Append("</style>" & vbCrLf)
        Return oSB.ToString
    End Function

    ''' <summary>
    ''' Search buttons come first only in the top variant. Both variants show oForm.RowCount between
    ''' two captions.
    ''' </summary>
    Private Function GetGridHTMLPageRowCount(bTop As Boolean) As String
        Dim strRes As String = ""
        If bTop Then strRes = strRes & GetSearchBtn()
        strRes = strRes & "<font style='font-weight:bold;color:blue'><span id='lblPerPage'>  " & G_oSvc.DB_GetFieldCaption(6000032) & " " & oForm.RowCount & " " & G_oSvc.DB_GetFieldCaption(6000033) & "</span></font>" & vbCrLf
        Return strRes
    End Function

    ''' <summary>
    ''' Builds the grid script in this order: create and reset the grid; attach data and handlers;
    ''' headers, columns and frozen columns; cell buttons and editable columns; row count; selection
    ''' mode; colour, image and tooltip scripts; footer; virtual mode; size and check-box behaviour.
    ''' It then writes the grid with document.write and selects the first row. Later
    ''' setSelectionMode calls replace the check-box marker mode unless IsMultiSel is on and cell
    ''' mode is off.
    ''' </summary>
    Private Function GetGridHTMLScriptExe() As String
        Dim I As Integer
        Dim L As Integer
        Dim strTemp As String
        Dim bCellTemp As Boolean
        Dim lMaxRow As Integer
        Dim oSB As New System.Text.StringBuilder("")
        oSB.Append("<script>" & vbCrLf & vbCrLf)
        oSB.Append("var " & m_strGridObjeName & " = new AW.UI.Grid;" & vbCrLf)
        oSB.Append("" & m_strGridObjeName & ".clearCellModel();" & vbCrLf)
        oSB.Append("" & m_strGridObjeName & ".clearRowModel();" & vbCrLf)
        oSB.Append("" & m_strGridObjeName & ".clearScrollModel();" & vbCrLf)
        oSB.Append("" & m_strGridObjeName & ".clearSelectedModel();" & vbCrLf)
        oSB.Append("" & m_strGridObjeName & ".clearSortModel();" & vbCrLf)
        oSB.Append("" & m_strGridObjeName & ".setId('" & m_strGridObjeName & "');" & vbCrLf)
        oSB.Append("var data = new AW.XML.Table;" & vbCrLf)
        ' Without data, the message bar is forced on, and double-click and Enter handlers are
        ' wired only for remote data, with option 1.
        If m_bRunning = False Then
            m_lShowMSGType = 1
            Dim strFunctionName As String = "DoOpEdit"
            If strSettingFunUpdate.Length > 0 Then strFunctionName = strSettingFunUpdate
            If m_lReqDataType <> 0 Then
                oSB.Append("" & m_strGridObjeName & ".onRowDoubleClicked = function(event, rowidx){" & strFunctionName & "(" & m_strGridObjeName & "," & oForm.FormIndex & ",1,rowidx)};" & vbCrLf)
                oSB.Append("" & m_strGridObjeName & ".onKeyEnter = function(event){" & strFunctionName & "(" & m_strGridObjeName & "," & oForm.FormIndex & ",1)};" & vbCrLf)
            End If
        Else
            If m_lReqDataType = 0 Then
                ' Binds to the island written by GetGridHTMLXML. Both ids are xmlDataListViewMy
                ' plus the form index, so they must stay in step.
                oSB.Append("var xml = document.getElementById('xmlDataListViewMy" & m_lFormIndex & "');" & vbCrLf)
                oSB.Append("data.setXML(xml);")
                oSB.Append("" & m_strGridObjeName & ".setCellModel(data);" & vbCrLf)
            End If
            ' Double-click and Enter open the row when bit 4, bit 8 or IsDblClickEvent is set and
            ' there are rows. Option 1 instead of 0 is passed when update is disabled.
            ' GetAWErrorValue 6 suppresses both handlers.
            If ((m_lNewUpdate And 4) <> 0 Or (m_lNewUpdate And 8) <> 0 Or m_bDblClickEvent) And oForm.RowCount > 0 Then
                Dim strFunctionName As String = "DoOpEdit"
                Dim strOption As String = "0"
                If bDisableUpdate Then strOption = "1"
                If strSettingFunUpdate.Length > 0 Then strFunctionName = strSettingFunUpdate
                If GetAWErrorValue(G_oSvc) <> 6 Then
                    oSB.Append("" & m_strGridObjeName & ".onRowDoubleClicked = function(event, rowidx){" & strFunctionName & "(" & m_strGridObjeName & "," & oForm.FormIndex & "," & strOption & ",rowidx)};" & vbCrLf)
                    oSB.Append("" & m_strGridObjeName & ".onKeyEnter = function(event){" & strFunctionName & "(" & m_strGridObjeName & "," & oForm.FormIndex & "," & strOption & ")};" & vbCrLf)
                End If
            End If
        End If
        ' GetAWErrorValue 7 makes header clicks return true, and 8 skips the header text.
        If GetAWErrorValue(G_oSvc) = 7 Then oSB.Append("" & m_strGridObjeName & ".onHeaderClicked = function(event, index){return true;};" & vbCrLf)
        If GetAWErrorValue(G_oSvc) <> 8 Then oSB.Append("" & m_strGridObjeName & ".setHeaderText([" & oForm.GetParaString(1, "") & "]);" & vbCrLf)
        oSB.Append("" & m_strGridObjeName & ".setColumnCount(" & oForm.FieldCount & ");" & vbCrLf)
        If m_lFixColLeft > 0 Then oSB.Append("" & m_strGridObjeName & ".setFixedLeft(" & m_lFixColLeft.ToString & ");" & vbCrLf)
        If m_lFixColRight > 0 Then oSB.Append("" & m_strGridObjeName & ".setFixedRight(" & m_lFixColRight.ToString & ");" & vbCrLf)

        oSB.Append(m_strRowBtnFun)
        ' Check-box mode uses marker selection and a header check box that checks or clears all
        ' rows. setCurrentRow(-1) starts with no current row.
        If m_bCheckBox Then
            oSB.Append("" & m_strGridObjeName & ".setSelectionMode('multi-row-marker');")
            oSB.Append("var oChk = new AW.UI.CheckBox;")
            oSB.Append("oChk.setId('lvChk');")
            oSB.Append("oChk.onControlValueChanged = function(value){" & m_strGridObjeName & ".chkAll(value);};")
            oSB.Append("" & m_strGridObjeName & ".setHeaderTemplate(oChk, 0);")
            oSB.Append("" & m_strGridObjeName & ".setCurrentRow(-1);")
            Dim bSelCol As Boolean = False
            ' The loop sets bSelCol on every pass, so it ends True whenever the form has at least
            ' one field. Row selection then also calls DoSelTotal.
            For I = 0 To oForm.FieldCount - 1
                bSelCol = True
            Next
            If bSelCol = False Then
                oSB.Append("" & m_strGridObjeName & ".onRowSelectedChanged=function(bselect,index){if(bselect)" & m_strGridObjeName & ".setCurrentRow(index);};")
            Else
                oSB.Append("" & m_strGridObjeName & ".onRowSelectedChanged=function(bselect,index){if(bselect)" & m_strGridObjeName & ".setCurrentRow(index);DoSelTotal();};")
            End If
        End If
        Dim ischange As Boolean = False
        ' Every ColorType 3 field becomes an editable input column and forces cell mode for the
        ' rest of this render. onCellValidating is one handler for the whole grid, so with several
        ' such fields the last one with a script wins.
        For I = 0 To oForm.FieldCount - 1
            If oForm.Fields(I).ColorType = 3 Then
                m_bCellMode = True
                ischange = True
                oSB.Append("var oMyInput" & I & " = new AW.Templates.Input;")
                oSB.Append("" & m_strGridObjeName & ".setCellEditable(true," & I & ");")
                oSB.Append("" & m_strGridObjeName & ".setCellTemplate(oMyInput" & I & ", " & I & ");")
                If oForm.Fields(I).ColorScript.Length > 0 Then
                    oSB.Append("" & m_strGridObjeName & ".onCellValidating = function(strInput, lCol, lRow){")
                    oSB.Append(oForm.Fields(I).ColorScript)
                    oSB.Append("};")

                End If
            End If
        Next
        oSB.Append(m_strColURLFun)
        oSB.Append(oForm.GetParaString(103, m_strGridObjeName) & vbCrLf)
        ' Caps the displayed rows at MaxRow: 5000 rows with MaxRow 1000 gives setRowCount(1000),
        ' and MaxRow 0 keeps all 5000.
        lMaxRow = CInt(oForm.RowCount)
        If m_lMaxRow > 0 And lMaxRow > m_lMaxRow Then
            lMaxRow = m_lMaxRow
        End If
        oSB.Append("" & m_strGridObjeName & ".setRowCount(" & lMaxRow.ToString & ");" & vbCrLf)
        ' With inline data the row-number column appears only when there are rows; with remote
        ' data it is always shown. Numbers are the row position plus 1.
        If m_lReqDataType = 0 Then
            If CDbl(oForm.RowCount) > 0 Then
                oSB.Append("" & m_strGridObjeName & ".setSelectorVisible(true);" & vbCrLf)
                oSB.Append("" & m_strGridObjeName & ".setSelectorText(function(i){return this.getRowPosition(i)+1});" & vbCrLf)
            End If
        Else
            oSB.Append("" & m_strGridObjeName & ".setSelectorVisible(true);" & vbCrLf)
            oSB.Append("" & m_strGridObjeName & ".setSelectorText(function(i){return this.getRowPosition(i)+1});" & vbCrLf)
        End If

        oSB.Append(oForm.GetParaString(101, m_strGridObjeName) & vbCrLf)
        ' Cell mode wins. Otherwise multi-row is used only with multi-selection and no editable
        ' column or check box, and single-row is used without multi-selection.
        If m_bCellMode Then
            oSB.Append("" & m_strGridObjeName & ".setSelectionMode('single-cell'); " & vbCrLf)
        Else
            If m_bMultiSel Then
                If ischange = False And m_bCheckBox = False Then oSB.Append("" & m_strGridObjeName & ".setSelectionMode('multi-row'); " & vbCrLf)
            Else
                oSB.Append("" & m_strGridObjeName & ".setSelectionMode('single-row');" & vbCrLf)
            End If
        End If
        ' defineRowProperty computes a background for each row from m_strColorFunBack, which runs
        ' with row in scope; the row template reads that property back.
        If m_strColorFunBack.Length > 0 Then
            oSB.Append("" & m_strGridObjeName & ".defineRowProperty('background', function(row){" & m_strColorFunBack & "});")
            oSB.Append("" & m_strGridObjeName & ".getRowTemplate().setStyle('background', function(){return this.getRowProperty('background')});")
        End If
        If m_strColorFunText.Length > 0 Then oSB.Append(m_strColorFunText)
        If m_strColorHeader.Length > 0 Then oSB.Append(m_strColorHeader)
        If m_strImageCol.Length > 0 Then
            oSB.Append(m_strImageCol)
            oSB.Append("" & m_strGridObjeName & ".setCellImage(" & m_strImageFun & ");")
        End If
        If m_strToolTipFun.Length > 0 Then oSB.Append(m_strToolTipFun)
        If m_lHeightHeader > 0 Then oSB.Append("" & m_strGridObjeName & ".setHeaderHeight(" & m_lHeightHeader.ToString & ");")
        If m_bMultiLine Then oSB.Append("" & m_strGridObjeName & ".getRowTemplate().setClass('text', 'wrap');")
        If m_strImageColFun.Length > 0 Then
            oSB.Append(m_strImageColFun & vbCrLf)
            oSB.Append("" & m_strGridObjeName & ".setCellImage(function(lCol, lRow){")
            oSB.Append(m_strImageMatchFun)
            oSB.Append("});")
        End If
        oSB.Append(GetGridHTMLScriptFooter)
        ' Example for the default case: threshold from system value 10099, falling back to 100.
        ' With 40 rows virtual mode is turned off. With 150 rows, or with 0 rows, the grid default
        ' is kept.
        Select Case m_lVirturalMode
            Case 1
                oSB.Append("" & m_strGridObjeName & ".setVirtualMode(false);")
            Case 2
            Case Else
                lMaxRow = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10099))
                If lMaxRow <= 0 Then lMaxRow = 100
                If CDbl(oForm.RowCount) > 0 And CDbl(oForm.RowCount) < lMaxRow Then
                    oSB.Append("" & m_strGridObjeName & ".setVirtualMode(false);")
                End If
        End Select
        If m_bAutoHeight Then
            oSB.Append("" & m_strGridObjeName & ".setStyle('height', '100%');" & vbCrLf)
            oSB.Append("" & m_strGridObjeName & ".setStyle('width', '100%');" & vbCrLf)
        End If
        If m_bCheckBox And m_bCheckAll Then
            oSB.Append("" & m_strGridObjeName & ".chkAll(true);")
        End If
        ' G_lGridChkRow is a global flag for page script. In check-box row mode a plain row click
        ' toggles that row through DoClickSelect instead of replacing the selection.
        If m_bCheckBox And Not m_bCellMode Then
            oSB.Append("var G_lGridChkRow=1;")
            oSB.Append("" & m_strGridObjeName & ".onRowClicked = function(event, row){DoClickSelect(row);};")
        Else
            oSB.Append("var G_lGridChkRow=0;")
        End If
        ' document.write inserts the grid where this script block sits, inside the table cell
        ' Render opened for it. This is skipped when GetAWErrorValue gives 4.
        If GetAWErrorValue(G_oSvc) <> 4 Then oSB.Append("document.write(" & m_strGridObjeName & ");" & vbCrLf)
        ' Row 0 is preselected only without check boxes, so check-box grids start with no
        ' selection.
        If CDbl(oForm.RowCount) > 0 And m_bCheckBox = False Then oSB.Append("" & m_strGridObjeName & ".setSelectedRows([0]);" & vbCrLf)
        oSB.Append("</script>")
        Return oSB.ToString
    End Function


    ''' <summary>
    ''' A footer row appears only when GetParaString(102) gives footer text; its background comes
    ''' from a system value, with pink as fallback. GetParaString(104) receives the form index as
    ''' text, and its result follows the RooterScript text.
    ''' </summary>
    Private Function GetGridHTMLScriptFooter() As String
        Dim oSB As New System.Text.StringBuilder("")
        Dim strTemp As String = oForm.GetParaString(102, "")
        If strTemp.Length > 0 Then
            oSB.Append("" + m_strGridObjeName + ".setFooterVisible(true);" & vbCrLf)
            oSB.Append("" + m_strGridObjeName + ".setFooterText(" + strTemp + ");" & vbCrLf)
            strTemp = G_oSvc.DB_GetSystemValue(10148)
            If strTemp.Length = 0 Then strTemp = "pink"
            oSB.Append("" + m_strGridObjeName + ".getFooterTemplate().setStyle('background', '" + strTemp + "'); " & vbCrLf)
        End If
        If m_strRooterScript.Length > 0 Then oSB.Append(m_strRooterScript & vbCrLf)
        oSB.Append(Me.RooterScript & vbCrLf & oForm.GetParaString(104, CStr(m_lFormIndex)) & vbCrLf)
        Return oSB.ToString
    End Function

    ''' <summary>
    ''' Client helpers for page code. Every grid argument is optional and defaults to obj.
    ''' </summary>
    Private Function GetGridHTMLScriptFun() As String
        Dim oSB As New System.Text.StringBuilder("")
        oSB.Append("<script>" & vbCrLf)
        oSB.Append("function RefreshData()")
        oSB.Append("{")
        ' In a dialog, RefreshData clicks IDCtlReload. In the paged layout it resubmits Form1.
        ' Otherwise it reloads the same URL with location.replace, which adds no history entry.
        If m_bDialog = False Then
            If (m_lNewUpdate And 32) <> 0 Or (m_lNewUpdate And &H8000&) <> 0 Then
                oSB.Append("window.Form1.submit();")
            Else
                oSB.Append("window.location.replace(window.location.href);")
            End If
        Else
            oSB.Append("IDCtlReload.click();")
        End If
        oSB.Append("}" & vbCrLf)
        oSB.Append("function RefreshDataGrid(oGrid)")
        oSB.Append("{")
        oSB.Append("if(oGrid==undefined)oGrid=obj;")
        oSB.Append("oGrid.showData(" & m_lFormIndex & ",""" & Me.m_strAttSQL & " " & oForm.ListPrvAttSQL & """);")
        oSB.Append("}" & vbCrLf)
        oSB.Append("function GetCellValue(lRow,lCol,oGrid){if(oGrid==undefined) oGrid=obj;return oGrid.getCellText(lCol,lRow)}")
        oSB.Append("function SetCellValue(strValue,lRow,lCol,oGrid){if(oGrid==undefined) oGrid=obj;oGrid.setCellText(strValue,lCol,lRow)}")
        oSB.Append("function GetRowCurr(oGrid){if(oGrid==undefined) oGrid=obj; return oGrid.getCurrentRow()}")
        oSB.Append("function DeleteRow(lRow,oGrid){if(oGrid==undefined) oGrid=obj; return oGrid.deleteRow(lRow)}")
        ' Joins the lCol values of the selected rows with commas and drops the last comma.
        ' Example: rows 2 and 5 selected, with column 0 values 17 and 42, gives "17,42"; no
        ' selection gives an empty string.
        oSB.Append("function GetMulSelIDs(oGrid,lCol)")
        oSB.Append("{var strRet=new String('');")
        oSB.Append("if (oGrid==undefined) oGrid=obj;")
        oSB.Append("if (lCol==undefined) lCol=0;")
        oSB.Append("var strIdxs=oGrid.getSelectedData();")
        oSB.Append("var i=0;")
        oSB.Append("for(i=1;i<=SeperateGetCount(strIdxs);i++){strRet=strRet+GetCellValue(SeperateGetItem(strIdxs,i),lCol,oGrid)+',';}")
        oSB.Append("if (strRet.length>0) strRet=strRet.substr(0,strRet.length-1);")
        oSB.Append("return strRet;")
        oSB.Append("}" & vbCrLf)
        oSB.Append("function ExpExcel(oGrid)")
        ' The download URL carries the form index and the value of txtListQry, so it needs the
        ' hidden field written by the top or bottom bar.
        oSB.Append("{var strURL= '../SysForm/SysExcelDownFormList.aspx?FormListIndex=" & oForm.FormIndex & "&txtListQry= '+$('#txtListQry').val();")
        oSB.Append("window.location.href=strURL;}")

        ' Loads rows synchronously from m_strReqDataURL. The SQL is Base64-encoded, and an
        ' increasing ReqIdx makes each request URL different. The new table then replaces the
        ' grid's models and the grid is refreshed.
        If m_bMultiGrid = False Then oSB.Append("var lreqidx=0;function LVDataShow(obj,lListIndex,strAttSQL){lreqidx=lreqidx+1;var strPara=base64encode(strAttSQL);var data = new AW.XML.Table;data.setAsync(false);data.setURL('" & Me.m_strReqDataURL & "?XMLHeader=0&FormListIndex='+lListIndex+'&AttSQL='+strPara+'&ReqIdx='+lreqidx);data.request();obj.clearCellModel();obj.clearRowModel();obj.clearScrollModel();obj.setCellModel(data);obj.refresh();}")

        oSB.Append(GetHTMLCvtFDScript(oForm))
        oSB.Append("function DoOpPrtDir(lFormIndex,strAttSQL){SysDoPrintDir(lFormIndex,strAttSQL);}" & vbCrLf)
        ' Removes lCurr from the selection if present, otherwise adds it, so each click toggles
        ' one row without clearing the others.
        oSB.Append("function DoClickSelect(lCurr){")
        oSB.Append("var rows=" & m_strGridObjeName & ".getSelectedRows();var bExist=false;")
        oSB.Append("for (var i=0; i<rows.length; i++){if(rows[i]==lCurr){rows.splice(i,1);bExist=true;break;}}")
        oSB.Append("if(bExist==false)rows.push(lCurr);")
        oSB.Append("" & m_strGridObjeName & ".setSelectedRows(rows);")
        oSB.Append("}")

        oSB.Append("</script>")
        Return oSB.ToString
    End Function

    ''' <summary>
    ''' Single quotes in the click script become double quotes because the onclick attribute is
    ''' single-quoted. strBtnCap holds caption and tooltip separated by a comma. bPrvAllDisable
    ''' forces the locked state, and bNeverLock overrides both. Example: icon "fa fa-plus" and
    ''' locked gives data-options "iconCls:'fa fa-plus',disabled:true". lBtnType 1 makes an easyui
    ''' split button whose strDataOption names its menu.
    ''' </summary>
    Private Function GetOneAddBtn(lBtnType As Integer, strBtnName As String, strBtnCap As String, strIconCss As String, strDataOption As String, strClickFun As String, bNoDataEnable As Boolean, bPrvLocked As Boolean, Optional lWidth As Integer = 0, Optional bNeverLock As Boolean = False) As String
        Dim strAdd As String = ""
        Dim strTitle As String = ""
        Dim strMenu As String = ""
        Dim strWidth As String = ""
        Dim strButtonCls As String = ""
        strClickFun = strClickFun.Replace("'", """")

        strMenu = G_oSvc.SB_SeperateGetItem(strBtnCap, 1, ",")
        Dim strTip As String = G_oSvc.SB_SeperateGetItem(strBtnCap, 2, ",")
        If Len(strTip) > 0 Then strTip = " Title='" & strTip & "'"
        Dim bPrvLockedNow As Boolean = bPrvLocked
        If bPrvAllDisable Then bPrvLockedNow = True
        If bNeverLock Then bPrvLockedNow = False

        If strIconCss.Length > 0 Then strIconCss = "iconCls:'" & strIconCss & "'"
        If bPrvLockedNow Then
            If strIconCss.Length > 0 Then strIconCss += ","
            strIconCss += "disabled:true"
        ElseIf bNoDataEnable = False Then
            If strIconCss.Length > 0 Then strIconCss += ","

        End If
        strIconCss += strDataOption

        If lWidth > 0 Then strWidth = "style='width:" & lWidth & "px'"
        strButtonCls = "easyui-linkbutton"
        If lBtnType = 1 Then strButtonCls = "easyui-splitbutton"
        strAdd = strAdd & "<a href='#' class='" & strButtonCls & "'" & strTip & " data-options=""" & strIconCss & """ id='" & strBtnName & "' " & strWidth & " onclick='" & strClickFun & "' name='" & strBtnName & "'>" & strMenu & "</a>" & vbCrLf
        Return strAdd
    End Function

    ''' <summary>
    ''' Builds a 20-pixel-high menu button, its item list and a script that creates a MenuButton.
    ''' The click handler takes the clicked LI, or the parent of the clicked element, and passes its
    ''' value to strClickFun. Drop-down mode passes true and 0; otherwise false and
    ''' divQry.offsetHeight, so the page needs a divQry element.
    ''' </summary>
    Private Function GetOneAddBtnMenu(strBtnName As String, strBtnCap As String, strClickFun As String, strSubItems As String, bNoDataEnable As Boolean, lWidth As Integer, bPrvLocked As Boolean, bDropDown As Boolean) As String
        Dim strTemp As String = ""
        Dim strAdd As String = ""
        Dim strTitle As String = ""
        Dim strWidth As String = ""
        Dim strDisabled As String = ""
        Dim i As Integer
        strAdd = G_oSvc.SB_SeperateGetItem(strBtnCap, 1, ",")
        Dim strTip As String = G_oSvc.SB_SeperateGetItem(strBtnCap, 2, ",")
        If Len(strTip) > 0 Then strTip = "Title='" & strTip & "'"
        strTemp = strTemp & "&nbsp;<BUTTON class='menubutton'" & strTip & " id='" & strBtnName & "' style='WIDTH: " & CStr(lWidth) & "px; HEIGHT: " & CStr(20) & "px' name='" & strBtnName & "' " & strDisabled & "  >" & strAdd & "</BUTTON>" & vbCrLf
        strTemp = strTemp & GetOneAddBtnMenuAttach(strBtnName, strSubItems) & vbCrLf
        If bDropDown Then
            strTemp = strTemp & "<script>function " & strBtnName & "MenuClick(){var oLI=this.Sender.tagName=='LI'?this.Sender:this.Sender.parentNode;" & strClickFun & "(oLI.value)};var oMoveBottom = new MenuButton('" & strBtnName & "','" & strBtnName & "Menu'," & strBtnName & "MenuClick,true,0);</script>" & vbCrLf
        Else
            strTemp = strTemp & "<script>function " & strBtnName & "MenuClick(){var oLI=this.Sender.tagName=='LI'?this.Sender:this.Sender.parentNode;" & strClickFun & "(oLI.value)};var oMoveBottom = new MenuButton('" & strBtnName & "','" & strBtnName & "Menu'," & strBtnName & "MenuClick,false,divQry.offsetHeight);</script>" & vbCrLf
        End If

        Return strTemp
    End Function

    ''' <summary>
    ''' strSubItems holds value,caption pairs. Example: "1,Open,2,Close" has 4 items, so the loop
    ''' runs to 2 and makes LI value=1 Open and LI value=2 Close. With 5 items the bound is 2.5, the
    ''' loop still stops at 2, and the unpaired item is ignored.
    ''' </summary>
    Private Function GetOneAddBtnMenuAttach(strBtnName As String, strSubItems As String) As String
        Dim strTemp As String = ""
        Dim i As Integer
        strTemp = "<DIV class=buttonmenu id='" & strBtnName & "Menu'>"
        strTemp = strTemp & "<UL>"
        For i = 1 To G_oSvc.SB_SeperateGetCount(strSubItems, ",") / 2
            strTemp = strTemp & "<LI value=" & G_oSvc.SB_SeperateGetItem(strSubItems, (i - 1) * 2 + 1, ",") & " locked=0>" & G_oSvc.SB_SeperateGetItem(strSubItems, (i - 1) * 2 + 2, ",") & "</LI>"
        Next i
        strTemp = strTemp & "</UL>"
        strTemp = strTemp & "</DIV>"
        Return strTemp
    End Function

    ''' <summary>
    ''' The xml element is always written, even when empty, because the grid script looks it up by
    ''' id. Overflow is flagged when the row count is above a positive MaxRow.
    ''' </summary>
    Private Sub GetGridHTMLXML(writer As System.Web.UI.HtmlTextWriter)
        Dim strXML As String = oForm.GetXMLList(m_lFormIndex, m_strAttSQL, m_lMaxRow, m_bWithQryPrv)
        If strXML.Length > 0 Then
            If m_lMaxRow > 0 And CDbl(oForm.RowCount) > m_lMaxRow Then
                m_bOverFlow = True
            End If
            ' Without privilege SQL, a form marked IsMustPrvQry shows no rows. The red message
            ' goes to Page.Response, not to the writer.
            If oForm.ListPrvAttSQL.Length = 0 And m_bMustPrvQry Then
                strXML = ""
                Me.Page.Response.Write("<font color='red'>This Form Must With Query Previlige!</font>")
            End If
        End If
        writer.Write("<xml id='xmlDataListViewMy" & m_lFormIndex & "'>")
        writer.Write(strXML)
        writer.Write("</xml>")
    End Sub

    ''' <summary>
    ''' Client-side twin of CvtFDNameToIdx. Names without a dot are matched without case against the
    ''' GetParaString(2) list, and names with a dot against GetParaString(4). It returns the first
    ''' matching position, or -1.
    ''' </summary>
    Private Function GetHTMLCvtFDScript(ByRef oForm As CalvoBex.SysFormList) As String
        Dim oSB As New System.Text.StringBuilder("function CvtFDNameToIdx(strFDName)")
        oSB.Append("{")
        oSB.Append("var ArrFD=new Array(" + oForm.GetParaString(2, "") + ");")
        oSB.Append("var ArrFDTab=new Array(" + oForm.GetParaString(4, "") + ");")
        oSB.Append("var i = 0;")
        oSB.Append("var lRet=-1;")
        oSB.Append("strFDName=new String(strFDName);")
        oSB.Append("strFDName=strFDName.toUpperCase();")
        oSB.Append("var Item=/\./;")
        oSB.Append("var lIndex=strFDName.search(Item);")
        oSB.Append("if (lIndex<0){")
        oSB.Append(" for(i=0;i<ArrFD.length;i++)")
        oSB.Append(" if (strFDName==ArrFD[i].toUpperCase())")
        oSB.Append(" return i;")
        oSB.Append("}else{")
        oSB.Append("for(i=0;i<ArrFDTab.length;i++)")
        oSB.Append("if (strFDName==ArrFDTab[i].toUpperCase())")
        oSB.Append("return i;")
        oSB.Append("}")
        oSB.Append(" return lRet;")
        oSB.Append(" }" & vbCrLf)
        Return oSB.ToString
    End Function

    ''' <summary>
    ''' Bit 32 adds the search button and, when system value 10104 is positive and bit 65536 is
    ''' clear, a QueryClear reset button. The trailing spaces separate the buttons from the row
    ''' count.
    ''' </summary>
    Private Function GetSearchBtn() As String
        Dim oSB As New System.Text.StringBuilder("")
        Dim strImg As String = ""

        strImg = G_oSvc.DB_GetSystemValue(10150)
        If strImg.Length = 0 Then strImg = "fa fa-search-plus iconBtn"
        If (m_lNewUpdate And 32) <> 0 Then
            Dim oBtnSearch As System.Web.UI.WebControls.Button = New System.Web.UI.WebControls.Button
            oBtnSearch.ID = "BtnSearch"
            ' The search button posts back through a postback reference built for a Button created
            ' here with ID BtnSearch. Before that it shows the wait overlay when IsWait is on and
            ' disables itself. Its width is 80 pixels.
            oSB.Append(GetOneAddBtn(0, "BtnSearch", G_oSvc.DB_GetFieldCaption(7004002) & "," & G_oSvc.DB_GetFieldCaption(7004003), strImg, "", IIf(m_bWait = True, "G_ShowWaitQry();", "") & "$('#BtnSearch').linkbutton('disable');" & Me.Page.ClientScript.GetPostBackEventReference(oBtnSearch, ""), True, False, 80))
            strImg = G_oSvc.DB_GetSystemValue(10151)
            If strImg.Length = 0 Then strImg = "fa fa-recycle iconBtn"
            If G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10104)) > 0 Then
                If (m_lNewUpdate And 65536) = 0 Then
                    oSB.Append(GetOneAddBtn(0, "BtnQryReset", G_oSvc.DB_GetFieldCaption(7003996) & "," & G_oSvc.DB_GetFieldCaption(7003997), strImg, "", "QueryClear()", True, False))
                End If
            End If
        End If

        strImg = G_oSvc.DB_GetSystemValue(10159)
        If strImg.Length = 0 Then strImg = "fa fa-search-plus iconBtn"
        ' Bit 32768 adds the extended-search menu, even when bit 32 is off.
        If (m_lNewUpdate And 32768) <> 0 Then oSB.Append(GetSearchBtnMenu("BtnSearchEx"))
        oSB.Append("&nbsp;&nbsp;&nbsp;&nbsp;")
        Return oSB.ToString
    End Function
    ''' <summary>
    ''' Builds an 80-pixel menu button with the same MenuButton wiring as GetOneAddBtnMenu, plus a
    ''' ShowQueryEx function that the menu click calls.
    ''' </summary>
    Private Function GetSearchBtnMenu(strBtnName As String) As String
        Dim oSB As New System.Text.StringBuilder("")
        Dim strMenu As String = ""
        Dim strAdd As String = G_oSvc.DB_GetFieldCaption(7003998)
        Dim strSubs As String
        Dim strTip As String = G_oSvc.DB_GetFieldCaption(7003999)
        If Len(strTip) > 0 Then strTip = "Title='" & strTip & "'"
        Dim strClkFun As String = "OnSearchEx"

        oSB.Append("&nbsp;<BUTTON class='menubutton80'" & strTip & " id='" & strBtnName & "' style='WIDTH:80px' name='" & strBtnName & "' >" & strAdd & "</BUTTON>" & vbCrLf)
        oSB.Append(GetOneAddBtnMenuAttach(strBtnName, strSubs) & vbCrLf)
        ' The clicked item's value goes to ShowQueryEx as the form index for the SysQueryEx
        ' dialog. A returned value is stored in txtSysQueryEx and Form1 is submitted; a cancelled
        ' dialog clears the field.
        oSB.Append("<script>function " & strBtnName & "MenuClick(){var oLI=this.Sender.tagName=='LI'?this.Sender:this.Sender.parentNode;ShowQueryEx(oLI.value)};var oMoveBottom = new MenuButton('" & strBtnName & "','" & strBtnName & "Menu'," & strBtnName & "MenuClick);" & vbCrLf)
        oSB.Append("function ShowQueryEx(lFormIdx){var strPara='?FormIndex='+lFormIdx;")
        oSB.Append("strcWinStyle='dialogWidth:265pt;dialogHeight:438pt;center:yes;resizable:on;status:no;toolbar:no;menubar:no;scrollbars:no;location:no';") ' Set options for dialog window
        oSB.Append("var strRet=window.showModalDialog('../SysForm/SysQueryEx.aspx'+strPara,'',strcWinStyle);if (strRet != undefined){document.all('txtSysQueryEx').value=strRet;Form1.submit();}else document.all('txtSysQueryEx').value='';}</script>")
        Return oSB.ToString
    End Function

    ''' <summary>
    ''' Buttons stay as built only when data is inline (ReqDataType 0), the grid is running and
    ''' there is at least one row. In every other case each disabled:false in the HTML becomes
    ''' disabled:true. Empty input returns an empty string.
    ''' </summary>
    Private Function ProcessDisableBtn(strBtn As String) As String
        If strBtn.Length = 0 Then Return ""
        Dim strTemp As String = strBtn
        Dim bDisableNow As Boolean = True
        If m_lReqDataType = 0 Then
            If m_bRunning And CDbl(oForm.RowCount) > 0 Then bDisableNow = False
        End If
        If bDisableNow Then strTemp = Replace(strTemp, "disabled:false", "disabled:true")
        Return strTemp
    End Function

    ''' <summary>
    ''' Warning text with m_lMaxRow between two captions; GetGridHTMLHead adds it only when
    ''' m_bOverFlow is set.
    ''' </summary>
    Private Function GetGridHTMLOverRows() As String
        Return "<font style='FONT-WEIGHT:bold;color:red;'>&nbsp;&nbsp;<span id='lbluuu'>" & G_oSvc.DB_GetFieldCaption(6000027) & " " & m_lMaxRow & " " & G_oSvc.DB_GetFieldCaption(6000028) & "!</span></font>"
    End Function

    ''' <summary>
    ''' Counts only fields wider than 50 as exported columns, numbered from 1 and shifted by 1 when
    ''' check boxes add a column. Example: widths 30, 80 (DataType 4) and 100 (DataType 3) with
    ''' check boxes give column 2 a date format and column 3 a number format.
    ''' </summary>
    Private Function GetExpExcelColunFormat() As String
        Dim strTemp As String = ""
        Dim i As Integer
        Dim j As Integer = 0
        Dim k As Integer = 0
        If m_bCheckBox Then k = 1
        For i = 0 To oForm.FieldCount - 1
            If oForm.Fields(i).Width > 50 Then
                j = j + 1
                Select Case oForm.Fields(i).DataType
                    Case 4
                        strTemp += "oSheet.Columns(" & (j + k).ToString & ").NumberFormatLocal= 'yyyy-mm-dd';"
                    Case 3
                        strTemp += "oSheet.Columns(" & (j + k).ToString & ").NumberFormatLocal= '#,##0.00';"
                End Select
            End If
        Next
        Return strTemp
    End Function

    ''' <summary>
    ''' Reads the SysFormListBtn rows for this form and turns each one into a footer button, a cell
    ''' button, a handler override or a hidden standard button. Visible rows also contribute their
    ''' FunctionBody script. The results go into strSettingAddBtn, strSettingAddBody and
    ''' m_strRowBtnFun.
    ''' </summary>
    Private Sub InitSysFormListBtn()
        Dim i As Integer
        Dim strTemp As String
        Dim strTip As String
        Dim strClickFun As String
        Dim strColorJS As String
        Dim strVisSql As String = ""
        Dim strFooterBtn As New System.Text.StringBuilder("")
        Dim strRowBtn As New System.Text.StringBuilder("")
        Dim strCellBtn As New System.Text.StringBuilder("")
        Try
            ' Forms with index 0 or 1 skip the table, and all three result fields end empty.
            If m_lFormIndex > 1 Then
                strVisSql = "Select * from SysFormListBtn Where (FormListIndex=" & m_lFormIndex & ") And ValidFlag=1 Order By ListBtnType,OrderIdx"
                ' Adds the MatchIdx condition so that rows for this match index and rows marked -1
                ' are both kept.
                If m_lMatchIdx >= 0 Then strVisSql = G_oSvc.SB_AddSQLString(strVisSql, " And (MatchIdx=" & m_lMatchIdx & " OR MatchIdx=-1)")
                Dim oTable As DataTable = G_oSvc.DB_ExecSelectSQLTable(strVisSql, False)
                Dim bVis As Boolean
                Dim bNewFlag As Boolean
                Dim strBateMenu As String
                Dim strRowbtnName As String
                Dim strCellbtnName As String
                Dim strJSScript As String
                Dim lBtnIdx As Integer = 0
                For i = 0 To oTable.Rows.Count - 1
                    bVis = True
                    bNewFlag = True
                    ' The VisibleBody script runs only after parameter conversion. A run that
                    ' succeeds with a first result of False hides the button. Script errors are
                    ' logged and leave the button visible.
                    strJSScript = G_oSvc.SB_MyTrim(oTable.Rows(i)("VisibleBody"))
                    strJSScript = ConvertListViewPara(G_oSvc, strJSScript, m_ArrPara, MyBase.Page)
                    If strJSScript.Length > 0 Then
                        Dim objects() As Object = {Nothing}
                        Dim Sscript As New Fennoza.SysScript.SysScript(True)
                        Sscript.SourceCode = strJSScript
                        Try
                            If Sscript.Running(G_oSvc, m_ArrPara, objects) Then
                                If objects(0) = False Then
                                    bVis = False
                                End If
                            End If
                        Catch ex As Exception
                            G_oSvc.Sys_WriteDebug("InitSysFormListBtn-ScritpVisible", "BtnID=" & CStr(G_oSvc.SB_MyVal(oTable.Rows(i)("FormListBtnID"))) & "--" & ex.Message)
                        End Try
                    End If
                    ' Applies only when PrvBtnValIdx + PrvBtnBitIdx is positive. Example: value
                    ' index 3 and bit index 2 hide the button unless privilege value 3 And 4 is
                    ' non-zero.
                    If G_oSvc.SB_MyVal(oTable.Rows(i)("PrvBtnValIdx")) + G_oSvc.SB_MyVal(oTable.Rows(i)("PrvBtnBitIdx")) > 0 Then If (G_oSvc.PV_GetPreviligeValue(G_oSvc.SB_MyVal(oTable.Rows(i)("PrvBtnValIdx"))) And 2 ^ G_oSvc.SB_MyVal(oTable.Rows(i)("PrvBtnBitIdx"))) = 0 Then bVis = False
                    ' Without data, NewShowFlag 1 marks the button as not enabled without data,
                    ' and 2 hides it.
                    If m_bRunning = False Then
                        If G_oSvc.SB_MyVal(oTable.Rows(i)("NewShowFlag")) = 1 Then bNewFlag = False
                        If G_oSvc.SB_MyVal(oTable.Rows(i)("NewShowFlag")) = 2 Then bVis = False
                    End If
                    ' bNewFlag becomes bNoDataEnable in GetOneAddBtn, so DisableType 0 turns it
                    ' off.
                    If G_oSvc.SB_MyVal(oTable.Rows(i)("DisableType")) = 0 Then bNewFlag = False
                    Select Case G_oSvc.SB_MyVal(oTable.Rows(i)("ListBtnType"))
                        Case 0
                            If bVis Then
                                ' A caption index above 1 takes the caption from the caption
                                ' table; otherwise the literal column is used.
                                If G_oSvc.SB_MyVal(oTable.Rows(i)("BtnCaptionIdx")) > 1 Then strTemp = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(oTable.Rows(i)("BtnCaptionIdx"))) Else strTemp = G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnCaption"))
                                If G_oSvc.SB_MyVal(oTable.Rows(i)("BtnTitleIdx")) > 1 Then strTip = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(oTable.Rows(i)("BtnTitleIdx"))) Else strTip = G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnTitle"))
                                strBateMenu = G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnMenuType"))
                                ' Without BtnMenuType a plain button is made. With it, a split
                                ' button is linked to a menu whose id mnu<ID> replaces the
                                ' mnuXXXXX placeholder in the menu HTML.
                                If strBateMenu.Length = 0 Then
                                    strFooterBtn.Append(ProcessDisableBtn(GetOneAddBtn(0, G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnName")), strTemp & "," & strTip, G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnImg")), "", G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionName")), bNewFlag, m_bLocked, 0, IIf(G_oSvc.SB_MyVal(oTable.Rows(i)("PrvLockType")) > 0, True, False))))
                                Else
                                    strRowbtnName = "mnu" & G_oSvc.SB_MyTrim(oTable.Rows(i)("FormListBtnID"))
                                    strClickFun = "menu:'#" & strRowbtnName & "'"
                                    strFooterBtn.Append(ProcessDisableBtn(GetOneAddBtn(1, G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnName")), strTemp & "," & strTip, G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnImg")), strClickFun, G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionName")), bNewFlag, m_bLocked, 0, IIf(G_oSvc.SB_MyVal(oTable.Rows(i)("PrvLockType")) > 0, True, False))))
                                    strFooterBtn.Append(SubCvtBtnJSPara(Replace(strBateMenu, "mnuXXXXX", strRowbtnName), G_oSvc.SB_MyTrim(oTable.Rows(i)("FormListBtnID"))))
                                End If
                            End If
                        Case 50
                            ' Type 50 places a button in every cell of column OrderIdx, but only
                            ' for an index inside the field range. The generated script always
                            ' targets obj.
                            If G_oSvc.SB_MyVal(oTable.Rows(i)("OrderIdx")) >= 0 And G_oSvc.SB_MyVal(oTable.Rows(i)("OrderIdx")) < oForm.FieldCount Then
                                If G_oSvc.SB_MyVal(oTable.Rows(i)("BtnCaptionIdx")) > 1 Then strTemp = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(oTable.Rows(i)("BtnCaptionIdx"))) Else strTemp = G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnCaption"))
                                Dim strOTemp As String = "oTemp" & G_oSvc.SB_MyTrim(oTable.Rows(i)("OrderIdx"))
                                Dim strOBtn As String = "oBtn" & G_oSvc.SB_MyTrim(oTable.Rows(i)("OrderIdx"))
                                strCellBtn.Append("var " & strOTemp & "=new AW.System.Template;")
                                strCellBtn.Append("" & strOTemp & ".setClass('item', 'template');")
                                strCellBtn.Append("" & strOTemp & ".setClass('templates', 'cell');")
                                strCellBtn.Append("var " & strOBtn & "=new AW.UI.Button;")
                                strCellBtn.Append("" & strOBtn & ".setId('" & strOBtn & "');")
                                strCellBtn.Append("" & strOBtn & ".setControlText('" & strTemp & "');")
                                strCellBtn.Append("" & strOBtn & ".setSize(" & G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnWidth")) & ",25);")
                                strCellBtn.Append("" & strOTemp & ".setContent('button', " & strOBtn & ");")
                                strCellBtn.Append("obj.setCellTemplate(" & strOTemp & "," & G_oSvc.SB_MyTrim(oTable.Rows(i)("OrderIdx")) & "); ")
                                strCellBtn.Append("" & strOBtn & ".onControlClicked = function(e) {var lRow = MyGetClickRow(e);" & G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionName")) & "};")
                                ' MyGetClickRow is emitted with the first type-50 row, and lBtnIdx
                                ' counts every type-50 row.
                                If lBtnIdx = 0 Then strCellBtn.Append("function MyGetClickRow(e){return obj.getCurrentRow();}")
                            End If
                            lBtnIdx = lBtnIdx + 1
                        Case 1
                            ' A visible row of type 1, 2, 4 or 6 overrides the handler. A hidden
                            ' one clears bit 2 ^ type: 1 clears 2 (new), 2 clears 4 (update), 4
                            ' clears 16 (delete) and 6 clears 64 (print).
                            If bVis Then strSettingFunNew = G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionName")) Else m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(i)("ListBtnType")))
                        Case 2
                            If bVis Then strSettingFunUpdate = G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionName")) Else m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(i)("ListBtnType")))
                        Case 4
                            If bVis Then strSettingFunDelete = G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionName")) Else m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(i)("ListBtnType")))
                        Case 6
                            If bVis Then strSettingFunPrint = G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionName")) Else m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(i)("ListBtnType")))
                        ' A hidden type 9 clears bit 512 (Excel). A visible one changes nothing.
                        Case 9
                            If bVis Then
                            Else
                                m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(i)("ListBtnType")))
                            End If
                        ' Any other hidden type clears bit 2 ^ type; for example type 8 clears 256
                        ' (refresh) and type 7 clears 128 (direct print).
                        Case Else
                            If bVis = False Then
                                m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(i)("ListBtnType")))
                            End If
                    End Select
                    ' Scripts of visible rows get @BtnID@, @DBCap(n)@, @PrtIdx@ and @PrtSQL@
                    ' replaced, then parameter conversion, before Render writes them after the
                    ' table.
                    strColorJS = G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionBody"))
                    If bVis And strColorJS.Length > 0 Then
                        Dim strJSAfterFix As String
                        strJSAfterFix = SubCvtBtnJSPara(strColorJS, oTable.Rows(i)("FormListBtnID"))
                        strJSAfterFix = Replace(strJSAfterFix, "@PrtIdx@", oForm.TempletIndex)
                        strJSAfterFix = Replace(strJSAfterFix, "@PrtSQL@", m_strAttSQL & " " & oForm.ListPrvAttSQL)
                        strJSAfterFix = ConvertListViewPara(G_oSvc, strJSAfterFix, m_ArrPara, MyBase.Page)
                        strRowBtn.Append(strJSAfterFix & vbCrLf)
                    End If
                Next
            End If
        Catch ex As Exception
            G_oSvc.Sys_WriteDebug("SvrCtrol-InitSysFormListBtn", "未找到SysFormListBtn表！" & ex.Message)
        End Try
        ' Assigned even after a caught failure, so the fields keep whatever was built before the
        ' error.
        strSettingAddBtn = strFooterBtn.ToString()
        strSettingAddBody = strRowBtn.ToString
        m_strRowBtnFun = strCellBtn.ToString
    End Sub

    ''' <summary>
    ''' Follows InitSysFormListBtn row by row. Before the query it lists Redis keys matching
    ''' SysFormListBtn:&lt;form index&gt;:* and shows them joined by *** in a message box. Hidden
    ''' type 9 rows fall into Case Else, which still clears bit 512.
    ''' </summary>
    Private Sub InitSysFormListBtnRedis()
        Dim i As Integer
        Dim strTemp As String
        Dim strTip As String
        Dim strClickFun As String
        Dim strColorJS As String
        Dim strVisSql As String = ""
        Dim strFooterBtn As New System.Text.StringBuilder("")
        Dim strRowBtn As New System.Text.StringBuilder("")
        Dim strCellBtn As New System.Text.StringBuilder("")
        Try
            If m_lFormIndex > 1 Then
                Dim strT As String = ""
                Dim i1 As IEnumerable(Of StackExchange.Redis.RedisKey) = G_oSvc.Redis_Search("SysFormListBtn:" & m_lFormIndex & ":*")
                For Each k As StackExchange.Redis.RedisKey In i1
                    strT &= k.ToString & "***"
                Next
                MsgBox(strT)
                strVisSql = "Select * from SysFormListBtn Where (FormListIndex=" & m_lFormIndex & ") And ValidFlag=1 Order By ListBtnType,OrderIdx"
                If m_lMatchIdx >= 0 Then strVisSql = G_oSvc.SB_AddSQLString(strVisSql, " And (MatchIdx=" & m_lMatchIdx & " OR MatchIdx=-1)")
                Dim oTable As DataTable = G_oSvc.DB_ExecSelectSQLTable(strVisSql, False)
                Dim bVis As Boolean
                Dim bNewFlag As Boolean
                Dim strBateMenu As String
                Dim strRowbtnName As String
                Dim strCellbtnName As String
                Dim strJSScript As String
                Dim lBtnIdx As Integer = 0
                For i = 0 To oTable.Rows.Count - 1
                    bVis = True
                    bNewFlag = True
                    strJSScript = G_oSvc.SB_MyTrim(oTable.Rows(i)("VisibleBody"))
                    strJSScript = ConvertListViewPara(G_oSvc, strJSScript, m_ArrPara, MyBase.Page)
                    If strJSScript.Length > 0 Then
                        Dim objects() As Object = {Nothing}
                        Dim Sscript As New Fennoza.SysScript.SysScript(True)
                        Sscript.SourceCode = strJSScript
                        Try
                            If Sscript.Running(G_oSvc, m_ArrPara, objects) Then
                                If objects(0) = False Then
                                    bVis = False
                                End If
                            End If
                        Catch ex As Exception
                            G_oSvc.Sys_WriteDebug("InitSysFormListBtn-ScritpVisible", "BtnID=" & CStr(G_oSvc.SB_MyVal(oTable.Rows(i)("FormListBtnID"))) & "--" & ex.Message)
                        End Try
                    End If
                    If G_oSvc.SB_MyVal(oTable.Rows(i)("PrvBtnValIdx")) + G_oSvc.SB_MyVal(oTable.Rows(i)("PrvBtnBitIdx")) > 0 Then If (G_oSvc.PV_GetPreviligeValue(G_oSvc.SB_MyVal(oTable.Rows(i)("PrvBtnValIdx"))) And 2 ^ G_oSvc.SB_MyVal(oTable.Rows(i)("PrvBtnBitIdx"))) = 0 Then bVis = False
                    If m_bRunning = False Then
                        If G_oSvc.SB_MyVal(oTable.Rows(i)("NewShowFlag")) = 1 Then bNewFlag = False
                        If G_oSvc.SB_MyVal(oTable.Rows(i)("NewShowFlag")) = 2 Then bVis = False
                    End If
                    If G_oSvc.SB_MyVal(oTable.Rows(i)("DisableType")) = 0 Then bNewFlag = False
                    Select Case G_oSvc.SB_MyVal(oTable.Rows(i)("ListBtnType"))
                        Case 0
                            If bVis Then
                                If G_oSvc.SB_MyVal(oTable.Rows(i)("BtnCaptionIdx")) > 1 Then strTemp = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(oTable.Rows(i)("BtnCaptionIdx"))) Else strTemp = G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnCaption"))
                                If G_oSvc.SB_MyVal(oTable.Rows(i)("BtnTitleIdx")) > 1 Then strTip = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(oTable.Rows(i)("BtnTitleIdx"))) Else strTip = G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnTitle"))
                                strBateMenu = G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnMenuType"))
                                If strBateMenu.Length = 0 Then
                                    strFooterBtn.Append(ProcessDisableBtn(GetOneAddBtn(0, G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnName")), strTemp & "," & strTip, G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnImg")), "", G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionName")), bNewFlag, m_bLocked, 0, IIf(G_oSvc.SB_MyVal(oTable.Rows(i)("PrvLockType")) > 0, True, False))))
                                Else
                                    strRowbtnName = "mnu" & G_oSvc.SB_MyTrim(oTable.Rows(i)("FormListBtnID"))
                                    strClickFun = "menu:'#" & strRowbtnName & "'"
                                    strFooterBtn.Append(ProcessDisableBtn(GetOneAddBtn(1, G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnName")), strTemp & "," & strTip, G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnImg")), strClickFun, G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionName")), bNewFlag, m_bLocked, 0, IIf(G_oSvc.SB_MyVal(oTable.Rows(i)("PrvLockType")) > 0, True, False))))
                                    strFooterBtn.Append(SubCvtBtnJSPara(Replace(strBateMenu, "mnuXXXXX", strRowbtnName), G_oSvc.SB_MyTrim(oTable.Rows(i)("FormListBtnID"))))
                                End If
                            End If
                        Case 50
                            If G_oSvc.SB_MyVal(oTable.Rows(i)("OrderIdx")) >= 0 And G_oSvc.SB_MyVal(oTable.Rows(i)("OrderIdx")) < oForm.FieldCount Then
                                If G_oSvc.SB_MyVal(oTable.Rows(i)("BtnCaptionIdx")) > 1 Then strTemp = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(oTable.Rows(i)("BtnCaptionIdx"))) Else strTemp = G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnCaption"))
                                Dim strOTemp As String = "oTemp" & G_oSvc.SB_MyTrim(oTable.Rows(i)("OrderIdx"))
                                Dim strOBtn As String = "oBtn" & G_oSvc.SB_MyTrim(oTable.Rows(i)("OrderIdx"))
                                strCellBtn.Append("var " & strOTemp & "=new AW.System.Template;")
                                strCellBtn.Append("" & strOTemp & ".setClass('item', 'template');")
                                strCellBtn.Append("" & strOTemp & ".setClass('templates', 'cell');")
                                strCellBtn.Append("var " & strOBtn & "=new AW.UI.Button;")
                                strCellBtn.Append("" & strOBtn & ".setId('" & strOBtn & "');")
                                strCellBtn.Append("" & strOBtn & ".setControlText('" & strTemp & "');")
                                strCellBtn.Append("" & strOBtn & ".setSize(" & G_oSvc.SB_MyTrim(oTable.Rows(i)("BtnWidth")) & ",25);")
                                strCellBtn.Append("" & strOTemp & ".setContent('button', " & strOBtn & ");")
                                strCellBtn.Append("obj.setCellTemplate(" & strOTemp & "," & G_oSvc.SB_MyTrim(oTable.Rows(i)("OrderIdx")) & "); ")
                                strCellBtn.Append("" & strOBtn & ".onControlClicked = function(e) {var lRow = MyGetClickRow(e);" & G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionName")) & "};")
                                If lBtnIdx = 0 Then strCellBtn.Append("function MyGetClickRow(e){return obj.getCurrentRow();}")
                            End If
                            lBtnIdx = lBtnIdx + 1
                        Case 1
                            If bVis Then strSettingFunNew = G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionName")) Else m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(i)("ListBtnType")))
                        Case 2
                            If bVis Then strSettingFunUpdate = G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionName")) Else m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(i)("ListBtnType")))
                        Case 4
                            If bVis Then strSettingFunDelete = G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionName")) Else m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(i)("ListBtnType")))
                        Case 6
                            If bVis Then strSettingFunPrint = G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionName")) Else m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(i)("ListBtnType")))
                        Case Else
                            If bVis = False Then m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(i)("ListBtnType")))
                    End Select
                    strColorJS = G_oSvc.SB_MyTrim(oTable.Rows(i)("FunctionBody"))
                    If bVis And strColorJS.Length > 0 Then
                        Dim strJSAfterFix As String
                        strJSAfterFix = SubCvtBtnJSPara(strColorJS, oTable.Rows(i)("FormListBtnID"))
                        strJSAfterFix = Replace(strJSAfterFix, "@PrtIdx@", oForm.TempletIndex)
                        strJSAfterFix = Replace(strJSAfterFix, "@PrtSQL@", m_strAttSQL & " " & oForm.ListPrvAttSQL)
                        strJSAfterFix = ConvertListViewPara(G_oSvc, strJSAfterFix, m_ArrPara, MyBase.Page)
                        strRowBtn.Append(strJSAfterFix & vbCrLf)
                    End If
                Next
            End If
        Catch ex As Exception
            G_oSvc.Sys_WriteDebug("SvrCtrol-InitSysFormListBtn", "未找到SysFormListBtn表！" & ex.Message)
        End Try
        strSettingAddBtn = strFooterBtn.ToString()
        strSettingAddBody = strRowBtn.ToString
        m_strRowBtnFun = strCellBtn.ToString
    End Sub


    ''' <summary>
    ''' Maps each field's ColorType to a script field. 1 is a cell colour function, 2 the row
    ''' background (the last such field wins), 4 a link column, and 5 an image-text column whose
    ''' match scripts are concatenated. Type 3 is handled in GetGridHTMLScriptExe.
    ''' </summary>
    Private Sub InitListviewColor()

        Dim i As Integer
        For i = 0 To oForm.FieldCount - 1
            If oForm.Fields(i).ColorType > 0 Then
                Select Case oForm.Fields(i).ColorType
                    Case 1
                        ColorFunCellAdd(i, 0, oForm.Fields(i).ColorScript)
                    Case 2
                        m_strColorFunBack = oForm.Fields(i).ColorScript
                    Case 4
                        m_strColURLFun &= URLFunCellAdd(i, oForm.Fields(i).ColorScript)
                    Case 5
                        m_strImageColFun += m_strGridObjeName & ".setCellTemplate(new AW.Templates.ImageText," & CStr(i) & ");" & vbCrLf
                        If oForm.Fields(i).ColorScript.Length > 0 Then m_strImageMatchFun = m_strImageMatchFun & oForm.Fields(i).ColorScript & vbCrLf
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Link columns (ColorType 4) are centred, bold and underlined, scoped to the given grid name.
    ''' </summary>
    Private Function InitListviewLinkStyle(strControlName As String) As String
        Dim i As Integer
        Dim strStyle As String = ""
        For i = 0 To oForm.FieldCount - 1
            If oForm.Fields(i).ColorType = 4 Then
                strStyle = strStyle & "#" & strControlName & " .aw-grid-row .aw-column-" & i & " {text-align:center;font-weight:bold;color:#5D00FF!important;text-decoration:underline!important;}" & vbCrLf
            End If
        Next
        Return strStyle
    End Function

    ''' <summary>
    ''' -1 Xor lExcept equals Not lExcept, so only the given bits are cleared. Example: -32769 with
    ''' lExcept 2 gives -32771.
    ''' </summary>
    Private Function ListviewButtonExcept(lBtnShowValue As Integer, lExcept As Integer) As Integer
        Return lBtnShowValue And (-1 Xor lExcept)
    End Function
    Private Function SubCvtBtnJSPara(strJSScript As String, lBtnID As Integer) As String
        Dim strRet As String = ""
        Dim strAfter As String
        Dim strVar As String
        strAfter = Replace(strJSScript, "@BtnID@", lBtnID.ToString)
        Try
            ' The split is case-insensitive, so @dbcap( markers are matched as well.
            Dim strArrs() As String = System.Text.RegularExpressions.Regex.Split(strAfter, "\@DBCap\(", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim i As Integer
            Dim L As Integer = -1
            Dim lFieldCap As Integer
            Dim strTemp As String = ""
            For i = 0 To strArrs.Length - 1
                L = InStr(1, strArrs(i), ")@")
                If L > 0 Then
                    strTemp = Left(strArrs(i), L - 1)
                    lFieldCap = G_oSvc.SB_MyVal(strTemp)
                    strTemp = Right(strArrs(i), strArrs(i).Length - L - 1)
                    ' Caption ids of 0 or 1 drop the id and keep only the text after ")@".
                    If lFieldCap > 1 Then strTemp = G_oSvc.DB_GetFieldCaption(lFieldCap) & strTemp
                Else
                    strTemp = strArrs(i)
                End If
                strRet = strRet & strTemp
            Next
        Catch ex As Exception
            ' On any error the original script is returned unchanged and logged with the button
            ' id.
            strRet = strJSScript
            G_oSvc.Sys_WriteDebug("ListView-SubCvtBtnJSPara", "BtnID=" & CStr(lBtnID) & "   " & strJSScript)
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' Converts each field's BaseField through ConvertListViewPara with the button parameters
    ''' before anything else in Render reads the fields.
    ''' </summary>
    Private Sub SubCvtFieldPara()
        Dim i As Integer
        For i = 0 To oForm.FieldCount - 1
            oForm.Fields(i).BaseField = ConvertListViewPara(G_oSvc, oForm.Fields(i).BaseField, m_ArrPara, MyBase.Page)
        Next
    End Sub

    ''' <summary>
    ''' Width of the row-number column, chosen by row count: under 10, under 100, under 1000, under
    ''' 10000, or more. Each band has a system value, with defaults 20, 25, 32, 38 and 44 when that
    ''' value is below 1. Example: 250 rows use system value 10167, or 32. Zero rows keep 32.
    ''' </summary>
    Private Function SubGetIndexColWid() As Integer
        Dim Lwid As Integer = 32
        If CDbl(oForm.RowCount) > 0 Then
            If CDbl(oForm.RowCount) < 10 Then
                Lwid = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10165))
                If Lwid < 1 Then Lwid = 20
            ElseIf CDbl(oForm.RowCount) < 100 Then
                Lwid = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10166))
                If Lwid < 1 Then Lwid = 25
            ElseIf CDbl(oForm.RowCount) < 1000 Then
                Lwid = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10167))
                If Lwid < 1 Then Lwid = 32
            ElseIf CDbl(oForm.RowCount) < 10000 Then
                Lwid = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10168))
                If Lwid < 1 Then Lwid = 38
            Else
                Lwid = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10169))
                If Lwid < 1 Then Lwid = 44
            End If
        End If
        Return Lwid
    End Function
End Class
End Namespace
