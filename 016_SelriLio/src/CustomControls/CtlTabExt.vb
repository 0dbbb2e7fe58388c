' Renders a tab strip as an empty element with the easyui-tabs class, then fills it in the browser
' with script that adds one tab per entry in an in-memory list. Callers fill the list through
' AddTabURL and AddTabDIV. At render time, rows from the SysFormTab table for FormPageIndex are
' added as well; their URLs get a query string, and @ParaN@ placeholders are replaced from the
' TabPara array. URL tabs become iframes: the first loads at once and the others load when first
' selected. FormPageIndex, TabPara and SelectedIndex must be set before Render, because the
' database tabs are built there. The file also holds the tab model class and a time input control.
Imports System.Web
Imports System.Web.UI
Imports CalvoBex.Extensions
Imports System.Web.UI.WebControls

Namespace CustomControls
    ''' <summary>
    ''' Tab container control. Tabs come both from code and from the database, and all of them are
    ''' emitted as client script during Render.
    ''' </summary>
    Public Class CtlTabExt : Inherits CtlBase
        Private strTabContent As String = ""
        Private Const conParaCount As Integer = 10

        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)
        End Sub

        Public Enum ETabPosition
            Left
            Right
            Top
            Bottom
        End Enum

        Private m_lstTabs As New List(Of ClsTabPanel)
        ''' <summary>
        ''' 卡片集合
        ''' </summary>
        Public Property Tabs() As List(Of ClsTabPanel)
            Get
                Return m_lstTabs
            End Get
            Set(ByVal value As List(Of ClsTabPanel))
                m_lstTabs = value
            End Set
        End Property


        ''' <summary>
        ''' 自定义页面编号
        ''' </summary>
        Private m_lFormPageIndex As Integer = -1
        ''' <summary>
        ''' Only values above zero make InitTabList read tabs from the database. The default of -1
        ''' gives only tabs added in code.
        ''' </summary>
        Public Property FormPageIndex() As Integer
            Get
                Return m_lFormPageIndex
            End Get
            Set(ByVal value As Integer)
                m_lFormPageIndex = value
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes the base control's Height, so the value reaches the tab div's style
        ''' when Render writes it.
        ''' </summary>
        Public Property TabHeight() As Unit
            Get
                Return MyBase.Height
            End Get
            Set(ByVal value As Unit)
                MyBase.Height = value
            End Set
        End Property

        Public Property TabWidth() As Unit
            Get
                Return MyBase.Width
            End Get
            Set(ByVal value As Unit)
                MyBase.Width = value
            End Set
        End Property

        Private m_ArrPara(conParaCount - 1) As String
        ''' <summary>
        ''' Returns the array itself and has no setter, so callers fill its ten slots by index. The
        ''' values feed ConvertPara and ConvertToArrPara.
        ''' </summary>
        Public ReadOnly Property TabPara() As String()
            Get
                Return m_ArrPara
            End Get
        End Property


        Private m_ePosition As ETabPosition = ETabPosition.Top
        ''' <summary>
        ''' 页签位置
        ''' </summary>
        Public Property Position() As ETabPosition
            Get
                Return m_ePosition
            End Get
            Set(ByVal value As ETabPosition)
                m_ePosition = value
            End Set
        End Property

        Private m_lSelectedIndex As Integer = 0
        ''' <summary>
        ''' 选中的卡片下标
        ''' </summary>
        Public Property SelectedIndex() As Integer
            Get
                Return m_lSelectedIndex
            End Get
            Set(ByVal value As Integer)
                m_lSelectedIndex = value
            End Set
        End Property

        Private m_lSelected As ClsTabPanel
        ''' <summary>
        ''' 选中的卡片
        ''' </summary>
        Public ReadOnly Property Selected() As ClsTabPanel
            Get
                ' An index outside the list, such as a negative one or one past the end, gives
                ' Nothing instead of an exception.
                If m_lSelectedIndex >= 0 And m_lSelectedIndex <= m_lstTabs.Count - 1 Then
                    Return m_lstTabs(m_lSelectedIndex)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' 添加卡片(URL)
        ''' </summary>
        Public Function AddTabURL(ByVal strTabCaption As String, ByVal strURL As String) As Integer
            ' Adds a Url-type panel. The iframe that shows the page is only built in Render.
            m_lstTabs.Add(New ClsTabPanel(ClsTabPanel.ETabType.Url, strTabCaption, strURL))
        End Function

        ''' <summary>
        ''' 添加卡片(DIV)
        ''' </summary>
        Public Function AddTabDIV(ByVal strTabCaption As String, ByVal strDIV As String) As Integer
            ' The second argument is the id of an existing page element. Render moves that element
            ' into the tab after the tab is created.
            m_lstTabs.Add(New ClsTabPanel(ClsTabPanel.ETabType.DivID, strTabCaption, strDIV))
        End Function

        ''' <summary>
        ''' The div is written before InitTabList runs, and all tabs are added afterwards by script,
        ''' so rendered tabs depend on the client running that script.
        ''' </summary>
        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
            writer.Write("<div id='" & Me.ClientID & "' class='easyui-tabs' data-options=""tabPosition:'" & m_ePosition.ToString.ToLower() & "'"" style='" & WHStr & "'></div>")
            InitTabList()
            '加载卡片列表
            Dim strJS As String = ""
            Dim strReloadScript As String = ""
            ' Each pass appends one complete tabs('add', {...}) call to strJS, followed by a line
            ' break.
            For i As Integer = 0 To m_lstTabs.Count - 1
                strJS &= "$('#" & Me.ClientID & "').tabs('add',{id:'" & HttpUtility.JavaScriptStringEncode(m_lstTabs(i).ID) & "',fit:true,title:'" & HttpUtility.JavaScriptStringEncode(m_lstTabs(i).Title) & "',closable:" & m_lstTabs(i).Closable.ToString().ToLower() & ","
                Dim strContent As String
                If Not String.IsNullOrEmpty(m_lstTabs(i).Url) Then
                    ' Frame ids follow the pattern ClientID_frm plus the list index, for example
                    ' ctl_frm2 for the third tab. The reload script looks frames up by this id.
                    Dim strFrm As String = MyBase.ClientID & "_frm" & i
                    Dim strSRC As String = ""
                    ' Only the first tab's iframe gets its src in the markup. Later frames start
                    ' with an empty src so their pages do not load until shown.
                    If i = 0 Then
                        strSRC = m_lstTabs(i).Url
                    End If
                    strContent = "<iframe src=""" & HttpUtility.HtmlAttributeEncode(strSRC) & """ id=""" & strFrm & """ width=""100%"" height=""100%"" frameborder=""0"" scrolling=""auto""></iframe>"
                    If i > 0 Then
                        ' For three URL tabs, this adds checks for idx 1 and idx 2. Selecting tab
                        ' 1 sets frm1's src only while it is still empty, so each page loads once.
                        strReloadScript &= "if (idx == " & i & " && $('#" & strFrm & "').attr('src') == '') $('#" & strFrm & "').attr('src', '" & HttpUtility.JavaScriptStringEncode(m_lstTabs(i).Url) & "');"
                    End If
                Else
                    strContent = m_lstTabs(i).Content
                End If

                ' DivID tabs are added without content, because their body is filled by moving an
                ' element in afterwards.
                If m_lstTabs(i).TabType <> ClsTabPanel.ETabType.DivID Then
                    strJS &= "content:'" & HttpUtility.JavaScriptStringEncode(strContent) & "',"
                End If

                ' A width or height of 0 leaves the option out, so the tab plugin uses its own
                ' sizing.
                If m_lstTabs(i).Width <> 0 Then strJS &= "width:" & m_lstTabs(i).Width & ","
                If m_lstTabs(i).Height <> 0 Then strJS &= "height:" & m_lstTabs(i).Height & ","

                ' The closable option and the optional width and height each end with a comma. The
                ' last one is dropped so the object literal closes cleanly.
                If strJS.Substring(strJS.Length - 1) = "," Then strJS = strJS.Substring(0, strJS.Length - 1)
                strJS &= "});" & vbCrLf

                If m_lstTabs(i).TabType = ClsTabPanel.ETabType.DivID Then
                    ' Targets the first div of the last panel, which is the tab just added, so
                    ' this must run right after its add call.
                    strJS &= "$('#" & HttpUtility.JavaScriptStringEncode(strContent) & "').appendTo($('#" & MyBase.ClientID & " .panel:last div:eq(0)'))" & vbCrLf
                End If
            Next

            RunScript(strJS)

            If strReloadScript <> "" Then
                ' Binds the lazy-load handler and shrinks each iframe by 4 pixels. This only runs
                ' when at least one URL tab sits after index 0.
                RunScript("$('#" & Me.ClientID & "').tabs({'onSelect':function(title,idx){" & strReloadScript & "}});$('#" & Me.ClientID & " .panel-body>iframe').each(function(){$(this).height($(this).height() - 4);}); ")
            End If

            ' Selection is applied only after all tabs exist and the select handler is bound, so the
            ' index points at a real tab and its page loads.
            RunScript("$('#" & Me.ClientID & "').tabs({'selected':" & m_lSelectedIndex.ToString & "})")
        End Sub
        ''' <summary>
        ''' 清空卡片
        ''' </summary>
        Public Sub ClearTab()
            m_lstTabs.Clear()
        End Sub

        Private Function ConvertPara(ByVal strPara As String) As String
            Dim strTmp As String
            For j As Integer = 0 To conParaCount - 1
                strTmp = Svc.SB_MyTrim(m_ArrPara(j))
                If strTmp.Length > 0 Then strPara = strPara.Replace("@Para" & (j + 1) & "@", strTmp)
            Next
            Return strPara
        End Function

        ''' <summary>
        ''' Joins all ten trimmed slots with commas and passes the result to Svc.SB_Base64Encode.
        ''' When every slot is empty, the joined text is nine commas.
        ''' </summary>
        Private Function ConvertToArrPara() As String
            Dim strArr As String = ""
            For j As Integer = 0 To conParaCount - 1
                strArr &= Svc.SB_MyTrim(m_ArrPara(j)) & ","
            Next
            If strArr.Length > 0 Then strArr = Strings.Left(strArr, strArr.Length - 1)
            Return Svc.SB_Base64Encode(strArr)
        End Function

        ''' <summary>
        ''' Appends one Url tab for each valid SysFormTab row of this page, in OrderIdx order. The
        ''' tabs go after any tabs already added in code.
        ''' </summary>
        Private Sub InitTabList()
            If m_lFormPageIndex <= 0 Then Exit Sub

            Dim Rs As ADODB.Recordset = Svc.DB_ExecSelectSQL("Select * From SysFormTab Where ValidFlag=1 And FormPageIndex=" & m_lFormPageIndex & " Order By OrderIdx", False)
            If Rs Is Nothing Then Exit Sub
            While Not Rs.EOF
                Dim strTitle As String = Svc.SB_MyTrim(Rs.Fields("TabCaption").Value)
                ' A positive TabCapIdx takes precedence over the literal TabCaption and gets the
                ' title from DB_GetFieldCaption.
                If Svc.SB_MyVal(Rs.Fields("TabCapIdx").Value) > 0 Then strTitle = Svc.DB_GetFieldCaption(CInt(Svc.SB_MyVal(Rs.Fields("TabCapIdx").Value)))

                Dim strPara As String = "FormIndex=" & Svc.SB_MyVal(Rs.Fields("FormListIndex").Value)
                If Svc.SB_MyVal(Rs.Fields("TabHeight").Value) > 0 Then strPara &= "&Height=" & Svc.SB_MyVal(Rs.Fields("TabHeight").Value)
                If Svc.SB_MyVal(Rs.Fields("MatchIndex").Value) > 0 Then strPara &= "&MatchIndex=" & Svc.SB_MyVal(Rs.Fields("MatchIndex").Value)

                ' Placeholders in AttSQL are replaced before encoding, because once the text is
                ' encoded the final ConvertPara pass on the URL can no longer reach them.
                If Svc.SB_MyTrim(Rs.Fields("AttSQL").Value).Length > 0 Then strPara &= "&AttSQL=" & Svc.SB_Base64Encode(ConvertPara(Svc.SB_MyTrim(Rs.Fields("AttSQL").Value)))

                ' TabPara is appended unchanged, so any separator it needs must be part of the
                ' stored text.
                If Svc.SB_MyTrim(Rs.Fields("TabPara").Value).Length > 0 Then strPara &= Svc.SB_MyTrim(Rs.Fields("TabPara").Value)
                strPara &= "&ParaArr=" & ConvertToArrPara()
                Dim strURL As String = Svc.SB_MyTrim(Rs.Fields("TabURL").Value)
                ' strPara always starts with "FormIndex=", so only a trailing "&" on the URL skips
                ' the extra separator. For example, "a.aspx?x=1" becomes "a.aspx?x=1&FormIndex=…",
                ' and "a.aspx" becomes "a.aspx?FormIndex=…".
                If InStr(strURL, "?") > 0 Then
                    If Microsoft.VisualBasic.Right(strURL, 1) <> "&" And Microsoft.VisualBasic.Left(strPara, 1) <> "&" Then
                        strURL &= "&" & strPara
                    Else
                        strURL &= strPara
                    End If
                Else
                    strURL &= "?" & strPara
                End If
                ' A second substitution pass resolves placeholders written in TabURL or TabPara.
                strURL = ConvertPara(strURL)

                AddTabURL(strTitle, strURL)
                Rs.MoveNext()
            End While
            Rs.Close()
        End Sub
    End Class

    ''' <summary>
    ''' Holds one tab's data. Depending on TabType, the constructor puts its third argument in Url
    ''' or in Content.
    ''' </summary>
    Public Class ClsTabPanel

        Private m_strID As String = ""
        ''' <summary>
        ''' 卡片ID
        ''' </summary>
        Public Property ID() As String
            Get
                Return m_strID
            End Get
            Set(ByVal value As String)
                m_strID = value
            End Set
        End Property
        Private m_strTitle As String = ""
        ''' <summary>
        ''' 标题
        ''' </summary>
        Public Property Title() As String
            Get
                Return m_strTitle
            End Get
            Set(ByVal value As String)
                m_strTitle = value
            End Set
        End Property
        Private m_strContent As String = ""
        ''' <summary>
        ''' 内容
        ''' </summary>
        Public Property Content() As String
            Get
                Return m_strContent
            End Get
            Set(ByVal value As String)
                m_strContent = value
            End Set
        End Property
        Private m_bClosable As Boolean = False
        ''' <summary>
        ''' 是否可关闭
        ''' </summary>
        Public Property Closable() As Boolean
            Get
                Return m_bClosable
            End Get
            Set(ByVal value As Boolean)
                m_bClosable = value
            End Set
        End Property
        Private m_strUrl As String = ""
        ''' <summary>
        ''' Url
        ''' </summary>
        Public Property Url() As String
            Get
                Return m_strUrl
            End Get
            Set(ByVal value As String)
                m_strUrl = value
            End Set
        End Property
        Private m_lWidth As Integer
        ''' <summary>
        ''' 宽度
        ''' </summary>
        Public Property Width() As Integer
            Get
                Return m_lWidth
            End Get
            Set(ByVal value As Integer)
                m_lWidth = value
            End Set
        End Property
        Private m_lHeight As Integer
        ''' <summary>
        ''' 高度
        ''' </summary>
        Public Property Height() As Integer
            Get
                Return m_lHeight
            End Get
            Set(ByVal value As Integer)
                m_lHeight = value
            End Set
        End Property

        Enum ETabType
            Url
            Content
            DivID
        End Enum

        Private m_eTabType As ETabType
        Public Property TabType() As ETabType
            Get
                Return m_eTabType
            End Get
            Set(ByVal value As ETabType)
                m_eTabType = value
            End Set
        End Property

        ''' <summary>
        ''' Content and DivID both store the argument in Content. Render later reads it as HTML for
        ''' Content tabs and as an element id for DivID tabs.
        ''' </summary>
        Public Sub New(ByVal eTabType As ETabType, ByVal strTitle As String, ByVal strParam As String)
            m_eTabType = eTabType
            m_strTitle = strTitle
            Select Case eTabType
                Case ETabType.Content
                    m_strContent = strParam
                Case ETabType.Url
                    m_strUrl = strParam
                Case ETabType.DivID
                    m_strContent = strParam
            End Select
        End Sub

    End Class

    ''' <summary>
    ''' Time input built on CtlBaseInput. Its seconds display and read-only state are applied during
    ''' pre-render.
    ''' </summary>
    Public Class CtlTimer
        Inherits CtlBaseInput
        Implements System.Web.UI.IPostBackDataHandler


        ''' <summary>
        ''' 仅选择
        ''' </summary>
        Private m_bSelectOnly As Boolean = False

        Public Sub InitOptions()
            ' Sends the flag as the option text "showSeconds:true" or "showSeconds:false".
            InitControl(EControlType.Time, "showSeconds:" & m_bShowSecond.ToString.ToLower())
        End Sub

        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)
            ' In query mode, fills the condition dropdown of the base control by calling
            ' InitQryCbo with 4.
            If IsQuery Then modCtlCommon.InitQryCbo(4, CtlCondition)        '时间
        End Sub


        ''' <summary>
        ''' 仅选择
        ''' </summary>
        Public Property IsSelectOnly() As Boolean
            Get
                Return m_bSelectOnly
            End Get
            Set(ByVal value As Boolean)
                m_bSelectOnly = value
            End Set
        End Property


        Private m_strValue As String = ""

        Private m_bShowSecond As Boolean = False
        ''' <summary>
        ''' 显示秒
        ''' </summary>
        Public Property ShowSecond() As Boolean
            Get
                Return m_bShowSecond
            End Get
            Set(ByVal value As Boolean)
                m_bShowSecond = value
            End Set
        End Property

        ''' <summary>
        ''' Options are applied at pre-render, so ShowSecond and IsSelectOnly can be changed any
        ''' time before then.
        ''' </summary>
        Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
            MyBase.OnPreRender(e)
            InitOptions()
            If m_bSelectOnly Then
                SetReadOnly()
            End If
        End Sub

        ''' <summary>
        ''' Passes the posted data on to the base input's LoadPostData.
        ''' </summary>
        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements System.Web.UI.IPostBackDataHandler.LoadPostData
            MyBase.LoadPostData(postDataKey, postCollection)

        End Function
    End Class
End Namespace
