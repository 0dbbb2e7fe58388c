' Renders two server-side input controls that write jQuery combo widget script into the page: a
' lookup control and a numeric input. The lookup becomes a combo grid fed by a JSON data URL, or a
' combo tree built from database rows when its control type is 1. OnPreRender calls InitOptions.
' InitOptions builds the widget options for InitControl and registers a script that declares a
' client variable named after the control id plus "_dt" and sets the initial value. It also hands
' back a client formatter function through its ByRef parameter. InitColumns defines grid columns
' C0–C3 and, in grid mode, calls GetMTContents, which loads the number, code and names that the
' initial and locked display scripts use. The numeric control parses posted text into a Double in
' LoadPostData and formats it again by its decimal count during pre-render.
Imports System.Collections.Specialized
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions
Imports Microsoft.JScript.GlobalObject

Namespace CustomControls

    Public Class CtlMT
        Inherits CtlBaseGrid

        ''' <summary>
        ''' InitOptions replaces {0} with the MTType number and {1} with the Base64 form of AttSQL
        ''' passed through escape; "&amp;rows=99999999&amp;page=1" is appended only when rows are
        ''' preloaded.
        ''' </summary>
        Private m_strUrl As String = "../SysBase/SysData/GetDataMTReq.aspx?ResType=json&ParaMTType={0}&AttSQL={1}"
        ''' <summary>
        ''' A value of 1 selects the combo tree path in InitOptions; any other value builds the
        ''' combo grid.
        ''' </summary>
        Private m_lCtlType As Integer = 0
        Private m_strAttSQL As String = ""
        Private m_lMTType As Integer = 0
        Private m_bSelectOnly As Boolean = False
        ''' <summary>
        ''' In tree mode the default 500 is treated as unset and replaced by 220 before it is
        ''' written into the options.
        ''' </summary>
        Private m_lPanelWidth As Integer = 500
        Private m_lPanelHeight As Integer = 300
        ''' <summary>
        ''' The {Cn} placeholders are turned into row field reads by GetFormatter; InitColumns
        ''' supplies a default only when this has been set to "".
        ''' </summary>
        Private m_strFormatter As String = "{C0}/{C2}"
        Private m_strValueField As String = ""
        Private m_strTextField As String = ""
        Private m_strSelPara As String = ""
        ''' <summary>
        ''' m_strMainNo also serves as the cache key that lets GetMTContents skip a repeated query;
        ''' these four fields are filled together and emptied together by ClearMT.
        ''' </summary>
        Private m_strMainNo As String = ""
        Private m_strMainName As String = ""
        Private m_strRemerCode As String = ""
        Private m_strSubName As String = ""

        ''' <summary>
        ''' One flat tree row; FatherCode holds the parent's Code and is empty for top-level rows.
        ''' </summary>
        Public Structure StructTree
            Dim Code As String
            Dim Caption As String
            Dim FatherCode As String
        End Structure

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub InitColumns()
            Dim lWidth As Integer

            ' Because of this guard, columns, value and text fields and the GetMTContents lookup
            ' are set up only on the first call.
            If Columns.Count = 0 Then
                Columns.Add(New ClsColumn("C0", "NO", 50, Me.Sortable, Align.Left))
                Columns.Add(New ClsColumn("C1", "CODE", 85, Me.Sortable, Align.Left))

                '2016/05/25 擴大公司別顯示寬度
                lWidth = 170
                ' With the row-number column shown, each name column shrinks from 170 to 155
                ' pixels.
                If ShowRowNumber Then lWidth = 155
                Columns.Add(New ClsColumn("C2", "MAIN_NAME", lWidth, Me.Sortable, Align.Left))
                Columns.Add(New ClsColumn("C3", "SUB_NAME", lWidth, Me.Sortable, Align.Left))

                If m_lCtlType = 1 Then
                    m_strValueField = "C2"
                    If m_strFormatter = "" Then m_strFormatter = "{C2}"
                Else

                    '2011/5/18 Load MT Basic Data
                    GetMTContents(Me.Value)
                    ' Grid mode keys rows by C0, so combogrid setValue with the stored number
                    ' selects the matching row.
                    m_strValueField = "C0"
                    If m_strFormatter = "" Then m_strFormatter = "{C0}/{C2}"

                End If

                m_strTextField = "C2"
                If m_strFormatter = "" Then m_strFormatter = "{C0}/{C2}"

            End If

        End Sub

        Public Sub InitOptions(ByVal oPage As Page, _
                               ByVal strID As String, _
                               ByVal bLoadData As Boolean, _
                               ByVal strFormatter As String, _
                               ByRef strOutFmt As String)
            Dim strInstOption As String = ""
            Dim strData As String
            Dim strSetValue As String
            Dim strScript As String
            Dim strLoadEvent As String
            Dim strLoadEventCmd As String
            Dim strOther As String
            Dim strUrlLoad As String

            ' Svc must exist before PrcAttSQL and the URL building below, both of which call its
            ' Base64 encoder.
            If Svc Is Nothing Then G_GetPageSvc(oPage, Svc)
            ShowRowNumber = True

            ' PrcAttSQL encodes the m_strAttSQL field and also stores that field with "&amp;"
            ' turned back into "&".
            strInstOption = "ctltype:" & m_lCtlType & ",id:'" & strID & "'," & _
                            "attsql:'" & PrcAttSQL(m_strAttSQL) & "'," & _
                            "mttype:'" & m_lMTType & "'," & _
                            "mtpara:'" & m_strSelPara & "'," & _
                            "panelHeight:" & m_lPanelHeight & ","

            '2011/05/13 MT BreakControl Code
            If m_lCtlType = 1 Then

                If m_lPanelWidth = 500 Then m_lPanelWidth = 220

                ' The 50 ms delay in onHidePanel lets the combotree finish updating before the
                ' first visible input raises change.
                strInstOption = strInstOption & "panelWidth:" & Me.m_lPanelWidth & ",lines:true," & _
                    "onHidePanel: function(){setTimeout(function(){$('#" & _
                    strID & "').parent().find('input:visible:eq(0)').trigger('change');}, 50);},"

                strData = ""
                If bLoadData Then
                    strInstOption = strInstOption & "data:" & strID & "_dt,"
                    strData = LoadMTTreeData()
                End If
                strSetValue = "$('#" & strID & "').combotree('setValue','" & JsText(Me.Value) & "');"

                ' With no preloaded data this declares an undefined variable. The Return below
                ' skips InitColumns, so tree mode never runs the GetMTContents lookup.
                RunScript(oPage, strID, "var " & strID & "_dt" & If(strData = "", "", "=" & strData) & _
                        ";$(function(){" & strSetValue & "});")
                InitControl(EControlType.ComboTree, strInstOption)
                Return
            End If

            InitColumns()

            ' Calls a page-level selMTParam callback on panel hide, but only when a grid row is
            ' selected. It passes the value, text, id, encoded AttSQL, type, control type and
            ' selection parameter.
            strOther = "if (selMTParam!=undefined && $('#" & _
                strID & "').combogrid('grid').datagrid('getSelected')!=null) {selMTParam({Value:$('#" & _
                strID & "').combogrid('getValue'),Text:$('#" & _
                strID & "').combogrid('getText'),ID:'" & _
                strID & "',AttSql:'" & PrcAttSQL(Me.m_strAttSQL) & "',MTType:" & Me.m_lMTType & ",CtlType:" & _
                Me.m_lCtlType & ",MTPara:'" & Me.m_strSelPara & "'});}"

            ' For example, MTType 7 gives ParaMTType=7, and the Base64 AttSQL is passed through
            ' escape so characters such as '=' become percent codes.
            strUrlLoad = Me.Url.Replace("{0}", Me.m_lMTType).Replace("{1}", escape(Svc.SB_Base64Encode(m_strAttSQL)))
            '戴入資料
            strData = ""
            strLoadEvent = "onLoadSuccess"
            strLoadEventCmd = "filterData($('#" & strID & "'),true);"

            If bLoadData Then

                strData = GetUrlContent(strUrlLoad & "&rows=99999999&page=1", oPage, Svc)

                ' A JSON object reply is embedded as its rows array. The URL is then cleared so
                ' the grid does not fetch again, and the cache hook moves to onShowPanel without
                ' the filterData call. Any other reply is dropped and remote loading is kept.
                If strData.StartsWith("{") Then
                    strData = "=" & strData & ".rows"
                    strUrlLoad = ""
                    strLoadEvent = "onShowPanel"
                    strLoadEventCmd = ""
                Else
                    strData = ""
                End If
            End If

            If (bLoadData And strData <> "") Then strInstOption = strInstOption & "data:" & strID & "_dt,"

            ' The load handler stores data.rows into the "_dt" variable only while it is still
            ' null or undefined, so preloaded rows are not overwritten.
            strInstOption = (strInstOption & "fmt:'" & GetFormatter(strFormatter) & "'," & _
                "fitColumns:false," & _
                "selectOnNavigation:false," & _
                "idField:'" & Me.m_strValueField & "'," & _
                "textField:'" & Me.m_strTextField & "'," & _
                "panelWidth:" & Me.PanelWidth & "," & _
                strLoadEvent & ": function(data){if " & _
                "(" & strID & "_dt==null){" & _
                strID & "_dt=data.rows;} loadHighLightRowMT('" & _
                strID & "');" & _
                strLoadEventCmd & "}," & _
                "onHidePanel: function(){initEasyUIDisabled($('#" & strID & "'));fmtMT('" & strID & "',null,'" & GetFormatter(m_strFormatter) & "');" & strOther & "$('#" & strID & "').parent().find('input:visible:eq(0)').trigger('change');}," & _
                GetOptions(strID, strUrlLoad, True))

            InitControl(CtlBaseInput.EControlType.MT, strInstOption)

            '生出組值的腳本, 注意, 地址檔需要轉化一下位址值
            '因為欄位與Column中定議的不一致

            strScript = ""
            ' In grid mode with a value, fmtMT gets a row object built from the GetMTContents
            ' fields, so the text can show before any grid data loads.
            strScript = "$('#" & strID & "').combogrid('setValue','" & JsText(Me.Value) & "');"

            If m_lCtlType <> 1 And Me.Value.Length > 0 Then
                strScript = strScript & "fmtMT('" & strID & _
                    "',{'C0':'" & JsText(m_strMainNo) & "','C1':'" & _
                    JsText(Me.m_strRemerCode) & "','C2':'" & _
                    JsText(Me.m_strMainName) & "','C3':'" & _
                    JsText(Me.m_strSubName) & "'});"
            End If

            ' A locked control replaces the whole script with a setText call, so no setValue is
            ' issued.
            If Locked = True Then
                If Me.m_lCtlType = 1 Then
                    strScript = "$('#" & strID & "').combogrid('setText','" & JsText(Me.m_strMainNo) & "');"

                ElseIf Len(Me.m_strMainNo) > 0 Then
                    ' Types 7, 53 and 8 show the code in brackets: number "A01", code "X", name
                    ' "Foo" gives "A01/(X)Foo", while other types give "A01/Foo".
                    If Me.m_lMTType = 7 Or _
                       Me.m_lMTType = 53 Or _
                       Me.m_lMTType = 8 Then
                        strScript = "$('#" & strID & "').combogrid('setText','" & JsText(Me.m_strMainNo) & _
                                    "/(" & JsText(Me.m_strRemerCode) & ")" & JsText(Me.m_strMainName) & "');"
                    Else
                        strScript = "$('#" & strID & "').combogrid('setText','" & JsText(Me.m_strMainNo) & _
                                    "/" & JsText(Me.m_strMainName) & "');"

                    End If
                End If
            End If

            ' strData is either empty or "=<json>.rows", so the variable is declared bare or
            ' assigned the preloaded rows.
            RunScript(oPage, strID, "var " & strID & "_dt" & strData & _
                ";$(function(){" & strScript & "});")

            ' Hands back a client function that formats a cell value through getMTFmt, using the
            ' cached rows, the value field and the converted formatter.
            strOutFmt = "function(val){return getMTFmt('" & strID & "'," & strID & "_dt,'" & _
                        Me.m_strValueField & "','" & GetFormatter(strFormatter) & "', '" & _
                        Me.m_lCtlType & "', val);}"

        End Sub

        ''' <summary>
        ''' Looks up the table and column names for this type in sysmt, then reads valid rows into a
        ''' flat list and nests them with LoadMTTreeDataSub. The result is one root node with empty
        ''' id and text.
        ''' </summary>
        Private Function LoadMTTreeData() As String
            Dim strSQL As String
            Dim oRs As ADODB.Recordset
            Dim strCode As String
            Dim strName As String
            Dim strTable As String
            Dim strTmp As String
            Dim strResult As String

            ' The root wrapper is closed at the end in every case, so an empty result or an error
            ' still returns a root with an empty children array.
            strResult = "[{""id"":"""",""text"":"""",""children"":["

            strSQL = "select tablename,mainno,mainname from sysmt where mtindex=" & m_lMTType

            Try
                '2014/7/24 for 10202 unitbreak無法顯示傳動列表
                oRs = Svc.DB_ExecSelectSQL(strSQL, False)
                oRs.MoveFirst()
                ' EOF and BOF both true means the sysmt lookup found no row.
                If Not (oRs.EOF And oRs.BOF) Then

                    '2012/12 for 客戶需求,樹狀  make it into one tree
                    strName = oRs(1).Value
                    strCode = oRs(2).Value
                    strTable = oRs(0).Value
                    oRs.Close()
                    oRs = Nothing

                    ' The sysmt mainno column becomes the first selected column and so the node
                    ' Code. The mainname column becomes the caption. "order by 1" sorts by code,
                    ' which the recursive builder relies on.
                    strSQL = "Select " & strName & "," & strCode & ",fatherno " & _
                            "From " & strTable & " Where ValidFlag=1 " & _
                            Me.m_strAttSQL & " order by 1"
                    oRs = Svc.DB_ExecSelectSQL(strSQL, False)
                    Dim lstSource As New List(Of StructTree)

                    While Not oRs.EOF
                        Dim dtNew As StructTree

                        dtNew.Code = oRs(0).Value.ToString.Trim
                        ' Captions are written unescaped into JSON string literals, so double
                        ' quotes are replaced with single quotes.
                        dtNew.Caption = Replace(oRs(1).Value.ToString.Trim, """", "'")
                        dtNew.FatherCode = oRs(2).Value.ToString.Trim
                        lstSource.Add(dtNew)

                        oRs.MoveNext()
                    End While
                    oRs.Close()

                    strTmp = ""
                    ' An empty father code selects the top-level rows.
                    LoadMTTreeDataSub(lstSource, "", strTmp)
                    strResult += strTmp
                End If
            Catch ex As Exception
                Svc.Sys_WriteDebug("LoadMTTreeData", ex.Message)
            End Try


            strResult += "]}]"
            Return strResult
        End Function

        ''' <summary>
        ''' Appends a JSON object for each row whose FatherCode matches, using the caption as both
        ''' id and text. It recurses only when the very next list row is a child, so children must
        ''' sort directly after their parent. For example, codes 01, 0101 and 0102 under 01 give 01
        ''' with two children.
        ''' </summary>
        Private Sub LoadMTTreeDataSub(ByVal lstSource As List(Of StructTree), _
                                      ByVal strFatherCode As String, _
                                      ByRef strResult As String)
            Dim lIdx As Integer
            Dim lFctCnt As Integer = lstSource.Count
            Dim dtTmp As StructTree
            Dim strTmp As String

            For lIdx = 0 To lFctCnt - 1
                dtTmp = lstSource(lIdx)
                If dtTmp.FatherCode = strFatherCode Then
                    strResult += "{""id"":""" & dtTmp.Caption & """,""text"":""" & dtTmp.Caption & """"
                    '判斷是否為NodeChild Yes---加入state 為 closed 標識為葉子
                    If lIdx + 1 < lFctCnt Then

                        '2010/5/7 for 基金統計 MT請款統計中,項目組別可以展開到細來並支撐多項勾選
                        If lstSource(lIdx + 1).FatherCode = dtTmp.Code Then
                            ' "/" is floating division, so codes of length 4 or more give 2 or
                            ' above and start collapsed; codes "01" (1) and "012" (1.5) stay open.
                            If (dtTmp.Code.Length / 2) >= 2 Then
                                strResult += ",""state"":""closed"""


                            End If

                            strTmp = ""
                            LoadMTTreeDataSub(lstSource, dtTmp.Code, strTmp)
                            strResult += ",""children"":[" & strTmp & "]"
                        End If
                    End If

                    strResult += "},"

                End If
            Next

            If strResult <> "" Then

                ' Removes the comma left after the last sibling so the JSON array stays valid.
                If strResult.Substring(strResult.Length - 1) = "," Then strResult = strResult.Substring(0, strResult.Length - 1)

            End If

        End Sub

        ''' <summary>
        ''' Sortable is set here, before InitColumns reads Me.Sortable during pre-render.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)

            If Me.IsQuery Then InitQryCbo(1, Me.CtlCondition)
            DataMode = EDataMode.Remote
            Sortable = True
            AddHeight()
        End Sub

        '控制控件類型
        Public Property ControlType() As Integer
            Get
                Return Me.m_lCtlType
            End Get
            Set(ByVal Value As Integer)
                Me.m_lCtlType = Value
            End Set
        End Property

        '附加SQL
        Public Property AttSQL() As String
            Get
                Return Me.m_strAttSQL
            End Get
            Set(ByVal Value As String)
                Me.m_strAttSQL = Value
            End Set
        End Property

        '基本資料對照號
        Public Property MTType() As Integer
            Get
                Return Me.m_lMTType
            End Get
            Set(ByVal Value As Integer)
                Me.m_lMTType = Value
            End Set
        End Property

        Public Property ValueField() As String
            Get
                Return Me.m_strValueField
            End Get
            Set(ByVal Value As String)
                Me.m_strValueField = Value
            End Set
        End Property

        Public Property TextField() As String
            Get
                Return Me.m_strTextField
            End Get
            Set(ByVal Value As String)
                Me.m_strTextField = Value
            End Set
        End Property

        ''' <summary>
        ''' When true, OnPreRender calls SetReadOnly after the widget options are built.
        ''' </summary>
        Public Property IsSelectOnly() As Boolean
            Get
                Return Me.m_bSelectOnly
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bSelectOnly = Value

            End Set
        End Property

        Public Property PanelWidth() As Integer
            Get
                Return Me.m_lPanelWidth
            End Get
            Set(ByVal Value As Integer)
                Me.m_lPanelWidth = Value
            End Set
        End Property

        Public Property PanelHeight() As Integer
            Get
                Return Me.m_lPanelHeight
            End Get
            Set(ByVal Value As Integer)
                Me.m_lPanelHeight = Value
            End Set
        End Property

        ''' <summary>
        ''' A replacement URL must keep the {0} and {1} placeholders that InitOptions fills.
        ''' </summary>
        Public Property Url() As String
            Get
                Return m_strUrl
            End Get
            Set(ByVal Value As String)
                m_strUrl = Value
            End Set
        End Property

        Public Property SelPara() As String
            Get
                Return m_strSelPara
            End Get
            Set(ByVal Value As String)
                m_strSelPara = Value
            End Set
        End Property

        Public Property Formatter() As String
            Get
                Return m_strFormatter
            End Get
            Set(ByVal Value As String)
                m_strFormatter = Value
            End Set
        End Property

        ''' <summary>
        ''' Builds the widget without preloaded rows and discards the output formatter. Any
        ''' exception is only logged, leaving the control without its client script.
        ''' </summary>
        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            Dim lStep As Integer = 0

            Try

                MyBase.OnPreRender(e)
                lStep = 1

                lStep = 2

                InitOptions(Me.Page, Me.TextClientID, _
                            False, m_strFormatter, "")

                lStep = 4
                If m_bSelectOnly Then SetReadOnly()
            Catch ex As Exception
                Svc.LG_WriteToLog("CtlMT Error:" & ex.Message, 0)
            End Try

        End Sub

        '將Column定議,轉化是格式化串
        Private Function GetFormatter(ByVal strFormatter As String) As String
            ' Wraps the formatter in single quotes and replaces each {Cn} with a row read. For
            ' example, "{C0}/{C2}" becomes "'' + row['C0'] + '/' + row['C2'] + ''". Every
            ' apostrophe then becomes "^" so the expression fits inside the single-quoted script
            ' strings that InitOptions writes.
            Dim strFormat As String
            Dim lIdx As Integer

            strFormat = "'" & strFormatter.Replace("'", "\'") & "'"

            '如果有建立Column, 加入替換的字段
            For lIdx = 0 To Me.Columns.Count - 1
                strFormat = Regex.Replace(strFormat, "{" & Columns(lIdx).FieldName & "}", _
                            "' + row['" & Columns(lIdx).FieldName & _
                            "'] + '", RegexOptions.IgnoreCase)
            Next

            Return strFormat.Replace("'", "^")

        End Function

        ''' <summary>
        ''' Works on the m_strAttSQL field, and returns it unencoded when Svc is not available.
        ''' </summary>
        Private Function PrcAttSQL(ByVal strAttachSQL As String) As String
            m_strAttSQL = m_strAttSQL.Replace("&amp;", "&")
            If Not Svc Is Nothing Then
                Return Svc.SB_Base64Encode(m_strAttSQL)
            Else
                Return m_strAttSQL
            End If
        End Function

        ''' <summary>
        ''' An empty number clears the cached fields. Otherwise the field cache is filled from
        ''' columns 1–3 of the first row of this type's select, filtered on its field 1 with single
        ''' quotes doubled. Errors are only logged.
        ''' </summary>
        Public Sub GetMTContents(ByVal strNo As String)
            Dim strSQL As String
            Dim oRs As ADODB.Recordset

            If Len(strNo) = 0 Then
                ClearMT()
                Exit Sub
            End If

            Try
                If strNo = m_strMainNo And Len(m_strMainName) > 0 Then
                    '不用重復查詢數據庫!
                    Exit Sub
                End If

                strSQL = Svc.MT_GetMaintainSelSQL(m_lMTType)
                strSQL = Svc.SB_AddSQLString(strSQL, " And " & Svc.MT_GetMaintainFieldName(m_lMTType, 1) & "='" & strNo.Replace("'", "''") & "'")

                oRs = Svc.DB_ExecSelectSQL(strSQL, False)
                ' Clearing before reading means an unmatched number leaves every field empty,
                ' including m_strMainNo.
                ClearMT()
                If Not oRs.EOF Then
                    m_strMainNo = strNo
                    Me.m_strRemerCode = Svc.SB_MyTrim(oRs(1).Value)
                    Me.m_strMainName = Svc.SB_MyTrim(oRs(2).Value)
                    Me.m_strSubName = Svc.SB_MyTrim(oRs(3).Value)
                Else
                    ClearMT()
                End If
                oRs.Close()

            Catch ex As Exception
                Svc.Sys_WriteDebug("GetMTContents", ex.Message)
            End Try
        End Sub

        Private Shared Function JsText(ByVal strText As String) As String
            Dim sb As New System.Text.StringBuilder()

            If strText Is Nothing Then Return ""
            For Each c As Char In strText
                If AscW(c) < 32 OrElse "\'""<>&".IndexOf(c) >= 0 OrElse _
                   c = ChrW(&H2028) OrElse c = ChrW(&H2029) Then
                    sb.Append("\u").Append(AscW(c).ToString("x4"))
                Else
                    sb.Append(c)
                End If
            Next
            Return sb.ToString()
        End Function

        Private Sub ClearMT()
            Me.m_strMainNo = ""
            Me.m_strMainName = ""
            m_strRemerCode = ""
            m_strSubName = ""
        End Sub
    End Class

    Public Class CtlNumber
        Inherits CtlBaseInput
        Implements IPostBackDataHandler

        Private m_strColorCtrl As String = ""
        Private m_strGridMove As String = ""

        ''' <summary>
        ''' Holds the parsed number, while the base class Value keeps the raw text; setting the
        ''' shadowed Value changes only this field.
        ''' </summary>
        Private m_dValue As Double = 0
        Private m_lPoint As Integer = 0

        ''' <summary>
        ''' True when the last postback carried non-empty text, even text that failed to parse.
        ''' </summary>
        Private m_bKeyIn As Boolean = False

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub InitOptions()
            ' PointLength becomes the client widget's precision.
            InitControl(EControlType.Number, "precision:" & Me.m_lPoint)
        End Sub

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)

            If Me.IsQuery Then InitQryCbo(3, Me.CtlCondition)
            If (Not String.IsNullOrEmpty(Me.Value)) Then MyBase.Value = Me.Value
            AddHeight()
        End Sub

        Public Property PointLength() As Integer
            Get
                Return m_lPoint
            End Get
            Set(ByVal value As Integer)
                m_lPoint = value
            End Set
        End Property

        Public ReadOnly Property IsKeyIn() As Boolean
            Get
                Return m_bKeyIn
            End Get
        End Property

        Public Shadows Property Value() As Double
            Get
                Return m_dValue
            End Get
            Set(ByVal value As Double)
                m_dValue = value
            End Set
        End Property

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)

            InitOptions()

            ' Empty base text shows an empty box whatever m_dValue holds.
            If String.IsNullOrEmpty(MyBase.Value) Then
                SetTextValue("")
            Else
                SetTextValue(ShowNumToCtl())
            End If

        End Sub

        ''' <summary>
        ''' A negative PointLength uses general formatting. Zero floors the stored value itself, so
        ''' -2.5 becomes -3. A positive count pads to that many decimals: 3.14159 with 2 gives
        ''' "3.14". An exact zero shows "0", or nothing in query mode.
        ''' </summary>
        Private Function ShowNumToCtl() As String
            Dim lIdx As Integer
            Dim strFmt As String = ""
            Dim strResult As String = ""

            '顯示
            Select Case m_lPoint
                Case Is < 0
                    strResult = Format(m_dValue, "")

                Case 0
                    m_dValue = Conversion.Int(m_dValue)
                    strResult = Convert.ToString(m_dValue)

                Case Is > 0
                    If Not m_dValue = 0 Then
                        For lIdx = 1 To m_lPoint
                            strFmt = strFmt & "0"
                        Next
                        strResult = Format(m_dValue, "0." & strFmt)
                    Else
                        strResult = "0"
                    End If

            End Select

            If IsQuery And m_dValue = 0 Then strResult = ""

            Return strResult
        End Function

        ''' <summary>
        ''' Returns the base class change result, then parses the posted text; unparsable text such
        ''' as "abc" leaves the value 0 with IsKeyIn still true.
        ''' </summary>
        Public Shadows Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            LoadPostData = MyBase.LoadPostData(postDataKey, postCollection)

            '更新值
            If MyBase.Value <> "" Then
                m_bKeyIn = True
                Double.TryParse(MyBase.Value, m_dValue)
            Else
                m_dValue = 0
                m_bKeyIn = False
            End If

        End Function

    End Class

End Namespace
