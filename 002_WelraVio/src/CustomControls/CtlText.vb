' Provides a captioned text input, optionally preceded by a query-operator dropdown, that writes
' its own wrapper HTML. OnInit creates the child controls, and OnPreRender copies value, max
' length and height into the TextBox and registers for postback. On postback, LoadPostData reads
' the typed text and selected operator back into fields. Render then writes the caption frame and
' input frame, sizing them from Width and applying lock state, attached events and grid-navigation
' script. The Value getter strips configured characters and can redirect when a check on the value
' fails.
Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Collections.Specialized
Imports CalvoBex
Imports System.Drawing

Namespace CustomControls
Public Class CtlText
    Inherits System.Web.UI.WebControls.WebControl
    Implements INamingContainer
    Implements IPostBackDataHandler

    ''' <summary>
    ''' Resolved in OnInit; Value and Render call it, so using them before OnInit hits a null
    ''' reference.
    ''' </summary>
    Private G_oSvc As SysServer = Nothing

    Private m_ctlcboCondition As DropDownList
    Private m_ctltxtText As TextBox


    ''' <summary>
    ''' 2 centres the caption, any other nonzero value right-aligns it, and 0 writes no alignment
    ''' style.
    ''' </summary>
    Dim m_lCapAlign As Integer = 0
    Dim m_bQry As Boolean = False
    Dim m_bStyle As Boolean = False
    ''' <summary>
    ''' Operator code from the dropdown; it is 0 when query mode is off or the first item is
    ''' selected.
    ''' </summary>
    Dim m_lQryOperator As Integer = 0

    Dim m_lCaptionIndex As Integer = -1
    Dim m_strCaption As String = ""
    Dim m_strTag As String = ""
    Dim m_bLocked As Boolean = False
    ''' <summary>
    ''' Format is "event|script;event|script", e.g. "onchange|Foo();onblur|Bar()".
    ''' </summary>
    Dim m_strAttEvents As String = ""
    Dim m_bChkChange As Boolean = False
    Dim m_bEditGrid As Boolean = False
    Dim m_strGridMove As String = ""
    Dim m_strColorCtrl As String = ""
    Dim m_bKeyDownEvent As Boolean = True

    Private m_lMaxLength As Integer = 0
    Private m_bMultiLine As Boolean = False
    Private m_strValue As String = ""
    Private m_bAutoHei As Boolean = False

    ''' <summary>
    ''' IsQuery must already be true here, because LoadPostData and Render use the dropdown whenever
    ''' IsQuery is true and it is only created at this point.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
        G_GetPageSvc(Me.Page, G_oSvc)

        If m_bQry Then
            m_ctlcboCondition = New DropDownList
            m_ctlcboCondition.ID = "ctlcboCondition"
            ' A tab index of -1 keeps keyboard tabbing out of the dropdown.
            m_ctlcboCondition.TabIndex = -1

            Call modCtlCommon.InitQryCbo(G_oSvc, 2, m_ctlcboCondition)

            Controls.Add(m_ctlcboCondition)
        End If

        m_ctltxtText = New TextBox
        m_ctltxtText.ID = "ctlMain"

        Controls.Add(m_ctltxtText)

    End Sub

    Public Property CapAlign() As Integer
        Get
            Return m_lCapAlign
        End Get
        Set(ByVal value As Integer)
            If m_lCapAlign <> value Then
                m_lCapAlign = value
            End If
        End Set
    End Property

    Public Property AttEvents() As String
        Get
            Return m_strAttEvents
        End Get
        Set(ByVal value As String)
            m_strAttEvents = value
        End Set
    End Property

    Public Property Caption() As String
        Get
            Return m_strCaption
        End Get
        Set(ByVal value As String)
            m_strCaption = value
        End Set
    End Property

    Public Property Tag() As String
        Get
            Return m_strTag
        End Get
        Set(ByVal value As String)
            m_strTag = value
        End Set
    End Property

    Public Property CaptionIndex() As Integer
        Get
            Return m_lCaptionIndex
        End Get
        Set(ByVal value As Integer)
            If m_lCaptionIndex <> value Then
                m_lCaptionIndex = value
            End If
        End Set
    End Property

    Public Property Locked() As Boolean
        Get
            Return m_bLocked
        End Get
        Set(ByVal value As Boolean)
            m_bLocked = value
        End Set
    End Property

    Public Property IsQuery() As Boolean
        Get
            Return m_bQry
        End Get
        Set(ByVal value As Boolean)
            m_bQry = value
        End Set
    End Property

    Public Property IsChkChange() As Boolean
        Get
            Return m_bChkChange
        End Get
        Set(ByVal value As Boolean)
            m_bChkChange = value
        End Set
    End Property

    Public Property IsKeyEvent() As Boolean
        Get
            Return m_bKeyDownEvent
        End Get
        Set(ByVal value As Boolean)
            m_bKeyDownEvent = value
        End Set
    End Property

    Public Property IsEditGrid() As Boolean
        Get
            Return m_bEditGrid
        End Get
        Set(ByVal value As Boolean)
            m_bEditGrid = value
        End Set
    End Property

    Public Property EditGridMove() As String
        Get
            Return m_strGridMove
        End Get
        Set(ByVal value As String)
            m_strGridMove = value
        End Set
    End Property

    Public Property QryOperator() As Integer
        Get
            Return m_lQryOperator
        End Get
        Set(ByVal value As Integer)
            m_lQryOperator = value
        End Set
    End Property

    Public Property ColorCtrl() As String
        Get
            Return m_strColorCtrl
        End Get
        Set(ByVal value As String)
            m_strColorCtrl = value
        End Set
    End Property

    ''' <summary>
    ''' When a system setting is positive and Safe_ChkParaSQL rejects the value, Response.Redirect
    ''' ends the request; otherwise the value is returned with the configured characters removed.
    ''' </summary>
    Public Property Value() As String
        Get
            If (G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10300)) > 0) Then
                If G_oSvc.Safe_ChkParaSQL(m_strValue) = False Then
                    Me.Page.Response.Redirect("../sysform/SysShowMsg.aspx?MSGID=6000337")
                End If
            End If
            Return SubPrcASCII(m_strValue)
        End Get
        Set(ByVal value As String)
            m_strValue = value
        End Set
    End Property

    Public Property MaxLength() As Integer
        Get
            Return m_lMaxLength
        End Get
        Set(ByVal value As Integer)
            m_lMaxLength = value
        End Set
    End Property

    Public Property MultiLine() As Boolean
        Get
            Return m_bMultiLine
        End Get
        Set(ByVal value As Boolean)
            m_bMultiLine = value
        End Set
    End Property

    Public Property IsAutoHei() As Boolean
        Get
            Return m_bAutoHei
        End Get
        Set(ByVal value As Boolean)
            m_bAutoHei = value
        End Set
    End Property

    Public Property IsStyle() As Boolean
        Get
            Return m_bStyle
        End Get
        Set(ByVal value As Boolean)
            m_bStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Registration makes LoadPostData run on each postback, since the posted field belongs to the
    ''' child TextBox and not to this control's UniqueID.
    ''' </summary>
    Protected Overrides Sub OnPreRender(e As EventArgs)
