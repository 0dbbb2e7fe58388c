' Numeric input web control that renders a caption block, a text box and, in query mode, a
' condition drop-down before the box, exchanging a Double through Value. OnInit builds the child
' controls and sets G_oSvc. On postback, LoadPostData parses the box text into m_dValue and
' m_bKeyIn and reads the chosen operator. OnPreRender writes the formatted value back into the
' box. Render emits the div markup, working out widths, client event attributes and locked
' styling, and uses G_oSvc for caption, tooltip and event-string splitting.
Imports CalvoBex.SysConstant
Imports CalvoBex
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace CustomControls
    Public Class CtlNumber
        Inherits WebControl
        Implements INamingContainer
        Implements IPostBackDataHandler
        ''' <summary>
        ''' Set in OnInit from the page; Render calls methods on it, so it must be set before
        ''' rendering.
        ''' </summary>
        Private G_oSvc As SysServer = Nothing
        Private m_ctlcboCondition As DropDownList
        Private m_ctltxtNum As TextBox

        ''' <summary>
        ''' 0 leaves the caption unstyled, 2 centres it, and any other value right-aligns it.
        ''' </summary>
        Private m_lCapAlign As Integer = 0
        Private m_bQry As Boolean = False
        Private m_bStyle As Boolean = False
        ''' <summary>
        ''' Reset to 0 on every postback and only filled from the drop-down when an item past the
        ''' first is selected.
        ''' </summary>
        Private m_lQryOperator As Integer = 0
        Private m_lCaptionIndex As Integer = -1
        Private m_strCaption As String = ""
        Private m_strTag As String = ""
        Private m_bLocked As Boolean = False
        Private m_strAttEvents As String = ""
        Private m_bChkChange As Boolean = False
        Private m_bEditGrid As Boolean = False
        Private m_strColorCtrl As String = ""
        Private m_strGridMove As String = ""

        Private m_dValue As Double = 0
        ''' <summary>
        ''' A negative value means free formatting, 0 means whole numbers, and a positive value
        ''' means that many fixed decimals when shown.
        ''' </summary>
        Private m_lPoint As Integer = -1
        ''' <summary>
        ''' True only when the posted text was non-empty and parsed as a number.
        ''' </summary>
        Private m_bKeyIn As Boolean = False

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)
            G_GetPageSvc(Page, G_oSvc)
            ' IsQuery has to be set before OnInit runs, because the drop-down is created only here
            ' and LoadPostData and Render use it whenever m_bQry is True.
            If m_bQry = True Then
                m_ctlcboCondition = New DropDownList
                m_ctlcboCondition.ID = "ctlcboCondition"
                m_ctlcboCondition.TabIndex = -1
                InitQryCbo(G_oSvc, 3, m_ctlcboCondition)
                Controls.Add(m_ctlcboCondition)
            End If

            m_ctltxtNum = New TextBox
            m_ctltxtNum.ID = "ctlMain"
            Me.Controls.Add(m_ctltxtNum)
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

        Public Property AttEvents As String
            Get
                Return m_strAttEvents
            End Get
            Set(ByVal value As String)
                m_strAttEvents = value
            End Set
        End Property

        Public Property Caption As String
            Get
                Return m_strCaption
            End Get
            Set(ByVal value As String)
                m_strCaption = value
            End Set
        End Property

        Public Property Tag As String
            Get
                Return m_strTag
            End Get
            Set(ByVal value As String)
                m_strTag = value
            End Set
        End Property

        Public Property CaptionIndex As Integer
            Get
                Return m_lCaptionIndex
            End Get
            Set(ByVal value As Integer)
                If m_lCaptionIndex <> value Then
                    m_lCaptionIndex = value
                End If
            End Set
        End Property

        Public Property Locked As Boolean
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

        Public Property IsStyle As Boolean
            Get
                Return m_bStyle
            End Get
            Set(ByVal value As Boolean)
                m_bStyle = value
            End Set
        End Property


        Public Property Value() As Double
            Get
                Return m_dValue
            End Get
            Set(ByVal value As Double)
                m_dValue = value
            End Set
        End Property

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

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            ' Registering each render makes ASP.NET call LoadPostData on the next postback even if
            ' no form field matches this control's ID.
            Page.RegisterRequiresPostBack(Me)
            If m_strColorCtrl.Length > 0 Then
                ' Applied here and again in Render, so the colour also shows if the box is
                ' rendered outside Render.
                m_ctltxtNum.BackColor = Drawing.Color.FromName(m_strColorCtrl)
            End If
            ' Overwrites whatever the box held with the formatted m_dValue, so the user sees the
            ' rounded or truncated form after each round trip.
            m_ctltxtNum.Text = ShowNumToCtl()
        End Sub

        Private Sub ConvertToNum(ByVal strValue As String)
            Try
                ' The empty test reads the text box directly, not strValue; the only caller passes
                ' the same text.
                If Len(m_ctltxtNum.Text) > 0 Then
                    m_dValue = Convert.ToDouble(strValue)
                    m_bKeyIn = True
                Else
                    m_dValue = 0
                    m_bKeyIn = False
                End If
            Catch
                m_dValue = 0
                m_bKeyIn = False
            Finally

            End Try
        End Sub

        Private Function ShowNumToCtl() As String
            Dim i As Integer
            Dim strZeros As String = ""
            Dim strDisplay As String = ""
            Select Case m_lPoint
                Case Is < 0
                    ' An empty format string gives the general numeric form with no fixed
                    ' decimals.
                    strDisplay = Format(m_dValue, "")
                Case 0
                    ' Int rounds toward negative infinity and the result is stored back into
                    ' m_dValue, so rendering changes Value: 2.7 becomes 2 and -2.5 becomes -3.
                    m_dValue = Int(m_dValue)
                    strDisplay = Convert.ToString(m_dValue)
                Case Is > 0
                    If m_dValue <> 0 Then
                        For i = 1 To m_lPoint
                            strZeros = strZeros + "0"
                        Next i
                        ' With PointLength 2 the pattern is "0.00", so 3.14159 shows as "3.14" and
                        ' 5 as "5.00".
                        strDisplay = Format((m_dValue), "0." & strZeros)
                    Else
                        ' Zero is shown as a bare "0" rather than padded with decimals.
                        strDisplay = "0"
                    End If

            End Select

            ' In query mode a zero value shows as blank, so an untouched filter field stays empty
            ' instead of showing 0.
            If m_bQry = True And m_dValue = 0 Then
                strDisplay = ""
            End If

            Return strDisplay
        End Function

        ''' <summary>
        ''' No Return statement is reached, so the function returns False and ASP.NET does not call
        ''' RaisePostDataChangedEvent for this control.
        ''' </summary>
        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements System.Web.UI.IPostBackDataHandler.LoadPostData
            ConvertToNum(m_ctltxtNum.Text)
            m_lQryOperator = 0
            If m_bQry = True Then
                If m_ctlcboCondition.SelectedIndex > 0 Then
                    ' The selected item's Value must be an integer string, or Convert.ToInt32
                    ' throws.
                    m_lQryOperator = Convert.ToInt32(m_ctlcboCondition.Items(m_ctlcboCondition.SelectedIndex).Value)
                End If
            End If
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent

        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Dim bPassChecked As Boolean
            Dim strFullCtlStyle As String = ""
            Dim strCaptionAlign As String
            Dim strInputFrameStyle As String

            ' The caption field itself is overwritten with the result, so a later Render passes
            ' the already-processed caption back into SubMakeCaption.
            m_strCaption = SubMakeCaption(G_oSvc, m_strCaption, m_lCaptionIndex)

            If m_bQry = False Then
                strFullCtlStyle = "style='width: " + CStr(Width.Value) + "px'"
            End If
            If m_bQry = False Then
                writer.Write("<div id='" + ID + "' class='MyCtlCBaseInput' " & strFullCtlStyle & ">")
            Else
                writer.Write("<div id='" + ID + "' class='MyCtlCBaseQry'>")
            End If

            'Make Caption
            strCaptionAlign = ""
            If m_lCapAlign <> 0 Then
                ' Matches the CapAlign rule: 2 centres the caption and any other nonzero value
                ' right-aligns it.
                If m_lCapAlign = 2 Then
                    strCaptionAlign = " style='text-align:center'"
                Else
                    strCaptionAlign = " style='text-align:right'"
                End If
            End If

            ' Grid-cell editors skip the caption block entirely and use nearly the full width for
            ' the box.
            If m_bEditGrid = False Then
                Dim strCapDesc As String
                ' A non-empty description wraps the caption in an anchor whose title shows it as a
                ' tooltip.
                strCapDesc = G_oSvc.DB_GetFieldCapDesc(m_lCaptionIndex)
                writer.Write("<div class='MyCtlCCapFrame' " + strCaptionAlign + ">")
                If strCapDesc.Length > 0 Then writer.Write("<a title=""" + strCapDesc + """>")
                ' The caption turns red when G_GetPageInputChk returns True for this control's ID.
                If G_GetPageInputChk(Page, ID) = True Then
                    writer.Write("<span class='MyCtlCCapText' style='color:red'>" & m_strCaption & "</span>")
                Else
                    writer.Write("<span class='MyCtlCCapText'>" & m_strCaption & "</span>")
                End If
                If strCapDesc.Length > 0 Then writer.Write("</a>")
                writer.Write("</div>")
            End If

            'Make Input
            strInputFrameStyle = ""
            If m_bEditGrid = True Then
                ' For a Width of 200 px, a grid editor frame gets 198 px, while a normal input
                ' frame gets 126 px (200 - 74). A query control gets no width style.
                strInputFrameStyle = " style='width:" + CStr(Width.Value - 2) + "px;'"
            Else
                If m_bQry = False Then
                    strInputFrameStyle = " style='width:" + CStr(Width.Value - 74) + "px;'"
                End If
            End If
            writer.Write("<div class='MyCtlCInputFrame'" + strInputFrameStyle + ">")
            If m_bQry = True Then
                writer.Write("<span class='MyCtlCQryFrame'>")
                ' The combo selection is restored from m_lQryOperator before it is drawn, so a
                ' posted operator survives the round trip.
                SetCboValue(m_ctlcboCondition, m_lQryOperator)
                m_ctlcboCondition.CssClass = "MyCtlCQry"
                m_ctlcboCondition.RenderControl(writer)
                writer.Write("</span>")
            End If
            writer.Write("<span class='MyCtlCTextFrame'" + strInputFrameStyle + ">")
            If m_bEditGrid = True Then
                m_ctltxtNum.Width = CInt(Width.Value - 2)
            Else
                If m_bQry = False Then
                    m_ctltxtNum.Width = CInt(Width.Value - 74)
                End If
            End If

            If m_strColorCtrl.Length > 0 Then
                m_ctltxtNum.BackColor = Drawing.Color.FromName(m_strColorCtrl)
            End If

            bPassChecked = False

            ' AttEvents is a semicolon-separated list of "event|handler" pairs, for example
            ' "onchange|A();onkeyup|B()". Locked controls get none of them.
            If m_bLocked = False And Len(m_strAttEvents) > 0 Then
                Dim i As Integer
                Dim iCount As Integer
                Dim strEvents As String
                iCount = G_oSvc.SB_SeperateGetCount(m_strAttEvents, ";")
                For i = 1 To iCount
                    strEvents = G_oSvc.SB_SeperateGetItem(m_strAttEvents, i, ";")
                    ' In grid mode an onkeyup pair gets EditGridMove appended, so "onkeyup|B()"
                    ' becomes "B();" + EditGridMove + ";". The flag then stops the bare grid-move
                    ' handler from being added again below.
                    If m_bEditGrid = True And G_oSvc.SB_SeperateGetItem(strEvents, 1, "|") = "onkeyup" Then
                        m_ctltxtNum.Attributes.Add(G_oSvc.SB_SeperateGetItem(strEvents, 1, "|"), G_oSvc.SB_SeperateGetItem(strEvents, 2, "|") + ";" + m_strGridMove + ";")
                        bPassChecked = True
                    Else
                        m_ctltxtNum.Attributes.Add(G_oSvc.SB_SeperateGetItem(strEvents, 1, "|"), G_oSvc.SB_SeperateGetItem(strEvents, 2, "|"))
                    End If
                Next
            End If

            m_ctltxtNum.CssClass = "MyCtlCInputNum"

            ' The locked grey background is set after ColorCtrl, so it replaces any custom colour.
            If m_bLocked = True Then
                m_ctltxtNum.Attributes("Readonly") = "readonly"
                m_ctltxtNum.BackColor = Drawing.Color.FromName("#F3F3F3")
            Else
                ' Only editable boxes get the client-side focus and key-check handlers.
                m_ctltxtNum.Attributes.Add("onfocus", "OnNumFocus(this,3)")
                m_ctltxtNum.Attributes.Add("onkeydown", "CheckNumber(event)")
            End If

            ' A grid editor always needs EditGridMove on key-up, either merged into a supplied
            ' onkeyup handler above or attached on its own here.
            If m_bEditGrid = True And bPassChecked = False Then
                m_ctltxtNum.Attributes.Add("onkeyup", m_strGridMove)
            End If

            m_ctltxtNum.RenderControl(writer)
            writer.Write("</span>")
            writer.Write("</div>")

            writer.Write("</div>")
        End Sub

    End Class
End Namespace
