' Renders a web control that writes a client-side grid: an inline XML data island holding the
' rows, a style block, generated JavaScript that builds and configures the grid object, and
' toolbars of EasyUI link buttons. A page configures it first through properties, CaptionString
' (which parses a column spec into captions, alignment CSS and cell formats), InitFormList, AddBtn
' and SetData, and Render reads the fields those calls fill. Render writes helper scripts, the
' data island, an optional header bar, the styles, the grid script and a bottom bar, in that
' order. The grid script looks up the island by id, and the color setup done inside Render has to
' come before the grid script is built. The m_lNewUpdate bitmask decides which standard buttons
' and bars appear, and SetData can move a trailing total row into a grid footer, shrinking the row
' count the rest of the script uses.
Option Strict Off

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports CalvoBex
Imports Fennoza.SysScript

Namespace CustomControls
''' <summary>
''' Implements INamingContainer so child control IDs created under this control are scoped by the
''' container's own ID.
''' </summary>
Public Class CtlListViewMy
    Inherits WebControl
    Implements INamingContainer

    ''' <summary>
    ''' Filled in OnInit from the hosting page; nearly every method calls into it, so they need to
    ''' run after Init has happened.
    ''' </summary>
    Dim G_oSvc As SysServer = Nothing
    Dim m_bLocked As Boolean = False
    ''' <summary>
    ''' Default 370 is set in the constructor and is used for both the outer table height and the
    ''' grid CSS height unless IsAutoHeight is on.
    ''' </summary>
    Private m_lFormHeight As Integer
    Private m_bMultiSel As Boolean
    Private m_bSort As Boolean = False
    Dim m_strAddBtn As String = ""
    Dim m_lPrtTempletIdx As Integer = 0
    Dim m_strHeaderCaption As String = ""
    Dim m_strHeaderAlign As String = ""
    Dim m_strHeaderFormat As String = ""
    ''' <summary>
    ''' Bitmask of standard features, each bit tested elsewhere: 2 new, 4 update, 16 delete, 64
    ''' print, 128 direct print, 256 refresh, 512 Excel, 32 search bar, 32768 header bar, 4 or 8
    ''' double-click edit. The default 896 is 512 + 256 + 128, giving Excel, refresh and
    ''' direct-print buttons.
    ''' </summary>
    Dim m_lNewUpdate As Integer = 896
    ''' <summary>
    ''' Used as the JavaScript variable name, the grid DOM id and the CSS id selector; the emitted
    ''' helper functions, ExpExcel and the row-button script name `obj` literally, so they depend on
    ''' this keeping its value.
    ''' </summary>
    Dim m_strGridObjeName As String = "obj"
    Dim m_bAutoHeight As Boolean = False

    ''' <summary>
    ''' Only the DataTable overload of SetData fills this; Render serializes it when no XML string
    ''' was supplied, and ProcessDisableBtn checks its row count.
    ''' </summary>
    Dim m_oDataTable As DataTable = Nothing
    Dim m_bLastTotal As Boolean = False
    ''' <summary>
    ''' When non-empty, Render writes this string verbatim inside the data island instead of
    ''' serializing m_oDataTable.
    ''' </summary>
    Dim strXML As String = ""
    Dim m_lHeightRow As Integer = 0
    ''' <summary>
    ''' Holds the CvtFDNameToIdx script built by InitFormList; it is emitted inside the helper
    ''' script block.
    ''' </summary>
    Dim m_strColArray As String = ""
    ''' <summary>
    ''' When False, Render writes no data island and the grid script binds no cell model, so the
    ''' grid shows only its structure.
    ''' </summary>
    Dim m_bRunning As Boolean = True
    Dim m_lMaxRow As Integer = 0
    '颜色处理
    Dim m_strColorFun As String = ""
    ''' <summary>
    ''' Accumulates one cell-style script per ColorFunCellAdd call; all of them are appended to the
    ''' grid script in call order.
    ''' </summary>
    Dim m_strColorFunText As String = ""
    Dim m_strColorSelector As String = "#FFFF66"
    Dim m_strFontHeader As String = ""
    Dim m_strFontText As String = ""
    Dim m_bCheckBox As Boolean = False
    Dim m_bCheckAll As Boolean = False '选择框全选.
    ''' <summary>
    ''' Set by the CaptionString setter to the number of caption items; the XML footer builder reads
    ''' it to know how many cells to fetch.
    ''' </summary>
    Dim m_lCols As Integer = 0
    ''' <summary>
    ''' SetData sets this from the data, and the footer builders decrement it when a total row is
    ''' split off, so the grid never counts the total row as data.
    ''' </summary>
    Dim m_lRows As Integer = 0
    Dim m_strRooterScript As String = "" '处理数据后返回脚本
    ''' <summary>
    ''' Built at SetData time but emitted only when m_bLastTotal is True.
    ''' </summary>
    Dim m_strFooterTotal As String = "" '选中行后,处理FOOTER
    Dim m_bSelectTotal As Boolean = False '选中行时统计
    Dim m_strExcelFormat As String = ""
    Dim m_bCvtFormat As Boolean = False
    ''' <summary>
    ''' Stays -1 until InitFormList loads a form; values above 0 enable form-based coloring, value
    ''' conversion and the per-form standard button scripts.
    ''' </summary>
    Dim m_lFormIdx As Integer = -1
    Dim m_bWait As Boolean = True
    Dim m_bMultiLine As Boolean = False
    Dim m_strColorFunBack As String = ""


    Dim m_strColorHeader As String = "" '表头调色板
    Dim m_strRowBtnFun As String = "" '行内按钮函数
    Dim m_strColURLFun As String = "" '链接函数
    Dim m_strImageColFun As String = "" '图片函数
    Dim m_strImageMatchFun As String = ""


    'Setting的本地控制.
    Dim strSettingAddBtn As String = ""
    Dim strSettingAddBody As String = ""
    Dim strSettingFunNew As String = ""
    Dim strSettingFunUpdate As String = ""
    Dim strSettingFunDelete As String = ""
    Dim strSettingFunPrint As String = ""

    '================First Revision=====================
    Dim m_ArrPara(9) As String
    ''' <summary>
    ''' Shared form definition loaded by InitFormList and read again in Render for column colors.
    ''' </summary>
    Dim oForm As SysFormList = New SysFormList
    Private Const conBtnEasyUIClass = "easyui-linkbutton"
    Private Const conBtnMnuEasyUIClass = "easyui-splitbutton"

    Public Sub New()
        m_lFormHeight = 370
        m_bMultiSel = False
    End Sub

    ''' <summary>
    ''' The service is fetched before MyBase.OnInit because the base call raises Init, and the
    ''' CtlListViewMy_Init handler reads G_oSvc.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        G_GetPageSvc(Page, G_oSvc)
        MyBase.OnInit(e)
    End Sub


    Property FormHeight() As Integer
        Get
            Return m_lFormHeight
        End Get
        Set(ByVal Value As Integer)
            m_lFormHeight = Value
        End Set
    End Property
    Property MaxRow() As Integer
        Get
            Return m_lMaxRow
        End Get
        Set(ByVal Value As Integer)
            m_lMaxRow = Value
        End Set
    End Property
    Property IsMultiSel() As Boolean
        Get
            Return m_bMultiSel
        End Get
        Set(ByVal Value As Boolean)
            m_bMultiSel = Value
        End Set
    End Property
    Property IsMultiLine() As Boolean
        Get
            Return m_bMultiLine
        End Get
        Set(ByVal Value As Boolean)
            m_bMultiLine = Value
        End Set
    End Property
    Property IsSort() As Boolean
        Get
            Return m_bSort
        End Get
        Set(ByVal Value As Boolean)
            m_bSort = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the processed, quoted caption list rather than the raw text passed in;
    ''' see PricessHeaderString for the accepted syntax.
    ''' </summary>
    Property CaptionString() As String
        Get
            Return m_strHeaderCaption
        End Get
        Set(ByVal Value As String)
            ' Parses the spec immediately, so IsCheckBox must already be set when this runs for
            ' the first column to get its checkbox width.
            PricessHeaderString(Value)
            '求宽度.
        End Set
    End Property

    ''' <summary>
    ''' JavaScript body run with a parameter named row; its return value becomes that row's
    ''' background.
    ''' </summary>
    Property ColorFun() As String '求其行色
        Get
            Return m_strColorFun
        End Get
        Set(ByVal Value As String)
            m_strColorFun = Value
        End Set
    End Property
    Property ColorSelector() As String
        Get
            Return m_strColorSelector
        End Get
        Set(ByVal Value As String)
            m_strColorSelector = Value
        End Set
    End Property
    Property IsSelectTotal() As Boolean '是否选中行累加
        Get
            Return m_bSelectTotal
        End Get
        Set(ByVal Value As Boolean)
            m_bSelectTotal = Value
        End Set
    End Property
    ''' <summary>
    ''' Calls append, so several columns can each get their own cell-color function; nothing clears
    ''' the list between calls.
    ''' </summary>
    Sub ColorFunCellAdd(ByVal lCol As Integer, ByVal lColorType As Integer, ByVal strFun As String)
        m_strColorFunText = m_strColorFunText + GetColorFun(lCol, lColorType, strFun)
    End Sub
    ''' <summary>
    ''' lColorType 0 styles the background and any other value the text color. Example: lCol 2, type
    ''' 0, body "return 'red';" gives obj.getCellTemplate(2).setStyle('background', function(){ var
    ''' row = this.$1;return 'red';}); so the body can use row.
    ''' </summary>
    Private Function GetColorFun(ByVal lCol As Integer, ByVal lColorType As Integer, ByVal strFun As String) As String
        Dim strRet As String
        Dim strTemp As String
        If lColorType = 0 Then
            strTemp = "background"
        Else
            strTemp = "color"
        End If
        strRet = m_strGridObjeName + ".getCellTemplate(" + lCol.ToString + ").setStyle('" + strTemp + "', function(){ "
        strRet = strRet + "var row = this.$1;"
        strRet = strRet + strFun
        strRet = strRet + "});"
        Return strRet
    End Function
    Property PrtTempletIdx() As Integer
        Get
            Return m_lPrtTempletIdx
        End Get
        Set(ByVal Value As Integer)
            m_lPrtTempletIdx = Value
        End Set
    End Property
    '标记,只标记数据.
    Property Running() As Boolean
        Get
            Return m_bRunning
        End Get
        Set(ByVal Value As Boolean)
            m_bRunning = Value
        End Set
    End Property
    ''' <summary>
    ''' Bitmask read by Render and the button builders; see m_lNewUpdate for the bit meanings, and
    ''' note InitSysFormListBtn can clear bits from it.
    ''' </summary>
    Property DoNewUpdate() As Integer
        Get
            Return m_lNewUpdate
        End Get
        Set(ByVal Value As Integer)
            m_lNewUpdate = Value
        End Set
    End Property
    Property Rows() As Integer
        Get
            Return m_lRows
        End Get
        Set(ByVal Value As Integer)
            m_lRows = Value
        End Set
    End Property
    Property Cols() As Integer
        Get
            Return m_lCols
        End Get
        Set(ByVal Value As Integer)
            m_lCols = Value
        End Set
    End Property
    Property RooterScript() As String '统计行的JSCRIPT 
        Get
            Return m_strRooterScript
        End Get
        Set(ByVal Value As String)
            m_strRooterScript = Value
        End Set
    End Property

    ''' <summary>
    ''' When True the table and grid take 100% height instead of FormHeight, and an empty trailing
    ''' row is written after the bottom bar.
    ''' </summary>
    Property IsAutoHeight() As Boolean
        Get
            Return m_bAutoHeight
        End Get
        Set(ByVal Value As Boolean)
            m_bAutoHeight = Value
        End Set
    End Property
    ''' <summary>
    ''' Takes effect only when a form index is loaded, because MakeToXML then reloads the form and
    ''' formats each cell through MyConvertValue.
    ''' </summary>
    Property IsCvtFormat() As Boolean
        Get
            Return m_bCvtFormat
        End Get
        Set(ByVal Value As Boolean)
            m_bCvtFormat = Value
        End Set
    End Property
    Property FontStyleHeader() As String
        Get
            Return m_strFontHeader
        End Get
        Set(ByVal Value As String)
            m_strFontHeader = Value
        End Set
    End Property
    Property FontStyleText() As String
        Get
            Return m_strFontText
        End Get
        Set(ByVal Value As String)
            m_strFontText = Value
        End Set
    End Property
    ''' <summary>
    ''' CtlListViewMy_Init overwrites this with a positive system value, so a value set before Init
    ''' can be replaced; one set later wins.
    ''' </summary>
    Property HeightRow() As Integer
        Get
            Return m_lHeightRow
        End Get
        Set(ByVal Value As Integer)
            m_lHeightRow = Value
        End Set
    End Property
    ''' <summary>
    ''' Turns the grid into checkbox-marker selection; it also forces column 0 to 22px, but only if
    ''' set before CaptionString is assigned.
    ''' </summary>
    Property IsCheckBox() As Boolean
        Get
            Return m_bCheckBox
        End Get
        Set(ByVal Value As Boolean)
            m_bCheckBox = Value
        End Set
    End Property
    Property IsCheckAll() As Boolean
        Get
            Return m_bCheckAll
        End Get
        Set(ByVal Value As Boolean)
            m_bCheckAll = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the array object itself, so callers fill the ten slots (0 to 9) in place; the same
    ''' array is passed to ConvertListViewPara and SysScript.Running.
    ''' </summary>
    ReadOnly Property BtnPara() As String()
        Get
            Return m_ArrPara
        End Get
    End Property


    ''' <summary>
    ''' Appends one EasyUI link button to the custom-button list shown in the bottom bar; strBtnCap
    ''' is "caption,tooltip". Returns False and adds nothing when GetAWErrorValue reports 5.
    ''' </summary>
    Public Function AddBtn(ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strClickFun As String, ByVal bNoDataEnable As Boolean, Optional ByVal lWidth As Integer = 0, Optional ByVal bPrvLocked As Boolean = False) As Boolean
        Dim strBtn As String
        If GetAWErrorValue(G_oSvc) = 5 Then
            AddBtn = False
            Exit Function
        End If

        If lWidth = 0 Then
            lWidth = 0
        End If

        ' Type 0 selects the plain link-button class; the empty icon and data-option strings leave
        ' only the disabled flag in data-options.
        strBtn = GetOneAddBtn(0, strBtnName, strBtnCap, "", "", strClickFun, bNoDataEnable, bPrvLocked, lWidth)
        m_strAddBtn = m_strAddBtn + strBtn
        AddBtn = True
    End Function ' of AddBtn

    ''' <summary>
    ''' Builds a menu button with a fixed width of 70; bNoDataEnable is passed as the unlocked flag,
    ''' so False renders it disabled. strSubItems is a comma list of value,caption pairs.
    ''' </summary>
    Public Function AddBtnMenu(ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strClickFun As String, ByVal strSubItems As String, ByVal bNoDataEnable As Boolean, Optional ByVal bPrvLocked As Boolean = True) As Boolean
        Dim strBtn As String
        strBtn = GetOneAddBtnMenu(strBtnName, strBtnCap, strClickFun, strSubItems, bNoDataEnable, 70)
        m_strAddBtn = m_strAddBtn + strBtn
        AddBtnMenu = True
    End Function
    ''' <summary>
    ''' The table is kept by reference; with bWithTotalRow and at least one row, the footer builder
    ''' removes the last row from this same table and decrements m_lRows. Example: 11 rows including
    ''' a total give a 10-row grid with the 11th shown in the footer.
    ''' </summary>
    Public Sub SetData(ByRef oData As DataTable, ByVal bWithTotalRow As Boolean)
        m_oDataTable = oData
        m_bLastTotal = bWithTotalRow '是否最后一行是合计行.
        m_lRows = oData.Rows.Count

        ' With zero rows no footer script is built, so any trailing total flag has no effect.
        If m_lRows > 0 Then
            m_strFooterTotal = GetGridHTMLScriptFooter(bWithTotalRow, oData)
        End If
    End Sub
    ''' <summary>
    ''' Expects a root Recordset element with a RowsCount attribute. Any load or parse error sets
    ''' the row count to 0, but the string is still kept and written into the page by Render.
    ''' </summary>
    Public Sub SetData(ByVal strXMLString As String, ByVal bWithTotalRow As Boolean)
        strXML = strXMLString
        m_bLastTotal = bWithTotalRow '是否最后一行是合计行.
        Dim oXml As System.Xml.XmlDocument = New System.Xml.XmlDocument
        Dim oItem As System.Xml.XmlNode
        Dim oAttr As System.Xml.XmlAttribute
        Try
            oXml.LoadXml(strXML)
            oItem = oXml.SelectSingleNode("Recordset")
            If IsNothing(oItem) = False Then
                oAttr = oItem.Attributes("RowsCount")
                If IsNothing(oAttr) = False Then
                    m_lRows = G_oSvc.SB_MyVal(oAttr.Value)
                End If
            End If
            ' The XML footer builder reads m_lCols, so CaptionString has to be set before this
            ' overload is called with a total row.
            If m_lRows > 0 Then
                m_strFooterTotal = GetGridHTMLScriptFooter(bWithTotalRow, oItem)
            End If

        Catch ex As Exception
            m_lRows = 0
        End Try

    End Sub
    ''' <summary>
    ''' VB's And evaluates both sides, so LoadQueryList runs even when the index is not positive. On
    ''' success the form's parameter 3 becomes the column spec through CaptionString, and the
    ''' field-name lookup script is built from the same form; exceptions are logged and give False.
    ''' </summary>
    Public Function InitFormList(ByVal m_lFormIndex As Integer) As Boolean
        oForm.SetService(G_oSvc)
        Try
            InitFormList = False
            If m_lFormIndex > 0 And oForm.LoadQueryList(m_lFormIndex, False) Then
                m_lFormIdx = m_lFormIndex
                Me.CaptionString = oForm.GetParaString(3, "")
                m_strColArray = GetHTMLCvtFDScript(oForm)
                InitFormList = True
            End If
        Catch ex As Exception
            G_oSvc.Sys_WriteDebug("ListviewMy_InitFormList", ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Output order matters: the data island precedes the grid script that finds it by id, and
    ''' InitListviewColor must fill the color fields before GetGridHTMLScriptExe reads them.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        Dim strTemp As String = ""
        Dim strTR As String = ""
        writer.Write(GetGridHTMLScriptFun())

        If m_bAutoHeight = True Then
            writer.Write("<table width='100%' class='MyCtlLv' height='100%' cellSpacing='0' cellPadding='0' border='0'>")
        Else
            writer.Write("<table width='100%' class='MyCtlLv' height=" & m_lFormHeight.ToString & " cellSpacing='0' cellPadding='0' border='0'>")
        End If


        '数据.-----------------从此处开始----------
        If m_bRunning = True Then
            ' Written before the grid script so the island element already exists when that inline
            ' script runs getElementById.
            writer.Write("<TR><TD>")
            ' An XML string passed to SetData takes priority; otherwise the DataTable is
            ' serialized, and a Nothing table yields an empty island.
            If Len(strXML) = 0 Then
                writer.Write(MakeToXML(m_oDataTable, False))
            Else
                writer.Write("<xml id='xmlDataListViewMy'>" + strXML + "</xml>")
            End If
            writer.Write("</TD></TR>")
        End If

        '--------计算颜色------
        If m_lFormIdx > 0 And oForm.FormIndex > 0 Then
            ' Colors are gathered at render time from the loaded form; errors are logged so the
            ' grid still renders without them.
            Try
                InitListviewColor(oForm) '使用新的方法求颜色.
            Catch ex As Exception
                G_oSvc.Sys_WriteDebug("ListviewMy_Render", ex.Message)
            End Try
        End If


        ' The header bar appears when the search bit (32) or the header bit (32768) is set; with
        ' the default 896 neither is set and no header row is written.
        If (m_lNewUpdate And 32) <> 0 Or (m_lNewUpdate And 32768) <> 0 Then
            writer.Write("<TR><TD>")
            writer.Write(GetGridHTMLHead) '取得表头,
            writer.Write("</TD></TR>")
        End If

        writer.Write(GetGridHTMLStyle) '取得样式表.
        'ListView HTML Script
        writer.Write("<TR height='100%' vAlign='top'><TD width='100%'>")    'Mozilla Adj 2013-03-13
        ' Runs the grid-creation script inside this cell; its document.write puts the grid at this
        ' point in the page.
        writer.Write(GetGridHTMLScriptExe) '执行脚本
        writer.Write("</TD></TR>")

        writer.Write("<TR><TD>")
        ' Empty when no custom buttons were added, so the row is then blank.
        writer.Write(GetGridHTMLBottomBtn()) '取得表尾,处理其它按钮
        writer.Write("</TD></TR>")
        If m_bAutoHeight Then
            writer.Write("<TR><TD></TD></TR>")
        End If
        writer.Write("</TABLE>")

    End Sub

    '头部按钮栏.
    Private Function GetGridHTMLHead() As String
        ' Layout is a spacer (only with the search bit), the search buttons on the left, the
        ' standard buttons right-aligned, then a 20px spacer.
        GetGridHTMLHead = ""

        If m_lNewUpdate <> 4 Then
            GetGridHTMLHead = GetGridHTMLHead + "<div>"
            GetGridHTMLHead = GetGridHTMLHead + "<table width ='100%' border=0>"
            GetGridHTMLHead = GetGridHTMLHead + vbTab + " <TR>"
            If (m_lNewUpdate And 32) <> 0 Then GetGridHTMLHead = GetGridHTMLHead + "<TD width =10></TD>"

            GetGridHTMLHead = GetGridHTMLHead + vbTab + vbTab + "<TD align ='left'>"
            GetGridHTMLHead = GetGridHTMLHead + GetSearchBtn()
            GetGridHTMLHead = GetGridHTMLHead + vbTab + vbTab + "</TD>"


            GetGridHTMLHead = GetGridHTMLHead + GetStandarBtn(False)
            GetGridHTMLHead = GetGridHTMLHead & vbTab & vbTab & "<TD width ='20'></TD>"
            GetGridHTMLHead = GetGridHTMLHead + vbTab + "</TR>"
            GetGridHTMLHead = GetGridHTMLHead + "</table>"
            GetGridHTMLHead = GetGridHTMLHead + "</div>"
        End If
    End Function ' of GetListviewMyHTMLHead

    '布局先不定,表头之上... 处理多个行的布局
    Private Function GetGridHTMLBottomPage() As String
        ' Builds a bar containing only the custom buttons, with an empty right-aligned cell.
        GetGridHTMLBottomPage = ""
        GetGridHTMLBottomPage = "<div>"
        GetGridHTMLBottomPage = GetGridHTMLBottomPage + "<table width ='100%'>"
        GetGridHTMLBottomPage = GetGridHTMLBottomPage + vbTab + " <TR>"
        GetGridHTMLBottomPage = GetGridHTMLBottomPage + vbTab + vbTab + "<TD width =20>"
        GetGridHTMLBottomPage = GetGridHTMLBottomPage + vbTab + vbTab + "</TD>"
        GetGridHTMLBottomPage = GetGridHTMLBottomPage + vbTab + vbTab + "<TD align ='left'>"
        GetGridHTMLBottomPage = GetGridHTMLBottomPage + m_strAddBtn
        GetGridHTMLBottomPage = GetGridHTMLBottomPage + vbTab + vbTab + "</TD>"
        GetGridHTMLBottomPage = GetGridHTMLBottomPage + vbTab + vbTab + "<TD align='right'>"
        GetGridHTMLBottomPage = GetGridHTMLBottomPage + vbTab + vbTab + "</TD>"
        GetGridHTMLBottomPage = GetGridHTMLBottomPage + vbTab + "</TR>"
        GetGridHTMLBottomPage = GetGridHTMLBottomPage + "</table>"
        GetGridHTMLBottomPage = GetGridHTMLBottomPage + "</div>"
    End Function
    '尾部按钮..
    Private Function GetGridHTMLBottomBtn() As String
        ' Returns an empty string unless AddBtn or AddBtnMenu added something, so standard buttons
        ' never show in the bottom bar without at least one custom button.
        GetGridHTMLBottomBtn = ""
        If Len(m_strAddBtn) > 0 Then
            GetGridHTMLBottomBtn = GetGridHTMLBottomBtn + "<div>"
            GetGridHTMLBottomBtn = GetGridHTMLBottomBtn + "<table width ='100%' height='30px'>"
            GetGridHTMLBottomBtn = GetGridHTMLBottomBtn + vbTab + " <TR>"
            '净空间.
            GetGridHTMLBottomBtn = GetGridHTMLBottomBtn & vbTab & vbTab & "<TD width =10></TD>"
            GetGridHTMLBottomBtn = GetGridHTMLBottomBtn + vbTab + vbTab + "<TD align ='left'>" '其它按钮..
            GetGridHTMLBottomBtn = GetGridHTMLBottomBtn + m_strAddBtn
            GetGridHTMLBottomBtn = GetGridHTMLBottomBtn + vbTab + vbTab + "</TD>"
            '标准的按钮部分.
            If ((m_lNewUpdate And 32) = 0) Or ((m_lNewUpdate And 32768) <> 0) Then GetGridHTMLBottomBtn = GetGridHTMLBottomBtn + GetStandarBtn(False)
            ' Standard buttons go in the bottom bar when there is no search bar (bit 32 clear) or
            ' the header bit 32768 is set; with 32768 they therefore appear in both the header and
            ' the bottom bar.
            GetGridHTMLBottomBtn = GetGridHTMLBottomBtn & vbTab & vbTab & "<TD width ='20'></TD>"
            GetGridHTMLBottomBtn = GetGridHTMLBottomBtn + vbTab + "</TR>"
            GetGridHTMLBottomBtn = GetGridHTMLBottomBtn + "</table>"
            GetGridHTMLBottomBtn = GetGridHTMLBottomBtn + "</div>"
        End If
    End Function
    '标准按钮,包括增加,修改,查询,删除,打印,过滤,预览,EXCEL
    Private Function GetStandarBtn(ByVal bAlignLeft As Boolean) As String

        ' Each standard button is appended only if its bit is set, in the fixed order refresh,
        ' new, update, delete, print, direct print, Excel; the icon class comes from a system
        ' value with a Font Awesome fallback, and captions are "caption,tooltip" pairs read from
        ' field captions.
        Dim oAddStd As System.Text.StringBuilder = New System.Text.StringBuilder("")
        Dim strIconCss As String = ""

        If bAlignLeft Then
            oAddStd.Append("<TD align='left'>")
        Else
            oAddStd.Append("<TD align='right'>")
        End If

        '刷新数据
        strIconCss = G_oSvc.DB_GetSystemValue(10152)
        If strIconCss.Length = 0 Then strIconCss = "fa fa-refresh iconBtn"
        ' The refresh click shows the wait overlay, disables its own button, then calls
        ' RefreshData, which clicks the element IDCtlReload.
        If (m_lNewUpdate And 256) <> 0 Then oAddStd.Append(GetOneAddBtn(0, _
                                                                    "BtnRefresh", _
                                                                    G_oSvc.DB_GetFieldCaption(7004038) + "," + G_oSvc.DB_GetFieldCaption(7004039), _
                                                                    strIconCss, _
                                                                    "", _
                                                                    IIf(m_bWait, "G_ShowWaitQry();", "") & " $('#BtnRefresh').linkbutton('disable');" & "RefreshData()", _
                                                                    True, _
                                                                    False, 0))

        '新建
        strIconCss = G_oSvc.DB_GetSystemValue(10153)
        If strIconCss.Length = 0 Then strIconCss = "fa fa-plus iconBtn"
        ' New and refresh pass bNoDataEnable True, so their data-options carry no disabled flag;
        ' update, delete, print and Excel pass False and get disabled:false.
        If (m_lNewUpdate And 2) <> 0 Then oAddStd.Append(GetOneAddBtn(0, _
                                                                    "BtnNew", _
                                                                    G_oSvc.DB_GetFieldCaption(7004000) + "," + G_oSvc.DB_GetFieldCaption(7004001), _
                                                                    strIconCss, _
                                                                    "", _
                                                                    ConvertGridJSFuntion(False, "", m_lFormIdx, "DoOpNew", 0), _
                                                                    True, _
                                                                    False, 0))

        'Update
        strIconCss = G_oSvc.DB_GetSystemValue(10154)
        If strIconCss.Length = 0 Then strIconCss = "fa fa-pencil iconBtn"
        If (m_lNewUpdate And 4) <> 0 Then oAddStd.Append(GetOneAddBtn(0, _
                                                                    "BtnUpdate", _
                                                                    G_oSvc.DB_GetFieldCaption(7004020) + "," + G_oSvc.DB_GetFieldCaption(7004021), _
                                                                    strIconCss, _
                                                                    "", _
                                                                    ConvertGridJSFuntion(False, "0", m_lFormIdx, "DoOpEdit", 0), _
                                                                    False, _
                                                                    False, 0))
        'delete
        strIconCss = G_oSvc.DB_GetSystemValue(10155)
        If strIconCss.Length = 0 Then strIconCss = "fa fa-times iconBtn"
        If (m_lNewUpdate And 16) <> 0 Then oAddStd.Append(GetOneAddBtn(0, _
                                                                    "BtnDel", _
                                                                    G_oSvc.DB_GetFieldCaption(7004016) + "," + G_oSvc.DB_GetFieldCaption(7004017), _
                                                                    strIconCss, _
                                                                    "", _
                                                                    ConvertGridJSFuntion(False, "", m_lFormIdx, "DoOpDel", 0), _
                                                                    False, _
                                                                    False, 0))
        'print
        strIconCss = G_oSvc.DB_GetSystemValue(10156)
        If strIconCss.Length = 0 Then strIconCss = "fa fa-print iconBtn"
        If (m_lNewUpdate And 64) <> 0 Then oAddStd.Append(GetOneAddBtn(0, _
                                                                    "BtnPrint", _
                                                                    G_oSvc.DB_GetFieldCaption(7004006) + "," + G_oSvc.DB_GetFieldCaption(7004007), _
                                                                    strIconCss, _
                                                                    "", _
                                                                    ConvertGridJSFuntion(False, "", m_lFormIdx, "DoOpPrint", 0), _
                                                                    False, _
                                                                    False, 0))
        'callprint
        strIconCss = G_oSvc.DB_GetSystemValue(10157)
        If strIconCss.Length = 0 Then strIconCss = "fa fa-external-link iconBtn"
        ' The print template index goes in as the second argument; Option Strict Off converts the
        ' Integer to the expected type.
        If (m_lNewUpdate And 128) <> 0 Then oAddStd.Append(GetOneAddBtn(0, _
                                                                    "BtnPrtDirect", _
                                                                    G_oSvc.DB_GetFieldCaption(7004042) + "," + G_oSvc.DB_GetFieldCaption(7004043), _
                                                                    strIconCss, _
                                                                    "", _
                                                                    ConvertGridJSFuntion(False, m_lPrtTempletIdx, m_lFormIdx, "DoOpPrtDir", 0), _
                                                                    False, _
                                                                    False, 0))
        'EXCEL
        strIconCss = G_oSvc.DB_GetSystemValue(10158)
        If strIconCss.Length = 0 Then strIconCss = "fa fa-file-excel-o iconBtn"
        ' ExpExcel is called with no argument; the generated function reads obj and data directly.
        If (m_lNewUpdate And 512) <> 0 Then oAddStd.Append(GetOneAddBtn(0, _
                                                                "BtnExcel", _
                                                                G_oSvc.DB_GetFieldCaption(7004050) + "," + G_oSvc.DB_GetFieldCaption(7004051), _
                                                                strIconCss, _
                                                                "", _
                                                                "ExpExcel()", _
                                                                False, _
                                                                False, 0))
        oAddStd.Append("</TD>")
        Return oAddStd.ToString
    End Function

    '样式表
    Private Function GetGridHTMLStyle() As String
        ' Missing font settings are written back into the fields from system values or Arial
        ' defaults, so later calls reuse them.
        Dim oStyle As System.Text.StringBuilder = New System.Text.StringBuilder("")
        Dim strColorBack As String = ""
        Dim strColorFont As String = ""

        oStyle.Append("<style> " & vbCrLf)
        If m_bAutoHeight = False Then
            oStyle.Append("#" + m_strGridObjeName + " {height: " & System.Convert.ToString(m_lFormHeight) & "px; width: 100%;}" & vbCrLf)
        Else
            oStyle.Append("#" + m_strGridObjeName + " {width: 100%;}" & vbCrLf)
        End If
        ' The row-number column width depends on m_lRows, which at render time already excludes a
        ' split-off total row.
        oStyle.Append("#" + m_strGridObjeName + " .aw-row-selector {text-align: center;width:" & SubGetIndexColWid() & "px}" & vbCrLf)

        If m_strFontText.Length = 0 Then
            m_strFontText = G_oSvc.DB_GetSystemValue(10103)
            If m_strFontText.Length = 0 Then m_strFontText = "font-family:Arial;font-size:12px;"
        End If
        If m_strFontHeader.Length = 0 Then
            m_strFontHeader = G_oSvc.DB_GetSystemValue(10102)
            If m_strFontHeader.Length = 0 Then m_strFontHeader = "font-family:Arial;font-size:11px;"
        End If
        oStyle.Append("#" + m_strGridObjeName + " .aw-grid-cell {" + m_strFontText + "}" & vbCrLf)
        oStyle.Append("#" + m_strGridObjeName + " .aw-item-text {" + m_strFontHeader + "}" & vbCrLf)
        oStyle.Append("#" + m_strGridObjeName + " .aw-scroll-bars {scrollbar-face-color: Lavender; scrollbar-track-color: buttonface;}")

        'Selector
        strColorBack = G_oSvc.DB_GetSystemValue(10146)
        ' Selected-row colors come from system values with fallbacks, and the rule is not scoped
        ' to the grid id, so it styles every grid on the page.
        If strColorBack.Length = 0 Then strColorBack = "#FFFF66"
        strColorFont = G_oSvc.DB_GetSystemValue(10147)
        If strColorFont.Length = 0 Then strColorFont = "blue"

        oStyle.Append(".aw-rows-selected{font-weight: bold;COLOR: " + strColorFont + "!important;background-color:" + strColorBack + "!important;} " & vbCrLf)

        If m_strFontHeader.Length = 0 Then
            m_strFontHeader = G_oSvc.DB_GetSystemValue(10102)
            If m_strFontHeader.Length = 0 Then m_strFontHeader = "font-family: Arial;font-size: 11px;"
        End If

        ' Per-column alignment and width rules produced by PricessHeaderString.
        oStyle.Append(m_strHeaderAlign & vbCrLf)


        oStyle.Append("#" + m_strGridObjeName + " .aw-grid-row {border-bottom: 1px solid threedlightshadow;}")
        oStyle.Append("#" + m_strGridObjeName + " .aw-grid-cell {border-right: 1px solid threedlightshadow;}")

        oStyle.Append(".aw-strict #" + m_strGridObjeName + " .aw-grid-cell {padding-right: 3px;}")
        oStyle.Append(".aw-strict #" + m_strGridObjeName + " .aw-grid-row {padding-bottom: 3px;}")

        'StyleRow
        strColorBack = G_oSvc.DB_GetSystemValue(10145)
        ' Alternate-row background from a system value, falling back to a light blue.
        If strColorBack.Length = 0 Then strColorBack = "#eef7ff"
        oStyle.Append("#" + m_strGridObjeName + " .aw-alternate-odd {background: " + strColorBack + "} ")

        '行高 2013-03-21@SVN
        If m_lHeightRow > 0 Then
            ' Row height, when positive, is also written without the grid id, so it applies to
            ' every grid row on the page.
            oStyle.Append(".aw-grid-row {height:" & m_lHeightRow.ToString & "px;line-height:" & m_lHeightRow.ToString & "px;}" & vbCrLf)
        End If

        oStyle.Append("</style>" & vbCrLf)
        Return oStyle.ToString
    End Function ' of GetListViewMyHTMLScript

    '执行部分
    Private Function GetGridHTMLScriptExe() As String
        ' Builds the inline script that creates the grid object, configures it and writes it into
        ' the page; the step order below matters because later calls refer to objects declared
        ' earlier.
        Dim oHSE As System.Text.StringBuilder = New System.Text.StringBuilder("")
        oHSE.Append("<script>" + vbCrLf)
        oHSE.Append("var " + m_strGridObjeName + " = new AW.UI.Grid;" & vbCrLf)
        oHSE.Append(m_strGridObjeName + ".clearCellModel();" & vbCrLf)
        oHSE.Append(m_strGridObjeName + ".clearRowModel();" & vbCrLf)
        oHSE.Append(m_strGridObjeName + ".clearScrollModel();" & vbCrLf)
        oHSE.Append(m_strGridObjeName + ".clearSelectedModel();" & vbCrLf)
        oHSE.Append(m_strGridObjeName + ".clearSortModel();" & vbCrLf)
        oHSE.Append(m_strGridObjeName + ".setId('" + m_strGridObjeName + "');" & vbCrLf)
        ' Declared as a page-level variable so ExpExcel can later read its loaded XML through
        ' data._data.
        oHSE.Append("var data = new AW.XML.Table;" & vbCrLf)

        If m_bSort = False Then
            ' When sorting is off, header clicks get a handler that does nothing but return true.
            oHSE.Append(m_strGridObjeName + ".onHeaderClicked = function(event, index){return true;};")
        End If

        '设置标头
        If GetAWErrorValue(G_oSvc) <> 8 Then
            ' Captions are skipped when GetAWErrorValue reports 8; the column and row counts are
            ' still set.
            oHSE.Append(m_strGridObjeName & ".setHeaderText([" & m_strHeaderCaption & "]);" & vbCrLf)
        End If
        oHSE.Append(m_strGridObjeName + ".setColumnCount(" & Me.m_lCols.ToString & ");" + vbCrLf)
        oHSE.Append(m_strGridObjeName + ".setRowCount(" & Me.m_lRows.ToString & ");" + vbCrLf)

        ' Checkbox mode adds a header checkbox whose value change calls chkAll, and starts with no
        ' current row.
        If m_bCheckBox Then

            oHSE.Append(m_strGridObjeName + ".setSelectionMode('multi-row-marker');")
            oHSE.Append("var oChk = new AW.UI.CheckBox;")
            oHSE.Append("oChk.setId('lvChk');")
            oHSE.Append("oChk.onControlValueChanged = function(value){" & m_strGridObjeName & ".chkAll(value);};")
            oHSE.Append(m_strGridObjeName + ".setHeaderTemplate(oChk, 0);")
            oHSE.Append(m_strGridObjeName + ".setCurrentRow(-1);")

            If m_bSelectTotal = False Then
                ' Selecting a row makes it current; the select-total variant also calls
                ' DoSelTotal, which is defined only by the DataTable footer script built with
                ' IsSelectTotal and a total row.
                oHSE.Append(m_strGridObjeName + ".onRowSelectedChanged=function(bselect,index){if(bselect)" & m_strGridObjeName & ".setCurrentRow(index);};")
            Else
                oHSE.Append(m_strGridObjeName + ".onRowSelectedChanged=function(bselect,index){if(bselect)" & m_strGridObjeName & ".setCurrentRow(index);DoSelTotal();};")
            End If
        End If


        ' Checks every row at load when both checkbox flags are set.
        If m_bCheckBox And m_bCheckAll Then
            oHSE.Append(m_strGridObjeName + ".chkAll(true);")
        End If


        ' Binds the data island as the cell model; when not running, no data is bound and no edit
        ' handlers are attached.
        If m_bRunning = True Then
            oHSE.Append("var xml = document.getElementById('xmlDataListViewMy');" + vbCrLf)
            oHSE.Append("data.setXML(xml);")
            oHSE.Append(m_strGridObjeName + ".setCellModel(data);" + vbCrLf)
            ' Bits 4 or 8 let a double-click or Enter open the current row through DoOpEdit.
            If (m_lNewUpdate And 4) <> 0 Or (m_lNewUpdate And 8) <> 0 Then
                oHSE.Append(m_strGridObjeName + ".onRowDoubleClicked = function(event, rowidx){DoOpEdit(" + m_strGridObjeName + ")};" + vbCrLf)
                oHSE.Append(m_strGridObjeName + ".onKeyEnter = function(event){DoOpEdit(" + m_strGridObjeName + ")};" + vbCrLf)
            End If
        End If

        ' Row numbers follow display position plus one, so after sorting they still count 1, 2, 3
        ' down the screen.
        If m_lRows > 0 Then
            oHSE.Append(m_strGridObjeName + ".setSelectorVisible(true);" + vbCrLf)
            oHSE.Append(m_strGridObjeName + ".setSelectorText(function(i){return this.getRowPosition(i)+1});" + vbCrLf)
        End If

        ' This runs after the checkbox block, so with checkboxes but IsMultiSel False the
        ' single-row mode replaces the marker mode set earlier.
        If m_bMultiSel = True Then
            If m_bCheckBox = False Then oHSE.Append(m_strGridObjeName & ".setSelectionMode('multi-row'); " & vbCrLf)
        Else
            oHSE.Append(m_strGridObjeName + ".setSelectionMode('single-row');" & vbCrLf)
        End If
        ' The format list from PricessHeaderString names these two variables, so they must be
        ' declared before setCellFormat.
        oHSE.Append("var str = new AW.Formats.String;")
        oHSE.Append("var num = new AW.Formats.Number;")
        oHSE.Append(m_strGridObjeName + ".setCellFormat([" + m_strHeaderFormat + "]);")

        ' The footer script was prepared in SetData; without a total row nothing is added here.
        If m_bLastTotal Then
            oHSE.Append(m_strFooterTotal + vbCrLf)
        End If

        ' Row background is defined as a row property from ColorFun and then read by the row
        ' template's style.
        If m_strColorFun.Length > 0 Then
            oHSE.Append(m_strGridObjeName + ".defineRowProperty('background', function(row){" + m_strColorFun + "});")
            oHSE.Append(m_strGridObjeName + ".getRowTemplate().setStyle('background', function(){return this.getRowProperty('background')});")
        End If
        If m_strColorFunText.Length > 0 Then
            oHSE.Append(m_strColorFunText)
        End If
        ' Link and image templates collected by InitListviewColor; both are empty unless a form
        ' supplied them.
        oHSE.Append(m_strColURLFun)
        oHSE.Append(m_strImageColFun)

        If m_bMultiLine Then
            oHSE.Append(m_strGridObjeName & ".getRowTemplate().setClass('text', 'wrap');")
        End If

        ' Virtual mode is turned off only for 1 to 99 rows; a 150-row grid keeps the grid's
        ' default.
        If m_lRows > 0 And m_lRows < 100 Then
            oHSE.Append(m_strGridObjeName + ".setVirtualMode(false);" + vbCrLf)
        End If

        If m_bAutoHeight = True Then
            oHSE.Append(m_strGridObjeName + ".setStyle('height', '100%');" + vbCrLf)
            oHSE.Append(m_strGridObjeName + ".setStyle('width', '100%');" + vbCrLf)
        End If
        ' Writes the grid markup at the script's position, inside the table cell Render opened.
        oHSE.Append("document.write(" + m_strGridObjeName + ");" + vbCrLf)
        ' Without checkboxes the first row starts selected when there is data.
        If m_lRows > 0 And m_bCheckBox = False Then oHSE.Append("" & m_strGridObjeName & ".setSelectedRows([0]);" + vbCrLf)
        oHSE.Append("</script>" + vbCrLf)
        Return oHSE.ToString
    End Function ' of GetListViewMyHTMLScript

    ''' <summary>
    ''' Page-level helpers used by generated button scripts; every helper with an oGrid parameter
    ''' falls back to obj, and the cell helpers take (row, column) but call the grid with (column,
    ''' row).
    ''' </summary>
    Private Function GetGridHTMLScriptFun() As String
        Dim oHSE As System.Text.StringBuilder = New System.Text.StringBuilder("")
        oHSE.Append("<script>" + vbCrLf)

        ' RefreshData expects an element with id IDCtlReload on the page and simply clicks it.
        oHSE.Append("function RefreshData()")
        oHSE.Append("{")
        oHSE.Append("IDCtlReload.click();")
        oHSE.Append("}" + vbCrLf)

        oHSE.Append("function GetCellValue(lRow,lCol,oGrid){if(oGrid==undefined) oGrid=obj;return oGrid.getCellText(lCol,lRow)}")
        oHSE.Append("function SetCellValue(strValue,lRow,lCol,oGrid){if(oGrid==undefined) oGrid=obj;oGrid.setCellText(strValue,lCol,lRow)}")
        oHSE.Append("function GetRowCurr(oGrid){if(oGrid==undefined) oGrid=obj; return oGrid.getCurrentRow()}")
        oHSE.Append("function DeleteRow(lRow,oGrid){if(oGrid==undefined) oGrid=obj; return oGrid.deleteRow(lRow)}")
        ' Walks the selected-row list with SeperateGetCount and SeperateGetItem (1-based) and
        ' joins the chosen column's values with commas; e.g. two selected rows holding A and B in
        ' that column give "A,B", and no selection gives an empty string.
        oHSE.Append("function GetMulSelIDs(oGrid,lCol)")
        oHSE.Append("{var strRet=new String('');")
        oHSE.Append("if (oGrid==undefined) oGrid=obj;")
        oHSE.Append("if (lCol==undefined) lCol=0;")
        oHSE.Append("var strIdxs=oGrid.getSelectedData();")
        oHSE.Append("var i=0;")
        oHSE.Append("for(i=1;i<=SeperateGetCount(strIdxs);i++){strRet=strRet+GetCellValue(SeperateGetItem(strIdxs,i),lCol,oGrid)+',';}")
        oHSE.Append("if (strRet.length>0) strRet=strRet.substr(0,strRet.length-1);")
        oHSE.Append("return strRet;")
        oHSE.Append("}" + vbCrLf)

        ' Posts column widths, base64-encoded captions, the server-side format list and the
        ' serialized XML data through a temporary form, then removes the form in finally whether
        ' or not the submit threw.
        oHSE.Append("function ExpExcel(oGrid){")
        oHSE.Append("try {")
        oHSE.Append("var oForm=$(""<form action='../SysForm/SysExcelDownFormList.aspx' method='post'></form>"");")
        oHSE.Append("oForm.append(""<input type='hidden' name='ParaColWid' value = '"" + obj._columnWidth1 + ""' />"");")
        oHSE.Append("oForm.append(""<input type='hidden' name='ParaColCap' value = '"" + base64encode(obj._headerText1) + ""' />"");")
        oHSE.Append("oForm.append(""<input type='hidden' name='ParaColType' value = '" & m_strHeaderFormat & "' />"");")
        oHSE.Append("oForm.append(""<input type='hidden' name='ParaData' value = '"" + SubXml2String(data._data) + ""' />"");")
        oHSE.Append("$(document.body).append(oForm);")
        oHSE.Append("oForm.submit();")
        oHSE.Append("} catch (e) {")
        oHSE.Append("console.log(e);")
        oHSE.Append("} finally {")
        oHSE.Append("if (typeof oForm != 'undefined' && oForm != null) {")
        oHSE.Append("oForm.remove();")
        oHSE.Append("}")
        oHSE.Append("}")
        oHSE.Append("}")

        ' Uses the .xml property where ActiveXObject exists and XMLSerializer elsewhere.
        oHSE.Append("function SubXml2String(xmlData) {var strXML;if (window.ActiveXObject)strXML=xmlData.xml;else strXML=(new XMLSerializer()).serializeToString(xmlData);return strXML;}" & vbCrLf)
        ' Adds CvtFDNameToIdx when InitFormList succeeded; otherwise this is an empty string.
        oHSE.Append(m_strColArray)

        oHSE.Append("</script>")


        oHSE.Append("<SCRIPT LANGUAGE=""VBScript"">" & vbCrLf)
        ' VBScript print routine: the user picks all rows or only selected rows, the cells are
        ' copied into a two-dimensional array, and the first row's cells are prefixed with the
        ' column header and "|!|" (header Name, cell Ann gives "Name|!|Ann"); with no rows it
        ' exits before the report object is used.
        oHSE.Append("Function DoOpPrtDir(lTempletIdx,oGrid)" & vbCrLf)
        oHSE.Append("if oGrid=undefined Then oGrid=obj End if" & vbCrLf)
        oHSE.Append("Dim lRows, lCols, i, j" & vbCrLf)
        oHSE.Append("lCols = oGrid.getColumnCount()" & vbCrLf)
        oHSE.Append("Dim aGrid" & vbCrLf)
        oHSE.Append("If confirm(""Print All Rows?(Yes For All Rows, Cancel For Select Rows Only)"") = True Then" & vbCrLf)
        oHSE.Append("lRows = oGrid.getRowCount()" & vbCrLf)
        oHSE.Append("ReDim aGrid(lRows - 1, lCols - 1)" & vbCrLf)
        oHSE.Append("For i = 0 To lRows - 1" & vbCrLf)
        oHSE.Append("If i <> 0 Then" & vbCrLf)
        oHSE.Append("For j = 0 To lCols - 1" & vbCrLf)
        oHSE.Append("aGrid(i, j) = oGrid.getCellText(j, i)" & vbCrLf)
        oHSE.Append("Next" & vbCrLf)
        oHSE.Append("Else" & vbCrLf)
        oHSE.Append("For j = 0 To lCols - 1" & vbCrLf)
        oHSE.Append("aGrid(i, j) = oGrid.getHeaderText(j) & ""|!|"" & oGrid.getCellText(j, i)" & vbCrLf)
        oHSE.Append("Next" & vbCrLf)
        oHSE.Append("End If" & vbCrLf)
        oHSE.Append("Next" & vbCrLf)
        oHSE.Append("Else" & vbCrLf)
        oHSE.Append("Dim strIdxs" & vbCrLf)
        oHSE.Append("strIdxs = oGrid.getSelectedData()" & vbCrLf)
        oHSE.Append("lRows = SeperateGetCount(strIdxs)" & vbCrLf)
        oHSE.Append("ReDim aGrid(lRows - 1, lCols - 1)" & vbCrLf)
        oHSE.Append("For i = 1 To lRows" & vbCrLf)
        oHSE.Append("If i <> 1 Then" & vbCrLf)
        oHSE.Append("For j = 0 To lCols - 1" & vbCrLf)
        oHSE.Append("aGrid(i - 1, j) = oGrid.getCellText(j, SeperateGetItem(strIdxs, i))" & vbCrLf)
        oHSE.Append("Next" & vbCrLf)
        oHSE.Append("Else" & vbCrLf)
        oHSE.Append("For j = 0 To lCols - 1" & vbCrLf)
        oHSE.Append("aGrid(i - 1, j) = oGrid.getHeaderText(j) & ""|!|"" & oGrid.getCellText(j, SeperateGetItem(strIdxs, i))" & vbCrLf)
        oHSE.Append("Next" & vbCrLf)
        oHSE.Append("End If" & vbCrLf)
        oHSE.Append("Next" & vbCrLf)
        oHSE.Append("End If" & vbCrLf)
        oHSE.Append("If lRows < 1 Then" & vbCrLf)
        oHSE.Append("Exit Function" & vbCrLf)
        oHSE.Append("End If" & vbCrLf)
        oHSE.Append("Call MyReport.ClearData" & vbCrLf)
        oHSE.Append("Call MyReport.SetParaInt(998877665, 100)" & vbCrLf)
        ' On port 80 the host is written without a port, otherwise as host:port; both add the
        ' second "/"-separated item of the request URL.
        If Me.Page.Request.Url.Port = 80 Then
            oHSE.Append(G_oSvc.Sys_GetSysPara(101, 0, "MyReport", Me.Page.Request.ServerVariables("SERVER_NAME") + "/" + G_oSvc.SB_SeperateGetItem(Me.Page.Request.ServerVariables("URL"), 2, "/")))
        Else
            oHSE.Append(G_oSvc.Sys_GetSysPara(101, 0, "MyReport", Me.Page.Request.ServerVariables("SERVER_NAME") + ":" + Me.Page.Request.Url.Port.ToString + "/" + G_oSvc.SB_SeperateGetItem(Me.Page.Request.ServerVariables("URL"), 2, "/")))
        End If
        oHSE.Append("MyReport.AddGridData (aGrid)" & vbCrLf)
        oHSE.Append("call MyReport.Show (lTempletIdx)" & vbCrLf)
        oHSE.Append("End Function" & vbCrLf)
        oHSE.Append("</SCRIPT>" & vbCrLf)
        Return oHSE.ToString
    End Function ' of Add Script

    '表头及行内按钮,等按钮 'm_lWidth 根据数值来设宽度?
    Private Function GetOneAddBtn(ByVal lBtnType As Integer, ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strIconCss As String, ByVal strDataOption As String, ByVal strClickFun As String, ByVal bNoDataEnable As Boolean, ByVal bPrvLocked As Boolean, ByVal lWidth As Integer) As String
        ' Produces one EasyUI anchor button. Example: caption "Add,New record", icon "fa fa-plus
        ' iconBtn", unlocked and bNoDataEnable False give Title='New record' and data-options
        ' "iconCls:'fa fa-plus iconBtn',disabled:false".
        GetOneAddBtn = ""
        Dim strTemp As String = ""
        Dim strId As String = ""
        Dim strNewFun As String = ""
        Dim bLocked As Boolean
        Dim strIcon As String = ""

        strId = ""
        Dim strOneBtn As String = ""
        Dim strClass As String = ""
        Dim strStyle As String = ""

        ' The onclick attribute is single-quoted, so single quotes in the click script are turned
        ' into double quotes.
        strClickFun = strClickFun.Replace("'", """")

        strTemp = G_oSvc.SB_SeperateGetItem(strBtnCap, 1, ",")
        Dim strToolTip As String = G_oSvc.SB_SeperateGetItem(strBtnCap, 2, ",")
        ' Text after the first comma becomes the tooltip; with no comma there is no Title
        ' attribute.
        If Len(strToolTip) > 0 Then strToolTip = " Title='" & strToolTip & "'"

        bLocked = bPrvLocked

        If strIconCss.Length > 0 Then
            strIconCss = "iconCls:'" + strIconCss + "'"
        End If

        ' Locked always wins with disabled:true; when unlocked, bNoDataEnable True leaves the flag
        ' out, and False writes disabled:false so ProcessDisableBtn can later flip it.
        If bLocked Then
            If strIconCss.Length > 0 Then strIconCss = strIconCss + ","
            strIconCss = strIconCss + "disabled:true"
        Else
            If bNoDataEnable = False Then
                If strIconCss.Length > 0 Then strIconCss += ","
                strIconCss += "disabled:false"
            End If
        End If

        ' Appended with no separator, so a caller passing extra options has to start them with a
        ' comma.
        strIconCss = strIconCss + strDataOption

        strStyle = ""
        If lWidth > 0 Then
            strStyle = "style='width:" & lWidth & "px'"
        End If

        strClass = conBtnEasyUIClass
        If lBtnType = 1 Then strClass = conBtnMnuEasyUIClass

        ' The same name is used for both id and name, which is the id the refresh and search
        ' scripts use to disable their own buttons.
        strOneBtn = strOneBtn & "<a href='#' class='" & strClass & "'" & strToolTip &
                        " data-options=""" & strIconCss & """ id='" &
                        strBtnName & "' " & strStyle & " onclick='" & strClickFun & "' name='" & strBtnName & "'>" & strTemp & "</a>" & vbCrLf

        GetOneAddBtn = strOneBtn
    End Function

    '多级菜单按钮.
    Private Function GetOneAddBtnMenu(ByVal strBtnName As String, ByVal strBtnCap As String, ByVal strClickFun As String, ByVal strSubItems As String, ByVal bUnLocked As Boolean, ByVal lWidth As Integer) As String
        ' Builds a menu button, its drop-down list and a script that wires them; the click handler
        ' finds the LI (the sender or its parent) and passes its value to the function named by
        ' strClickFun, e.g. "OnMove" becomes OnMove(oLI.value).
        GetOneAddBtnMenu = ""
        Dim strTemp As String = ""
        Dim strId As String = ""
        Dim strNewFun As String = ""
        Dim strLocked As String = ""
        Dim strMenuPara As String
        strId = ""
        strTemp = G_oSvc.SB_SeperateGetItem(strBtnCap, 1, ",")
        Dim strMenuCap As String = G_oSvc.SB_SeperateGetItem(strBtnCap, 2, ",")
        If Len(strMenuCap) > 0 Then strMenuCap = "Title='" & strMenuCap & "'"
        ' The flag is passed as "unlocked", so False writes the disabled attribute.
        If Not bUnLocked Then strLocked = "disabled"

        GetOneAddBtnMenu = GetOneAddBtnMenu + "&nbsp;<BUTTON class='menubutton'" & strMenuCap & " id='" & strBtnName & "' style='WIDTH: " & CStr(lWidth) & "px; HEIGHT: " & CStr(20) & "px' name='" & strBtnName & "' " & strLocked & ">" + strTemp + "</BUTTON>" + vbCrLf
        GetOneAddBtnMenu = GetOneAddBtnMenu + GetOneAddBtnMenuAttach(strBtnName, strSubItems) + vbCrLf
        GetOneAddBtnMenu = GetOneAddBtnMenu + "<script>function " & strBtnName & "MenuClick(){var oLI=this.Sender.tagName=='LI'?this.Sender:this.Sender.parentNode;" & strClickFun & "(oLI.value)};var oMoveBottom = new MenuButton('" + strBtnName + "','" + strBtnName + "Menu'," + strBtnName + "MenuClick);</script>" + vbCrLf
    End Function ' of GetOneAddBtnMenu
    ''' <summary>
    ''' strSubItems is value,caption pairs, e.g. "1,Up,2,Down" gives &lt;LI value=1
    ''' locked=0&gt;Up&lt;/LI&gt;&lt;LI value=2 locked=0&gt;Down&lt;/LI&gt;.
    ''' </summary>
    Private Function GetOneAddBtnMenuAttach(ByVal strBtnName As String, ByVal strSubItems As String) As String
        Dim i As Integer
        Dim Cnt As Integer
        GetOneAddBtnMenuAttach = ""
        GetOneAddBtnMenuAttach = "<DIV class=buttonmenu id='" + strBtnName + "Menu'>"
        GetOneAddBtnMenuAttach = GetOneAddBtnMenuAttach + "<UL>"
        ' The Double quotient is assigned to an Integer with banker's rounding, so an odd count
        ' such as 5 items gives 2 entries.
        Cnt = G_oSvc.SB_SeperateGetCount(strSubItems, ",") / 2
        For i = 1 To Cnt
            GetOneAddBtnMenuAttach = GetOneAddBtnMenuAttach + "<LI value=" + G_oSvc.SB_SeperateGetItem(strSubItems, i * 2 - 1, ",") + " locked=0>" + G_oSvc.SB_SeperateGetItem(strSubItems, i * 2, ",") + "</LI>"
        Next
        GetOneAddBtnMenuAttach = GetOneAddBtnMenuAttach + "</UL>"
        GetOneAddBtnMenuAttach = GetOneAddBtnMenuAttach + "</DIV>"
    End Function

    '处理表头字符串,获取最大宽度,计算思路,优先保证看得清,不能看到再横向滚动.(没有滚动效果的时候,)
    Private Function PricessHeaderString(ByVal strHeader As String) As String
        ' Each comma item is either a plain caption or "Caption[width/align]". Example
        ' "Name[1500/0],Qty[900/1],Id[30/0]": Name is 100px left with str format, Qty is 60px
        ' right with num, and Id gets 30/15 = 2, which is at most 3, so it is hidden.
        Dim i As Integer
        Dim lMyMax As Integer = 0
        Dim lIdx As Integer
        Dim lMyWidth As Integer
        Dim lMyAlign As Integer
        Dim strAlign As String = ""
        m_strHeaderCaption = ""
        m_strHeaderAlign = ""
        m_strHeaderFormat = ""
        PricessHeaderString = ""
        ' Every item counts as a column, hidden ones included, and this count feeds
        ' setColumnCount.
        m_lCols = G_oSvc.SB_SeperateGetCount(strHeader, ",")

        For i = 1 To m_lCols
            Dim strCaption As String
            strCaption = G_oSvc.SB_SeperateGetItem(strHeader, i, ",")
            lIdx = InStr(strCaption, "[")
            If lIdx > 0 Then
                m_strHeaderCaption = m_strHeaderCaption + Chr(34) & Left(strCaption, lIdx - 1) & Chr(34) + ","
                Dim strPara As String
                ' Drops everything through "[" and then the last character, which the spec expects
                ' to be "]".
                strPara = Right(strCaption, Len(strCaption) - lIdx) '去掉两个括号.
                strPara = Left(strPara, Len(strPara) - 1)

                '按大于15的处理.
                lMyWidth = Val(G_oSvc.SB_SeperateGetItem(strPara, 1, "/")) / 15
                lMyAlign = Val(G_oSvc.SB_SeperateGetItem(strPara, 2, "/"))

                Dim strColWidth As String
                If lMyWidth > 3 Then
                    strColWidth = "width: " & System.Convert.ToString(lMyWidth) & "px;"
                    lMyMax = lMyMax + 1
                Else
                    strColWidth = "display: none!important;"
                End If

                'CheckBox 必须是 22
                If i = 1 And m_bCheckBox Then
                    ' With checkboxes, column 0 is forced to 22px and centered, whatever the spec
                    ' says.
                    lMyAlign = 2
                    strColWidth = "width:22px"
                End If

                ' Alignment 0 is left, 1 right with number format and 2 centered; any other value
                ' adds neither a CSS rule nor a format entry.
                Select Case lMyAlign
                    Case 0 '左对齐
                        m_strHeaderAlign = m_strHeaderAlign & strAlign & "#" + m_strGridObjeName + " .aw-column-" + Trim(CStr(i - 1)) + "{text-align: left;" + strColWidth + "}"
                        m_strHeaderFormat = m_strHeaderFormat + "str,"
                    Case 2
                        m_strHeaderAlign = m_strHeaderAlign & strAlign & "#" + m_strGridObjeName + " .aw-column-" + Trim(CStr(i - 1)) + "{text-align: center;" + strColWidth + "}"
                        m_strHeaderFormat = m_strHeaderFormat + "str,"
                    Case 1
                        m_strHeaderAlign = m_strHeaderAlign & strAlign & "#" + m_strGridObjeName + " .aw-column-" + Trim(CStr(i - 1)) + "{text-align: right;" + strColWidth + "}"
                        m_strHeaderFormat = m_strHeaderFormat + "num,"
                End Select
            Else
                m_strHeaderCaption = m_strHeaderCaption + Chr(34) & strCaption & Chr(34) + ","
                m_strHeaderFormat = m_strHeaderFormat + "str,"
                lMyMax = lMyMax + 1
            End If
        Next i

        ' The trailing commas are removed so the lists drop straight into JavaScript array
        ' brackets.
        If Len(m_strHeaderCaption) > 0 Then
            m_strHeaderCaption = Left(m_strHeaderCaption, Len(m_strHeaderCaption) - 1)
            If Len(m_strHeaderFormat) > 0 Then
                m_strHeaderFormat = Left(m_strHeaderFormat, Len(m_strHeaderFormat) - 1)
            End If
        End If
    End Function
    '生成表体数据区
    Function MakeToXML(ByRef oData As DataTable, Optional ByVal bWithHead As Boolean = False, Optional ByVal lColFrom As Integer = -1, Optional ByVal lColTo As Integer = -1) As String
        ' Writes <Recordset RowsCount="n"> with elements Row0, Row1, … each holding C0, C1, …
        ' cells. Element names use source column numbers, so lColFrom 2 starts at C2, and
        ' bWithHead adds a caption row Row0 and shifts data to Row1 while RowsCount stays the data
        ' count.
        Dim lRow As Integer
        Dim lCol As Integer
        Dim bCvtFormat As Boolean
        MakeToXML = ""

        If oData Is Nothing Then
            MakeToXML = "<xml id='xmlDataListViewMy'></xml>" & vbCrLf
            Exit Function
        End If

        Dim oFormList As SysFormList = New SysFormList
        bCvtFormat = False
        ' Loads its own copy of the form rather than the shared one, and converts only when that
        ' load succeeds.
        If m_lFormIdx > 0 And m_bCvtFormat Then
            oFormList.SetService(G_oSvc)
            If oFormList.LoadQueryList(m_lFormIdx, False) Then bCvtFormat = True
        End If


        MakeToXML = ""
        If oData.Rows.Count > 0 Then
            Dim oSBRet As System.Text.StringBuilder = New System.Text.StringBuilder("")
            Dim oRecord As String = "Row"
            Dim lOffSet As Integer = 0
            Dim oSet As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            ' No XML declaration, because the output is embedded inside an HTML element.
            oSet.OmitXmlDeclaration = True
            oSet.Indent = False
            oSet.NewLineOnAttributes = False
            Try
                If lColFrom < 0 Then lColFrom = 0
                ' Negative bounds mean from the first or to the last column, and an end past the
                ' last column is clamped to it.
                If lColTo < 0 Or lColTo >= oData.Columns.Count Then lColTo = oData.Columns.Count - 1

                Using oXML As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(oSBRet, oSet)
                    oXML.WriteStartDocument()
                    oXML.WriteStartElement("Recordset")
                    oXML.WriteStartAttribute("RowsCount")
                    ' Written after SetData has removed any total row from the table, so it
                    ' matches the grid's row count; the XML overload of SetData reads this same
                    ' attribute back.
                    oXML.WriteValue(oData.Rows.Count.ToString)
                    oXML.WriteEndAttribute()

                    'Fixed 2013-03-21 Try<->Catch
                    If bWithHead Then
                        lOffSet = 1
                        oXML.WriteStartElement(oRecord + Trim(CStr(0)))
                        For lCol = lColFrom To lColTo
                            oXML.WriteStartElement("C" + Trim(CStr(lCol)))
                            oXML.WriteValue(oData.Columns(lCol).Caption)
                            oXML.WriteEndElement()
                        Next
                        oXML.WriteEndElement()
                    End If

                    For lRow = 0 To oData.Rows.Count - 1
                        oXML.WriteStartElement(oRecord + (lRow + lOffSet).ToString)
                        For lCol = lColFrom To lColTo
                            oXML.WriteStartElement("C" + Trim(CStr(lCol)))

                            If bCvtFormat = False Then
                                '普通方式.

                                If oData.Columns(lCol).DataType IsNot System.Type.GetType("System.DateTime") Then
                                    ' Non-date columns are trimmed text; DateTime columns are
                                    ' written as yyyy-MM-dd, and nulls give an empty cell.
                                    oXML.WriteValue(G_oSvc.SB_MyTrim(oData.Rows(lRow)(lCol)))
                                Else
                                    If IsDBNull(oData.Rows(lRow)(lCol)) = False Then
                                        ' Dates at most one day after 1900-01-01 are written
                                        ' empty: 1900-01-02 gives a difference of 1 and is blank,
                                        ' while 1900-01-03 is written out.
                                        If DateDiff(DateInterval.Day, CDate("1900-01-01"), CDate(oData.Rows(lRow)(lCol))) > 1 Then
                                            oXML.WriteValue(Format(oData.Rows(lRow)(lCol), "yyyy-MM-dd"))
                                        Else
                                            oXML.WriteValue("")
                                        End If
                                    Else
                                        oXML.WriteValue("")
                                    End If
                                End If
                            Else
                                oXML.WriteValue(MyConvertValue(oData.Rows(lRow)(lCol), lCol, oFormList))
                            End If
                            oXML.WriteEndElement()
                        Next
                        oXML.WriteEndElement()
                    Next
                    oXML.WriteEndElement()
                    oXML.WriteEndDocument()
                    oXML.Flush()
                End Using

            Catch ex As Exception
                ' The failure is logged with the row and column reached; whatever the builder
                ' already holds is still wrapped and returned below.
                G_oSvc.Sys_WriteDebug("MakeToXML", ErrorToString() + "**" + Convert.ToString(lRow) + "**" + CStr(Convert.ToString(lCol)))
            End Try
            MakeToXML = "<xml id='xmlDataListViewMy'>" & oSBRet.ToString & "</xml>" & vbCrLf
        Else
            MakeToXML = "<xml id='xmlDataListViewMy'></xml>" & vbCrLf
        End If
    End Function
    '求取最大名称
    Private Function GetHTMLCvtFDScript(ByRef oForm As SysFormList) As String
        ' Emits CvtFDNameToIdx, which upper-cases a field name and returns its index in form
        ' parameter 2, or in parameter 4 when the name contains a dot, else -1. Both parameters
        ' are pasted in as array contents, e.g. 'Name','Qty', so CvtFDNameToIdx('qty') returns 1.
        GetHTMLCvtFDScript = "function CvtFDNameToIdx(strFDName)"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + "{"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + "var ArrFD=new Array(" + oForm.GetParaString(2, "") + ");"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + "var ArrFDTab=new Array(" + oForm.GetParaString(4, "") + ");"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + "var i = 0;"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + "var lRet=-1;"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + "strFDName=new String(strFDName);"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + "strFDName=strFDName.toUpperCase();"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + "var Item=/\./;"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + "var lIndex=strFDName.search(Item);"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + "if (lIndex<0){"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + " for(i=0;i<ArrFD.length;i++)"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + " if (strFDName==ArrFD[i].toUpperCase())"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + " return i;"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + "}else{"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + "for(i=0;i<ArrFDTab.length;i++)"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + "if (strFDName==ArrFDTab[i].toUpperCase())"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + "return i;"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + "}"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + " return lRet;"
        GetHTMLCvtFDScript = GetHTMLCvtFDScript + " }" + vbCrLf
    End Function

    ''' <summary>
    ''' The search bar shows only with bit 32: a search button that posts back, and a reset button
    ''' calling QueryClear when system value 10104 is positive.
    ''' </summary>
    Private Function GetSearchBtn() As String
        Dim strIconCss As String = ""
        Dim oBtnSearch As Button
        Dim oAddStd As System.Text.StringBuilder = New System.Text.StringBuilder("")

        '搜索条件按钮
        strIconCss = G_oSvc.DB_GetSystemValue(10150)
        If strIconCss.Length = 0 Then strIconCss = "fa fa-search-plus iconBtn"
        If (m_lNewUpdate And 32) <> 0 Then
            oBtnSearch = New Button
            ' The postback reference is built from this unparented Button, so the event target in
            ' the script comes from the ID set here.
            oBtnSearch.ID = "BtnSearch"
            oAddStd.Append(GetOneAddBtn(0, _
                                                                "BtnSearch", _
                                                                G_oSvc.DB_GetFieldCaption(7004002) + "," + G_oSvc.DB_GetFieldCaption(7004003), _
                                                                strIconCss, _
                                                                "", _
                                                                    IIf(m_bWait, "G_ShowWaitQry();", "") & "$('#BtnSearch').linkbutton('disable');" & Page.ClientScript.GetPostBackEventReference(oBtnSearch, ""), _
                                                                True, _
                                                                False, 80))

            strIconCss = G_oSvc.DB_GetSystemValue(10151)
            If strIconCss.Length = 0 Then strIconCss = "fa fa-recycle iconBtn"
            If G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10104)) > 0 Then
                oAddStd.Append(GetOneAddBtn(0, _
                                                                "BtnQryReset", _
                                                                G_oSvc.DB_GetFieldCaption(7003996) + "," + G_oSvc.DB_GetFieldCaption(7003997), _
                                                                strIconCss, _
                                                                "", _
                                                                "QueryClear()", _
                                                                True, _
                                                                False, 0))
            End If

        End If

        strIconCss = G_oSvc.DB_GetSystemValue(10159)
        If strIconCss.Length = 0 Then strIconCss = "fa fa-search-plus iconBtn"
        oAddStd.Append("&nbsp;&nbsp;&nbsp;&nbsp;")
        Return oAddStd.ToString
    End Function

    '取得行内合计的scirpt
    Private Function GetGridHTMLScriptFooter(ByVal bWithTotalRow As Boolean, ByVal oData As DataTable) As String
        ' Called only with at least one row. The last row becomes the footer text with each cell
        ' JavaScript-escaped, the footer gets a background color (pink by default), and the row is
        ' then removed so the grid shows data rows only.
        Dim strTemp As String
        Dim strRet As String = ""
        Dim lCol As Integer
        Dim strTotalRow As String = ""

        If bWithTotalRow Then
            '处理第一行.
            'addFooter,调色板,所选行统计
            For lCol = 0 To oData.Columns.Count - 1
                strTemp = G_oSvc.SB_MyTrim(oData.Rows(oData.Rows.Count - 1)(lCol))
                strTotalRow = strTotalRow + Chr(34) + System.Web.HttpUtility.JavaScriptStringEncode(strTemp) + Chr(34) + ","
            Next

            If strTotalRow.Length > 0 Then
                strTotalRow = "[" + Left(strTotalRow, strTotalRow.Length - 1) + "]"
            End If
            strRet = strRet + m_strGridObjeName + ".setFooterVisible(true);" + vbCrLf
            strRet = strRet + m_strGridObjeName + ".setFooterText(" + strTotalRow + ");" + vbCrLf

            Dim strColor As String
            strColor = G_oSvc.DB_GetSystemValue(10148)
            If strColor.Length = 0 Then strColor = "pink"

            strRet = strRet + m_strGridObjeName + ".getFooterTemplate().setStyle('background', '" + strColor + "'); " + vbCrLf

            ' With select totals, shift and ctrl clicks recompute the footer, and the footer grows
            ' to 30px with wrapping so it can hold two lines.
            If Me.IsSelectTotal Then
                strRet = strRet + m_strGridObjeName + ".onRowShiftClicked=function(){DoSelTotal();};" + vbCrLf
                strRet = strRet + m_strGridObjeName + ".onRowCtrlClicked=function(){DoSelTotal();};" + vbCrLf
                strRet = strRet + m_strGridObjeName + ".setFooterHeight(30);" + vbCrLf
                strRet = strRet + m_strGridObjeName + ".getFooterTemplate().setClass('text','wrap');" + vbCrLf
                Dim strIdxTotal As String = ""
                Dim strColTotal As String = ""
                'COL,Total.
                For lCol = 1 To oData.Columns.Count - 1
                    ' Column 0 is skipped, and only columns whose total is non-empty take part in
                    ' the selection sums.
                    strTemp = G_oSvc.SB_MyTrim(oData.Rows(oData.Rows.Count - 1)(lCol))
                    If strTemp.Length > 0 Then
                        strIdxTotal = strIdxTotal & lCol & ","
                        strColTotal = strColTotal & ToJSArrayItem(strTemp) & ","
                    End If
                Next
                If strIdxTotal.Length > 0 Then
                    strIdxTotal = Left(strIdxTotal, strIdxTotal.Length - 1)
                    strColTotal = Left(strColTotal, strColTotal.Length - 1)
                End If

                ' DoSelTotal puts the selected-row sum above the original total in each listed
                ' column; e.g. selected values 10 and 2.5 over a total of 120 show "12.5<br/>120".
                strRet = strRet + "function DoSelTotal(){var oArrIdx=new Array(" & strIdxTotal & ");var oArrTotal=new Array(" & strColTotal & ");for(var i=0;i<oArrIdx.length;i++){" & m_strGridObjeName & ".setFooterText(DoSelTotalCol(oArrIdx[i])+'<br/>'+oArrTotal[i],oArrIdx[i]);" & m_strGridObjeName & ".getFooterTemplate(oArrIdx[i]).refresh();}}"
                ' Empty cells are skipped, values are read with parseFloat, and the sum is rounded
                ' to three decimals.
                strRet = strRet + "function DoSelTotalCol(lCol){var dTotal=0;var dVal=0;var strIdxs=" & m_strGridObjeName & ".getSelectedRows();for(i=1;i<=SeperateGetCount(strIdxs);i++){dVal= GetCellValue(SeperateGetItem(strIdxs, i),lCol);if(dVal.length>0){dTotal=dTotal+parseFloat(dVal);}}return Math.round(dTotal*1000)/1000;}"
            End If

            ' This removes the row from the caller's own table and lowers m_lRows, so MakeToXML
            ' and setRowCount both leave it out.
            oData.Rows.RemoveAt(oData.Rows.Count - 1)
            m_lRows = m_lRows - 1
        End If

        ' RooterScript is appended whether or not a total row exists.
        If m_strRooterScript.Length > 0 Then strRet = strRet + m_strRooterScript + vbCrLf
        GetGridHTMLScriptFooter = strRet
    End Function
    ''' <summary>
    ''' Same footer as the DataTable version but without selection totals. The total row stays in
    ''' the XML string; it is hidden only by lowering m_lRows, so RowsCount 11 reads Row10 and the
    ''' grid is told 10 rows.
    ''' </summary>
    Private Function GetGridHTMLScriptFooter(ByVal bWithTotalRow As Boolean, ByVal oRootNode As System.Xml.XmlNode) As String
        Dim lCol As Integer
        Dim strTemp As String
        Dim strRet As String = ""
        Dim strTotalRow As String = ""

        If bWithTotalRow Then
            Dim oNode As System.Xml.XmlNode = oRootNode.SelectSingleNode("Row" + (m_lRows - 1).ToString)
            Dim onodeCur As System.Xml.XmlNode
            If IsNothing(oNode) = False Then
                '处理第一行.
                'addFooter,调色板,所选行统计
                For lCol = 0 To m_lCols - 1
                    ' Reads exactly m_lCols cells, and a missing Cn element becomes an empty
                    ' footer cell.
                    onodeCur = oNode.SelectSingleNode("C" + lCol.ToString)
                    If IsNothing(onodeCur) = False Then
                        strTotalRow = strTotalRow + Chr(34) + System.Web.HttpUtility.JavaScriptStringEncode(onodeCur.InnerText) + Chr(34) + ","
                    Else
                        strTotalRow = strTotalRow + Chr(34) + Chr(34) + ","
                    End If
                Next
                If strTotalRow.Length > 0 Then
                    strTotalRow = "[" + Left(strTotalRow, strTotalRow.Length - 1) + "]"
                End If
                strRet = strRet + m_strGridObjeName + ".setFooterVisible(true);" + vbCrLf
                strRet = strRet + m_strGridObjeName + ".setFooterText(" + strTotalRow + ");" + vbCrLf

                Dim strColor As String
                strColor = G_oSvc.DB_GetSystemValue(10148)
                If strColor.Length = 0 Then strColor = "pink"
                strRet = strRet + m_strGridObjeName + ".getFooterTemplate().setStyle('background', '" + strColor + "'); " + vbCrLf
                m_lRows = m_lRows - 1
            End If
        End If

        If m_strRooterScript.Length > 0 Then strRet = strRet + m_strRooterScript + vbCrLf
        GetGridHTMLScriptFooter = strRet
    End Function
    '数值按数字输出,其它按字符串输出.
    Private Function ToJSArrayItem(ByVal strValue As String) As String
        ' Numbers are written as JavaScript number literals and anything else as an escaped
        ' string: "1e3" gives 1000, "120" gives 120, while "1,5" fails the invariant parse and
        ' becomes "1,5" in quotes.
        Dim dVal As Double
        If Double.TryParse(strValue, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, dVal) Then
            Return dVal.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return Chr(34) & System.Web.HttpUtility.JavaScriptStringEncode(strValue) & Chr(34)
    End Function
    ''' <summary>
    ''' Formats a cell by the form field's declared type; columns beyond the form's field count, and
    ''' the string and select-bit types, are trimmed text, and an unknown type is logged and gives
    ''' an empty string.
    ''' </summary>
    Private Function MyConvertValue(ByVal oValue As Object, ByVal lCol As Integer, ByVal oFormList As SysFormList) As String
        MyConvertValue = ""
        If lCol < oFormList.FieldCount Then
            Select Case oFormList.Fields(lCol).DataType
                Case CalvoBex.SysConst.SysFieldTypeConstants.sysString, SysConst.SysFieldTypeConstants.sysTextHZ, SysConst.SysFieldTypeConstants.sysStringEx 'String,Text,HZ
                    MyConvertValue = G_oSvc.SB_MyTrim(oValue)
                Case SysConst.SysFieldTypeConstants.sysMasterType '字典,转换.
                    ' Dictionary-type values are numeric keys turned into display text through the
                    ' field's MstTypeIndex.
                    MyConvertValue = G_oSvc.CO_ConvertToString(oFormList.Fields(lCol).MstTypeIndex, G_oSvc.SB_MyVal(oValue))
                Case SysConst.SysFieldTypeConstants.sysDateTime '日期与时间
                    If oFormList.Fields(lCol).SubTypeIndex <> 120 And oFormList.Fields(lCol).SubTypeIndex <> 121 Then '[SubType]=120 等于 [Date]        --日期 YYYY-MM-DD
                        MyConvertValue = G_oSvc.GetShowDate(G_oSvc.DB_MyDate(oValue))
                    Else
                        MyConvertValue = G_oSvc.SB_MyTrim(oValue)
                    End If
                Case SysConst.SysFieldTypeConstants.sysDoubleNumber, SysConst.SysFieldTypeConstants.sysFloatNumber, SysConst.SysFieldTypeConstants.sysIntegerNumber   '小数,数字
                    '目前此处未处理"总数"的问题.
                    If G_oSvc.SB_MyVal(oValue) <> 0 Then
                        ' Zero numbers show as empty cells; others use the field's FormatText when
                        ' present, so 1234.5 with "#,##0.00" gives 1,234.50 under a culture that
                        ' uses those separators.
                        If oFormList.Fields(lCol).FormatText <> "" Then
                            MyConvertValue = Format(G_oSvc.SB_MyVal(oValue), oFormList.Fields(lCol).FormatText)
                        Else
                            MyConvertValue = G_oSvc.SB_MyTrim(oValue)
                        End If
                    Else
                        MyConvertValue = ""
                    End If
                Case SysConst.SysFieldTypeConstants.sysSelectBit
                    MyConvertValue = G_oSvc.SB_MyTrim(oValue)
                Case Else
                    G_oSvc.Sys_WriteDebug("MyConvertValue no such type", "--" + Convert.ToString(oFormList.Fields(lCol).DataType))
            End Select
        Else
            MyConvertValue = G_oSvc.SB_MyTrim(oValue)
        End If
    End Function

    ''' <summary>
    ''' Runs during MyBase.OnInit, after OnInit has already fetched the service; a positive system
    ''' value replaces any HeightRow set earlier.
    ''' </summary>
    Private Sub CtlListViewMy_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        If G_oSvc IsNot Nothing Then
            If G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10106)) > 0 Then
                m_lHeightRow = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10106))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Width of the row-number column by digit count: under 10, under 100, under 1000, under 10000,
    ''' or more, each from its own system value with fallbacks 20, 25, 32, 38 and 44. Zero rows keep
    ''' 32; 250 rows use the third band.
    ''' </summary>
    Private Function SubGetIndexColWid() As Integer
        Dim lRet As Integer = 32
        If m_lRows > 0 Then
            If m_lRows < 10 Then
                lRet = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10165))
                If lRet < 1 Then lRet = 20
            ElseIf m_lRows < 100 Then
                lRet = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10166))
                If lRet < 1 Then lRet = 25 '2 Digital
            ElseIf m_lRows < 1000 Then
                lRet = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10167))
                If lRet < 1 Then lRet = 32
            ElseIf m_lRows < 10000 Then
                lRet = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10168))
                If lRet < 1 Then lRet = 38
            Else
                lRet = G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10169))
                If lRet < 1 Then lRet = 44
            End If
        End If
        SubGetIndexColWid = lRet
    End Function

    '所见直未处理数据模型
    Private Sub InitSysFormListBtn()
        ' Reads the form's button rows (ValidFlag 1, ordered by type then OrderIdx); in this
        ' method bLocked True means the button is allowed. Custom buttons, row buttons and button
        ' script bodies are collected, and standard buttons that are not allowed have their bits
        ' cleared from m_lNewUpdate.
        Dim lBtnIdx As Integer = 0 '添加于2012-10-25, 序号!!!.
        Dim strSQL As String = ""
        Dim strBtn As String
        Dim strBtnCap As String

        Dim strToolTip As String

        Dim oAddStd As System.Text.StringBuilder = New System.Text.StringBuilder("")
        Dim oAddBody As System.Text.StringBuilder = New System.Text.StringBuilder("")
        Dim oRowBtn As System.Text.StringBuilder = New System.Text.StringBuilder("")

        Dim bLocked As Boolean
        Dim bNoDataEnable As Boolean

        Try
            If m_lFormIdx > 1 Then
                strSQL = "Select * from SysFormListBtn Where (FormListIndex=" & m_lFormIdx & ") And ValidFlag=1 Order By ListBtnType,OrderIdx"
                Dim oTable As DataTable = G_oSvc.DB_ExecSelectSQLTable(strSQL, False)
                Dim strScripe As String
                For Fld As Integer = 0 To oTable.Rows.Count - 1
                    bLocked = True
                    bNoDataEnable = True


                    '隐藏 判定.
                    strScripe = G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("VisibleBody"))
                    ' The visibility script is expanded with the page parameters first; an empty
                    ' result skips the check and leaves the button allowed.
                    strScripe = ConvertListViewPara(G_oSvc, strScripe, m_ArrPara, Page)

                    If strScripe.Length > 0 Then
                        Dim arrPara(0) As Object
                        Dim oSys As SysScript = New SysScript(True)
                        oSys.SourceCode = strScripe
                        Try
                            ' Only an explicit False result disallows the button; a script error
                            ' is logged and leaves it allowed.
                            If oSys.Running(G_oSvc, m_ArrPara, arrPara) Then
                                If arrPara(0) = False Then bLocked = False
                            End If
                        Catch ex As Exception
                            G_oSvc.Sys_WriteDebug("InitSysFormListBtn-ScritpVisible", "BtnID=" & G_oSvc.SB_MyVal(oTable.Rows(Fld)("FormListBtnID")) & "--" & ex.Message)
                        End Try
                    End If
                    '权限判定.
                    If G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("PrvBtnValIdx")) + G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("PrvBtnBitIdx")) > 0 Then
                        ' Denied when the privilege value has the given bit clear; bit index 3
                        ' tests mask 8. Both indexes zero skips the check.
                        If (G_oSvc.PV_GetPreviligeValue(G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("PrvBtnValIdx"))) And (2 ^ G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("PrvBtnBitIdx")))) = 0 Then bLocked = False
                    End If

                    If m_bRunning = False Then
                        ' Applies only when no data query has run: flag 1 makes the button
                        ' explicitly enabled, flag 2 disallows it.
                        If G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("NewShowFlag")) = 1 Then bNoDataEnable = False '有新建权限!!
                        If G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("NewShowFlag")) = 2 Then bLocked = False '刷新按钮.
                    End If


                    'Disable方式,2013-01-07 
                    If G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("DisableType")) = 0 Then bNoDataEnable = False

                    'add,edit,del,print,sel,preview,other,repickdata,rowselector
                    Select Case G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("ListBtnType"))
                        ' Custom buttons go through ProcessDisableBtn so buttons carrying
                        ' disabled:false are greyed out until data is shown; rows with a
                        ' BtnMenuType produce no button.
                        Case 0 '其它按钮
                            If bLocked Then
                                If G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("BtnCaptionIdx")) > 1 Then
                                    strBtnCap = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("BtnCaptionIdx")))
                                Else
                                    strBtnCap = G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("BtnCaption"))
                                End If
                                If G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("BtnTitleIdx")) > 1 Then
                                    strToolTip = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("BtnTitleIdx")))
                                Else
                                    strToolTip = G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("BtnTitle"))
                                End If
                                strBtn = G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("BtnMenuType"))
                                If strBtn.Length = 0 Then
                                    oAddStd.Append(ProcessDisableBtn(GetOneAddBtn(0, _
                                                                    G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("BtnName")), _
                                                                    strBtnCap + "," + strToolTip, _
                                                                    G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("BtnImg")), _
                                                                    "", _
                                                                    G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("FunctionName")), _
                                                                    bNoDataEnable, _
                                                                    m_bLocked, 0)))
                                Else
                                End If
                            End If
                        ' Puts a clickable button template into the grid column given by OrderIdx,
                        ' within the form's field range; its click script gets lRow from
                        ' MyGetClickRow.
                        Case 50 '行内按钮, Add Cover Js to SysFormList.UtilFields
                            If G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("OrderIdx")) >= 0 And G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("OrderIdx")) < oForm.FieldCount Then
                                If G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("BtnCaptionIdx")) > 1 Then
                                    strBtnCap = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("BtnCaptionIdx")))
                                Else
                                    strBtnCap = G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("BtnCaption"))
                                End If

                                Dim strTempID As String = "oTemp" + G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("OrderIdx"))
                                Dim strBtnID As String = "oBtn" + G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("OrderIdx"))
                                oRowBtn.Append("var " & strTempID & "=new AW.System.Template;")
                                oRowBtn.Append(strTempID & ".setClass('item', 'template');")
                                oRowBtn.Append(strTempID & ".setClass('templates', 'cell');")

                                oRowBtn.Append("var " & strBtnID & "=new AW.UI.Button;")

                                oRowBtn.Append(strBtnID & ".setId('" & strBtnID & "');")
                                oRowBtn.Append(strBtnID & ".setControlText('" & strBtnCap & "');")
                                oRowBtn.Append(strBtnID & ".setSize(" & G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("BtnWidth")) & ",25);")

                                oRowBtn.Append(strTempID & ".setContent('button', " & strBtnID & ");")
                                oRowBtn.Append("obj.setCellTemplate(" & strTempID & "," & G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("OrderIdx")) & "); ")
                                oRowBtn.Append(strBtnID & ".onControlClicked = function(e) {var lRow = MyGetClickRow(e);" & G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("FunctionName")) & "};")
                                ' lBtnIdx counts every type-50 row, in range or not, so
                                ' MyGetClickRow is written only while handling the first such row.
                                If lBtnIdx = 0 Then oRowBtn.Append("function MyGetClickRow(e){return obj.getCurrentRow();}")

                            End If
                            lBtnIdx = lBtnIdx + 1
                        ' For types 1, 2, 4 and 6 the cleared bit is 2 to the power of the type: 2
                        ' new, 4 update, 16 delete and 64 print, matching the bits GetStandarBtn
                        ' tests.
                        Case 1 '新增
                            If bLocked Then
                                strSettingFunNew = G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("FunctionName"))
                            Else '根据LocalSetting来调整按钮状态.
                                m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("ListBtnType")))
                            End If
                        Case 2 '更新
                            If bLocked Then
                                strSettingFunUpdate = G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("FunctionName"))
                            Else
                                m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("ListBtnType")))
                            End If
                        Case 4 '删除
                            If bLocked Then
                                strSettingFunDelete = G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("FunctionName"))
                            Else
                                m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("ListBtnType")))
                            End If
                        Case 6 '打印
                            If bLocked Then
                                strSettingFunPrint = G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("FunctionName"))
                            Else
                                m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("ListBtnType")))
                            End If
                        Case Else
                            If Not bLocked Then '根据LocalSetting来调整按钮状态.
                                m_lNewUpdate = ListviewButtonExcept(m_lNewUpdate, 2 ^ G_oSvc.SB_MyVal(oTable.Rows(Fld).Item("ListBtnType")))
                            End If
                    End Select

                    '函数执行代码.
                    Dim strFunBody As String
                    ' Script bodies of allowed buttons get their placeholders replaced, @BtnID@
                    ' and @DBCap(n)@ first, then the print template and SQL, then the page
                    ' parameters.
                    strFunBody = G_oSvc.SB_MyTrim(oTable.Rows(Fld).Item("FunctionBody"))
                    If bLocked And strFunBody.Length > 0 Then
                        strFunBody = SubCvtBtnJSPara(strFunBody, oTable.Rows(Fld).Item("FormListBtnID"))
                        strFunBody = Replace(strFunBody, "@PrtIdx@", oForm.TempletIndex)
                        strFunBody = Replace(strFunBody, "@PrtSQL@", oForm.ListPrvAttSQL)
                        strFunBody = ConvertListViewPara(G_oSvc, strFunBody, m_ArrPara, Page)
                        oAddBody.Append(strFunBody + vbCrLf)
                    End If
                Next
            End If
        Catch ex As Exception
            G_oSvc.Sys_WriteDebug("SvrCtrol-InitSysFormListBtn", "未找到SysFormListBtn表！" + ex.Message)
        End Try
        strSettingAddBtn = oAddStd.ToString
        strSettingAddBody = oAddBody.ToString
        m_strRowBtnFun = oRowBtn.ToString
    End Sub
    '根据SysFormList的定义来进行处理.
    Private Sub InitListviewColor(ByVal oForm As SysFormList)
        ' Sorts the form's per-field color settings by ColorType: 2 row background, 1 cell
        ' background, 4 link column, 5 image column.
        For lFld As Integer = 0 To oForm.FieldCount - 1
            If oForm.Fields(lFld).ColorType > 0 Then
                '将各种不同的颜色设置归类,
                Select Case oForm.Fields(lFld).ColorType
                    Case 2 '表示行色
                        m_strColorFunBack = oForm.Fields(lFld).ColorScript
                        ' A row color set by the page through ColorFun wins; the form's script is
                        ' used only when none was set.
                        If m_strColorFun.Length = 0 Then m_strColorFun = m_strColorFunBack
                    Case 1 '== 单元格颜色
                        ColorFunCellAdd(lFld, 0, oForm.Fields(lFld).ColorScript)
                    Case 4 '链接模式
                        m_strColURLFun = m_strColURLFun + URLFunCellAdd(lFld, oForm.Fields(lFld).ColorScript)
                    Case 5 '图片
                        m_strImageColFun = m_strImageColFun & vbTab & m_strGridObjeName & ".setCellTemplate(new AW.Templates.ImageText," & CStr(lFld) & ");" & vbCrLf
                        If oForm.Fields(lFld).ColorScript.Length > 0 Then
                            'Change To Func For Image Customed.
                            m_strImageMatchFun = m_strImageMatchFun & oForm.Fields(lFld).ColorScript & vbCrLf
                        End If
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Example for column 3: defines oLink3, whose links call OnLVLink3(column, row), switches
    ''' column 3 to the link template, and wraps strFun in OnLVLink3 so the body can use lCol and
    ''' lRow.
    ''' </summary>
    Public Function URLFunCellAdd(ByVal lCol As Integer, ByVal strFun As String) As String
        Dim strRet As String = ""
        '处理链接,链接是在单元格定义链接,在链接模板中处理定义.
        strRet = "var oLink" + CStr(lCol) + "= function(lCol,lRow){ "
        strRet = strRet + "return 'javascript:OnLVLink" + CStr(lCol) + "(' + lCol + ',' + lRow + ')'};"
        strRet = strRet + m_strGridObjeName + ".setCellLink(oLink" & CStr(lCol) & "," & CStr(lCol) & "); "
        strRet = strRet + m_strGridObjeName + ".setCellTemplate(new AW.Templates.Link," & CStr(lCol) & ");"
        strRet = strRet + "function OnLVLink" + CStr(lCol) + "(lCol,lRow){"
        strRet = strRet + strFun
        strRet = strRet + "};"
        URLFunCellAdd = strRet
    End Function
    ''' <summary>
    ''' Turns disabled:false into disabled:true unless the control is running with a DataTable that
    ''' has rows, so data supplied only as XML always leaves such buttons greyed out; buttons
    ''' without disabled:false are unchanged.
    ''' </summary>
    Private Function ProcessDisableBtn(ByVal strBtn As String) As String
        If strBtn.Length = 0 Then Return ""
        Dim strRet As String = strBtn '处理是否显灰,只判定是否查询过数据.
        Dim bDisable As Boolean = True
        If Not (IsNothing(m_oDataTable)) Then
            If m_bRunning And m_oDataTable.Rows.Count > 0 Then bDisable = False
        Else
        End If
        If bDisable Then strRet = Replace(strRet, "disabled:false", "disabled:true")
        ProcessDisableBtn = strRet
    End Function

    '从按钮模式中,排除无效的新增,更新,删除,打印,等按钮.
    Private Function ListviewButtonExcept(ByVal lBtnShowValue As Integer, ByVal lExcept As Integer) As Integer
        ' -1 Xor mask is the bitwise complement of the mask, so this clears those bits: 896 with
        ' 256 removed gives 640.
        ListviewButtonExcept = (lBtnShowValue) And (-1 Xor lExcept)
    End Function

    '转换javascript脚本中的参数.
    Private Function SubCvtBtnJSPara(ByVal strJSScript As String, ByVal lBtnID As Integer) As String
        ' Replaces @BtnID@, then each @DBCap(n)@ token with field caption n, e.g.
        ' "alert('@DBCap(25)@ ok')" becomes alert(' + caption 25 + " ok').
        Dim strRet As String = ""
        Dim strTemp As String
        Dim arrTemp() As String
        SubCvtBtnJSPara = ""
        strTemp = Replace(strJSScript, "@BtnID@", lBtnID.ToString)
        Try
            ' Splitting on the opening token leaves each later piece starting with the number,
            ' closed by ")@".
            arrTemp = System.Text.RegularExpressions.Regex.Split(strTemp, "\@DBCap\(", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim iPos As Integer = -1
            Dim strCheck As String = ""
            Dim lVal As Integer
            For i As Integer = 0 To arrTemp.Length - 1
                iPos = InStr(1, arrTemp(i), ")@")
                If iPos > 0 Then
                    strCheck = Left(arrTemp(i), iPos - 1)
                    lVal = G_oSvc.SB_MyVal(strCheck)
                    strCheck = Right(arrTemp(i), arrTemp(i).Length - iPos - 1)
                    ' A number of 1 or less drops the token and keeps only the text after it.
                    If lVal > 1 Then
                        strCheck = G_oSvc.DB_GetFieldCaption(lVal) + strCheck
                    End If
                Else
                    strCheck = arrTemp(i)
                End If
                strRet = strRet + strCheck
            Next
        Catch ex As Exception
            ' On any error the original script is returned unchanged and logged with the button
            ' id.
            strRet = strJSScript
            G_oSvc.Sys_WriteDebug("ListView-SubCvtBtnJSPara", "BtnID=" & lBtnID & "   " & strJSScript)
        End Try
        SubCvtBtnJSPara = strRet
    End Function
End Class
End Namespace