MyBase.OnPreRender(e)

        ' Enable post back
        Me.Page.RegisterRequiresPostBack(Me)

        m_ctltxtText.MaxLength = m_lMaxLength
        ' The text is refreshed from m_strValue on every render, so a Value set in code after
        ' postback takes precedence.
        m_ctltxtText.Text = m_strValue

        If Me.Height.Value > 0 Then
            m_ctltxtText.Height = Unit.Pixel(Me.Height.Value)
        End If

    End Sub

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent

    End Sub

    ''' <summary>
    ''' Reads the child TextBox's Text rather than postCollection.
    ''' </summary>
    Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim bChanged As Boolean

        m_strValue = m_ctltxtText.Text

        m_lQryOperator = 0
        If m_bQry Then
            ' Item 0 counts as no operator; a non-numeric item Value makes Convert.ToInt32 throw
            ' FormatException.
            If m_ctlcboCondition.SelectedIndex > 0 Then
                m_lQryOperator = Convert.ToInt32(m_ctlcboCondition.Items(m_ctlcboCondition.SelectedIndex).Value)
            End If
        End If

        Return bChanged
    End Function

    ''' <summary>
    ''' Character codes come from one of two comma-separated system values, chosen by MultiLine, and
    ''' each Chr(code) is removed; for example, a list of "9,34" strips tabs and double quotes.
    ''' </summary>
    Private Function SubPrcASCII(ByVal strValue As String) As String
        Dim strASCIIList As String, iIdx As Integer
        Dim lASCIIVal As Integer

        If m_bMultiLine = False Then
            strASCIIList = G_oSvc.DB_GetSystemValue(10080)
        Else
            strASCIIList = G_oSvc.DB_GetSystemValue(10082)
        End If
        If strASCIIList.Length > 0 Then
            For iIdx = 1 To G_oSvc.SB_SeperateGetCount(strASCIIList, ",")
                lASCIIVal = G_oSvc.SB_MyVal(G_oSvc.SB_SeperateGetItem(strASCIIList, iIdx, ","))
                strValue = strValue.Replace(Chr(lASCIIVal), "")
            Next
        End If
        Return strValue
    End Function

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        Dim strCSSStyle As String, strDivStyle As String, strCapDesc As String
        Dim strAttEvent() As String, iAttIdx As Integer
        Dim strCall As String
        Dim blErr As Boolean
        Dim strStyle As String
        Dim iCtlIdx As Integer

        ' The resolved caption is written back to m_strCaption, so later renders start from it.
        m_strCaption = modCtlCommon.SubMakeCaption(G_oSvc, m_strCaption, m_lCaptionIndex)

        strCSSStyle = ""
        If Not m_bQry Then
            ' In query mode the outer div gets no width and the input is not resized.
            strCSSStyle = "style='width: " & Width.Value & "px'"
        End If

        If Not m_bQry Then
            writer.Write("<div id='" & Me.ID & "' class='MyCtlCBaseInput' " & strCSSStyle & ">")
        Else
            writer.Write("<div id='" & Me.ID & "' class='MyCtlCBaseQry'>")
        End If

        strStyle = ""
        If m_lCapAlign <> 0 Then
            If m_lCapAlign = 2 Then
                strStyle = "style='text-align:center'"
            Else
                strStyle = "style='text-align:right'"
            End If
        End If
        ' Edit-grid mode omits the caption block entirely.
        If Not m_bEditGrid Then
            strCapDesc = G_oSvc.DB_GetFieldCapDesc(m_lCaptionIndex)
            writer.Write("<div class='MyCtlCCapFrame' " + strStyle + ">")
            If strCapDesc.Length > 0 Then
                writer.Write("<a title=""" & strCapDesc & """>")
            End If
            ' The caption turns red when the page's input check flags this control's ID.
            If G_GetPageInputChk(Me.Page, Me.ID) Then
                writer.Write("<span class='MyCtlCCapText' style='color:red'>" & m_strCaption & "</span>")
            Else
                writer.Write("<span class='MyCtlCCapText'>" & m_strCaption & "</span>")
            End If
            If strCapDesc.Length > 0 Then
                writer.Write("</a>")
            End If
            writer.Write("</div>")
        End If

        strDivStyle = ""
        If m_bEditGrid Then
            ' Grid mode leaves 2px; normal mode reserves 74px beside the input, so a Width of 300
            ' gives a 226px input.
            strDivStyle = " style='width:" & (Width.Value - 2) & "px;'"
        Else
            If Not m_bQry Then
                strDivStyle = " style='width:" & (Width.Value - 74) & "px;'"
            End If
        End If
        writer.Write("<div class='MyCtlCInputFrame'" + strDivStyle + ">")

        If m_bQry Then
            writer.Write("<span class='MyCtlCQryFrame'>")

            ' Restores the operator selected on the previous post.
            modCtlCommon.SetCboValue(m_ctlcboCondition, m_lQryOperator)

            m_ctlcboCondition.CssClass = "MyCtlCQry"
            m_ctlcboCondition.RenderControl(writer)

            writer.Write("</span>")
        End If

        If m_bEditGrid Then
            m_ctltxtText.Width = Width.Value - 2
        Else
            If Not m_bQry Then
                m_ctltxtText.Width = Width.Value - 74
            End If
        End If

        writer.Write("<span class='MyCtlCTextFrame'" & strDivStyle & ">")

        If m_strColorCtrl.Length > 0 Then
            m_ctltxtText.BackColor = Color.FromName(m_strColorCtrl)
        End If

        blErr = False
        ' Events are attached only while unlocked. In grid mode the grid-move script is appended
        ' to an onkeyup handler, e.g. "Calc()" becomes "Calc();MoveNext(event);", and blErr then
        ' stops a second onkeyup from being added below.
        If (Not m_bLocked) And Len(m_strAttEvents) > 0 Then
            For iCtlIdx = 1 To G_oSvc.SB_SeperateGetCount(m_strAttEvents, ";")
                strStyle = G_oSvc.SB_SeperateGetItem(m_strAttEvents, iCtlIdx, ";")

                If (Not (m_bEditGrid And G_oSvc.SB_SeperateGetItem(strStyle, 1, "|") = "onkeyup")) Then
                    m_ctltxtText.Attributes.Add(G_oSvc.SB_SeperateGetItem(strStyle, 1, "|"), G_oSvc.SB_SeperateGetItem(strStyle, 2, "|"))
                Else
                    m_ctltxtText.Attributes.Add(G_oSvc.SB_SeperateGetItem(strStyle, 1, "|"), G_oSvc.SB_SeperateGetItem(strStyle, 2, "|") & ";" & m_strGridMove & ";")
                    blErr = True
                End If
            Next
        End If

        If m_bMultiLine Then
            m_ctltxtText.CssClass = "MyCtlCInputArea"
            m_ctltxtText.TextMode = TextBoxMode.MultiLine
        Else
            m_ctltxtText.CssClass = "MyCtlCInputText"
        End If

        ' A locked input becomes readonly and grey; only an editable input gets the OnNumFocus
        ' handler.
        If m_bLocked Then
            m_ctltxtText.Attributes("Readonly") = "readonly"
            m_ctltxtText.BackColor = Color.FromName("#F3F3F3")
        Else
            m_ctltxtText.Attributes.Add("onfocus", "OnNumFocus(this,2)")
        End If

        ' Single-line grid cells without their own onkeyup get the grid-move script as their
        ' onkeyup.
        If (m_bEditGrid) And Not m_bMultiLine And Not blErr Then
            m_ctltxtText.Attributes.Add("onkeyup", m_strGridMove)
        End If

        m_ctltxtText.RenderControl(writer)

        writer.Write("</span>")
        writer.Write("</div>")
        writer.Write("</div>")
    End Sub

End Class
End Namespace
