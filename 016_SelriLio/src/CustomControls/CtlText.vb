' Text input built on CtlBaseInput that shows either a single-line box or a text area. Its
' settings are stored in fields and only applied to the inner CtlTextBox during OnPreRender,
' through InitOptions and the steps after it. Because of that, properties may be changed any time
' before pre-render.
Imports System.Web.UI.WebControls

Namespace CustomControls
    Public Class CtlText
        Inherits CtlBaseInput

        ''' <summary>
        ''' 最大长度
        ''' </summary>
        Private m_lMaxLength As Integer = 0
        ''' <summary>
        ''' 自动高度
        ''' </summary>
        Private m_bAutoHei As Boolean = False

        Public Sub InitOptions()
            If m_bMultiLine Then
                ' Multi-line takes precedence: TextMode is ignored, and OnPreRender later forces
                ' MultiLine mode on the inner box.
                InitControl(EControlType.TextArea, "")
            Else
                If CtlTextBox IsNot Nothing Then CtlTextBox.TextMode = m_eTextMode
                InitControl(EControlType.Text, "")
            End If
        End Sub

        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)
            ' In query mode, fills the condition dropdown by calling InitQryCbo with 2.
            If IsQuery Then modCtlCommon.InitQryCbo(2, CtlCondition)
        End Sub

        ''' <summary>
        ''' 最大长度
        ''' </summary>
        Public Property MaxLength() As Integer
            Get
                Return m_lMaxLength
            End Get
            Set(ByVal value As Integer)
                m_lMaxLength = value
            End Set
        End Property
        Private m_eTextMode As TextBoxMode = TextBoxMode.SingleLine

        ''' <summary>
        ''' 文本模式
        ''' </summary>
        Public Property TextMode() As TextBoxMode
            Get
                Return m_eTextMode
            End Get
            Set(ByVal value As TextBoxMode)
                m_eTextMode = value
            End Set
        End Property
        ''' <summary>
        ''' 多行
        ''' </summary>
        Private m_bMultiLine As Boolean = False
        Public Property MultiLine() As Boolean
            Get
                Return m_bMultiLine
            End Get
            Set(ByVal value As Boolean)
                m_bMultiLine = value
            End Set
        End Property

        ''' <summary>
        ''' 自动高度
        ''' </summary>
        Public Property IsAutoHei() As Boolean
            Get
                Return m_bAutoHei
            End Get
            Set(ByVal value As Boolean)
                m_bAutoHei = value
            End Set
        End Property

        Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
            MyBase.OnPreRender(e)
            InitOptions()

            Dim strScript As String = ""
            If m_bAutoHei Then
                ' Sets the height to the element's scrollHeight once on the client, so it fits the
                ' text present when the page loads.
                strScript &= GetJQObj() & ".css({'height':" & GetJQObj() & ".attr('scrollHeight')})" & vbCrLf
            End If
            If m_bMultiLine Then
                CtlTextBox.TextMode = TextBoxMode.MultiLine
                ' Keeps line breaks and spacing as entered and scrolls instead of wrapping.
                CtlTextBox.Style("white-space") = "pre"
                CtlTextBox.Style("overflow") = "auto"
            End If
            If strScript <> "" Then
                RunScript(strScript)
            End If
            ' Applied on every pre-render. The default of 0 means a standard ASP.NET TextBox does
            ' not limit length.
            CtlTextBox.MaxLength = m_lMaxLength
        End Sub

    End Class
End Namespace
