' Turns the base text input into a date or date-time picker whose value is kept as a Date, with
' 1900-01-01 meaning no date. On postback, LoadPostData parses the posted text into that Date.
' OnPreRender then picks the picker kind from IsTime, applies IsSelectOnly, and writes the Date
' back as formatted text. IsTime and IsSelectOnly only take effect if they are set before
' prerender.
Imports CalvoBex
Imports ADODB
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Collections.Specialized

Namespace CustomControls
Public Class CtlDate
    Inherits CtlBaseInput
    Implements IPostBackDataHandler
    Private m_bSelectOnly As Boolean = False '' 是否只可以选择不可修改
    Private m_bTime As Boolean = False
    ''' <summary>
    ''' The 1900-01-01 default is the empty value. OnPreRender writes a blank box for any date up to
    ''' 1901-01-02.
    ''' </summary>
    Private m_dtValue As Date = Convert.ToDateTime("1900-01-01")

    ''' <summary>
    ''' The picker kind comes from IsTime. Date-time mode passes an option that turns off the
    ''' seconds spinner.
    ''' </summary>
    Public Sub InitOptions()

        If m_bTime Then
            InitControl(CtlBaseInput.EControlType.DateTime, "showSeconds:false")
        Else
            InitControl(CtlBaseInput.EControlType.Date, "")
        End If

    End Sub

    Protected Overrides Sub OnInit(e As EventArgs)
        MyBase.OnInit(e)
        If IsQuery Then
            modCtlCommon.InitQryCbo(4, CtlCondition)
        End If
        AddHeight()
       
    End Sub

    ''' <summary>
    ''' 是否只可以选择不可修改
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsSelectOnly() As Boolean
        Get
            IsSelectOnly = m_bSelectOnly
        End Get
        Set(ByVal Value As Boolean)
            m_bSelectOnly = Value
        End Set
    End Property
    ''' <summary>
    ''' 是否显示时分秒
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsTime() As Boolean
        Get
            IsTime = m_bTime
        End Get
        Set(ByVal Value As Boolean)
            m_bTime = Value
        End Set
    End Property
    ''' <summary>
    ''' 输入值
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Value() As Date
        Get
            Value = m_dtValue
        End Get
        Set(ByVal Value As Date)
            m_dtValue = Value
        End Set
    End Property

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        InitOptions()
        If m_bSelectOnly = True Then
            SetReadOnly()
        End If
        ' For example, 1900-01-01 gives a negative difference and 1901-01-02 gives 1, so both
        ' render blank. 1901-01-03 gives 2 and is shown, as "1901-01-03" or with " HH:mm:ss" added
        ' when IsTime is set.
        If DateDiff(DateInterval.Day, CDate("1901-01-01"), m_dtValue) > 1 Then
            SetTextValue(Format(m_dtValue, If(m_bTime, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd")))
        Else
            SetTextValue("")
        End If

    End Sub

    ''' <summary>
    ''' The base call reads the posted text into MyBase.Value first. If the post is empty, m_dtValue
    ''' is left unchanged.
    ''' </summary>
    Public Overloads Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        MyBase.LoadPostData(postDataKey, postCollection)

        If MyBase.Value <> "" Then
            ' If parsing fails, the value falls back to the 1900-01-01 "no date" value, so the box renders
            ' blank.
            If Not DateTime.TryParse(MyBase.Value, m_dtValue) Then m_dtValue = Convert.ToDateTime("1900-01-01")

        End If
    End Function
End Class
End Namespace
