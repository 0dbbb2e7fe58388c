' Renders a button as an EasyUI linkbutton anchor, or as a plain hyperlink when IsLink is set,
' writing its own HTML in Render instead of the base Button markup. Its properties only store
' values; GetHtml reads them at render time and calls GetDataOptions to build the data-options
' text, including an optional postback call. It registers for postback data, but LoadPostData
' never reports a change.
Imports System.ComponentModel ' 定义Web控件的命名空间
Imports System.Web.UI ' 定义Web控件的命名空间
Imports System.Web.UI.WebControls ' 定义Web控件的命名空间

Namespace CustomControls
    Public Class CtlButton
        Inherits System.Web.UI.WebControls.Button
        Implements IPostBackDataHandler

        ''' <summary>
        ''' Lowercased into the iconAlign option, for example Right becomes 'right'.
        ''' </summary>
        Public Enum EIConPosition
            Left = 0
            Right = 1
            Top = 2
            Bottom = 3
        End Enum

        ''' <summary>
        ''' Each name except None is lowercased into an "icon-" class, for example Save becomes
        ''' "icon-save". With None, IconCss is used instead.
        ''' </summary>
        Public Enum EButtonIcon
            None

            Copy ' 复制
            Cut ' 剪切
            Print ' 打印
            Add
            Edit
            Remove
            Save
            Ok

            No ' 否
            Cancel ' 取消

            Reload ' 刷新
            Search
            Help ' 帮助
            Undo ' 撤销
            Redo ' 重做
            Back
            Sum
            Tip
            Filter
            Picture
        End Enum

        ''' <summary>
        ''' Lowercased and prefixed with "_" for the anchor's target attribute, for example Blank
        ''' becomes "_blank".
        ''' </summary>
        Public Enum ETarget
            Self = 0
            Blank = 1
            Parent = 2
            Top = 3
        End Enum

        ''' <summary>
        ''' Adds disabled:true to the data-options; the plain hyperlink rendering ignores it.
        ''' </summary>
        Dim m_bLocked As Boolean = False  ' 只读模式
        Dim m_strCaption As String = ""  ' 标题文字
        ''' <summary>
        ''' Used as the click script whenever GetHtml is called with an empty string, which is how
        ''' Render calls it.
        ''' </summary>
        Dim m_strClientEvent As String = ""
        Dim m_eICon As EButtonIcon = EButtonIcon.None   ' 按钮类型
        Dim m_strAccessKey As String = ""
        Dim m_eIConAlign As EIConPosition = EIConPosition.Left
        ''' <summary>
        ''' Only GetDataOptions reads this; it decides whether a postback call is appended to the
        ''' click function.
        ''' </summary>
        Dim m_bAutoPostBack As Boolean = False
        Dim m_bIsLink As Boolean = False
        Dim m_strLink As String = ""
        Dim m_eLinkTarget As ETarget = ETarget.Blank
        Dim m_strIconCss As String = ""
        ''' <summary>
        ''' Adds plain:true so the button gets the flat toolbar look.
        ''' </summary>
        Dim m_bUseByToolbar As Boolean = False

        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            MyBase.OnLoad(e)
        End Sub

        ' 是否锁定,只读
        Public Property Locked() As Boolean
            Get
                Return m_bLocked
            End Get
            Set(ByVal bLocked As Boolean)
                m_bLocked = bLocked
            End Set
        End Property

        ' 标题文字
        Public Property Caption() As String
            Get
                Return m_strCaption
            End Get
            Set(ByVal Value As String)
                m_strCaption = Value
            End Set
        End Property

        Public Property IconCss() As String
            Get
                Return m_strIconCss
            End Get
            Set(ByVal Value As String)
                m_strIconCss = Value
            End Set
        End Property

        ' 标题文字
        Public Overloads Property Text() As String
            Get
                Return m_strCaption
            End Get
            Set(ByVal Value As String)
                m_strCaption = Value
            End Set
        End Property

        ' 按下是否返回到服务器
        Public Overloads Property AutoPostBack() As Boolean
            Get
                Return m_bAutoPostBack
            End Get
            Set(ByVal Value As Boolean)
                m_bAutoPostBack = Value
            End Set
        End Property

        ''' <summary>
        ''' 是否用于工具条
        ''' </summary>
        Public Property UseByToolbar As Boolean
            Get
                Return m_bUseByToolbar
            End Get
            Set(ByVal Value As Boolean)
                m_bUseByToolbar = Value
            End Set
        End Property

        ' 客户点击时,客户端的事件
        Public Property ClientEvent() As String
            Get
                Return m_strClientEvent
            End Get
            Set(ByVal Value As String)
                m_strClientEvent = Value
            End Set
        End Property
        ' 按钮图标
        Public Property Icon() As EButtonIcon
            Get
                Return m_eICon
            End Get
            Set(ByVal Value As EButtonIcon)
                m_eICon = Value
            End Set
        End Property
        ' 标题与图标的相对位置
        Public Property IconAlign() As EIConPosition
            Get
                Return m_eIConAlign
            End Get
            Set(ByVal Value As EIConPosition)
                m_eIConAlign = Value
            End Set
        End Property
        ' 快捷热健
        Public Property AccessKey() As String
            Get
                Return m_strAccessKey
            End Get
            Set(ByVal Value As String)
                m_strAccessKey = Value
            End Set
        End Property
        ' 是否用作链接
        Public Property IsLink() As Boolean
            Get
                Return m_bIsLink
            End Get
            Set(ByVal Value As Boolean)
                m_bIsLink = Value
            End Set
        End Property
        ' 链接地址
        Public Property Link() As String
            Get
                Return m_strLink
            End Get
            Set(ByVal Value As String)
                m_strLink = Value
            End Set
        End Property
        ' 链接的打开目的
        Public Property LinkTarget() As ETarget
            Get
                Return m_eLinkTarget
            End Get
            Set(ByVal Value As ETarget)
                m_eLinkTarget = Value
            End Set
        End Property

        ' 取客户端的代码
        Public Function GetDataOptions(strClientEvent As String) As String
            Dim strRes As String
            Dim strEvent As String
            strRes = "id:'" & Me.ClientID & "',iconAlign:'" & m_eIConAlign.ToString.ToLower() & "'"

            If (m_bUseByToolbar) Then
                strRes = strRes & ",plain:true"
            End If

            If m_bLocked Then strRes = strRes & ",disabled:true"
            If Not m_eICon = EButtonIcon.None Then
                strRes = strRes & ",iconCls:'icon-" & m_eICon.ToString.ToLower() & "'"
            ElseIf (m_strIconCss <> "") Then
                strRes = strRes & ",iconCls:'" & m_strIconCss & "'"
            End If
            strEvent = ""
            ' The postback call runs after the client script inside the same onClick function;
            ' without a Page no postback is added.
            If (m_bAutoPostBack And Not Me.Page Is Nothing) Then
                strEvent = Me.Page.GetPostBackClientEvent(Me, "Clicked") & ";"
            End If
            strRes = strRes & ",onClick:function(){" & strClientEvent & ";" & strEvent & "}"
            Return strRes
        End Function

        ''' <summary>
        ''' Link mode writes only the link, target, onclick and caption, ignoring Locked, icons,
        ''' size and colours. An empty Link is replaced by javascript:void(0) and stored back, so
        ''' the Link property returns that value afterwards.
        ''' </summary>
        Public Function GetHtml(strClientEvent As String)
            Dim strStyle As String

            If strClientEvent = "" Then strClientEvent = m_strClientEvent
            If m_bIsLink Then
                If m_strLink = "" Then m_strLink = "javascript:void(0)"
                Return "<a href='" & m_strLink & "' target='_" & Me.LinkTarget.ToString.ToLower() & "' onclick=" & """" & strClientEvent & """" & ">" & m_strCaption & "</a>"
            Else
                strStyle = "style='"
                ' Width is emitted only when it is set and positive.
                If (Not Me.Width.IsEmpty) And Me.Width.Value > 0 Then
                    strStyle &= "width:" & Me.Width.ToString() & ";"
                End If
                If (Not Me.BackColor.IsEmpty) Then
                    ' Colours are converted to HTML form and marked !important so they take
                    ' precedence over competing CSS rules for the anchor.
                    strStyle &= "background:" + System.Drawing.ColorTranslator.ToHtml(Me.BackColor) + "!important;"
                End If
                If (Not Me.ForeColor.IsEmpty) Then
                    strStyle &= "color:" + System.Drawing.ColorTranslator.ToHtml(Me.ForeColor) + "!important;"
                End If
                strStyle &= "'"
                Return "<a href=""javascript:void(0)"" accesskey='" & m_strAccessKey & "' class='easyui-linkbutton' data-options=""" & GetDataOptions(strClientEvent) & """ " & strStyle & ">" & m_strCaption & "</a>"
            End If
        End Function

        Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
            MyBase.OnPreRender(e)
            ' Registers for postback data on every render; LoadPostData below never reports a
            ' change.
            Page.RegisterRequiresPostBack(Me)
        End Sub

        ''' <summary>
        ''' Writes only GetHtml's output, so base Button properties take effect only as far as
        ''' GetHtml reads them.
        ''' </summary>
        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write(Me.GetHtml(""))
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            Return
        End Sub
    End Class
End Namespace
