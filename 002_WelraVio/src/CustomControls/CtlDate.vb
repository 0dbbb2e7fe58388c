' Renders a captioned date or date-and-time text box with a calendar icon, and an optional
' query-operator drop-down, as one ASP.NET web control that writes its own markup around two
' children. OnInit takes the shared SysServer from the page and creates the children. On postback
' LoadPostData parses the box's text into Value through ConvertToDate and reads the chosen
' operator. OnPreRender writes Value back into the box through ShowDateToCtl, and Render writes
' the caption, the width and read-only styles, the client event attributes and the icon's calendar
' call. A fixed early sentinel date stands for an empty value in both directions.
Imports System.Web.UI.WebControls
Imports System.Web.UI


Namespace CustomControls
Public Class CtlDate
    Inherits WebControl
    Implements IPostBackDataHandler
    Implements INamingContainer

    ''' <summary>
    ''' Service set from the page in OnInit; rendering, caption building and error logging all use
    ''' it.
    ''' </summary>
    Private G_oSvc As CalvoBex.SysServer = Nothing

    ''' <summary>
    ''' Created only if IsQuery is true during OnInit, and used afterwards only under that flag.
    ''' </summary>
    Private m_ctlcboCondition As DropDownList
    Private m_ctltxtDate As TextBox
    Private m_bSelectOnly As Boolean = False    '不可用输入
    ''' <summary>
    ''' 0 leaves the caption unstyled, 2 centres it, and any other value right-aligns it.
    ''' </summary>
    Private m_lCapAlign As Integer = 0
    Private m_bQry As Boolean = False
    Private m_bStyle As Boolean = False
    Private m_lQryOperator As Integer = 0
    '-------------------下面是常用属性-----------
    Private m_lCaptionIndex As Integer = -1         '//Caption对应的字段ID
    Private m_strCaption As String = ""         '//标题
    Private m_strTag As String = ""         '//附加内容
    Private m_bLocked As Boolean = False        '是否只读
    Private m_strAttEvents As String = ""        '//增加的各种事件 形式：事件1|函数1;事件2|函数2...
    Private m_bChkChange As Boolean = False      '输入内容是否是数字
    Private m_bEditGrid As Boolean = False     '是否可编辑Grid中，此时不显示标题信息
    Private m_strColorCtrl As String = ""     '待控制的背景颜色控件 对应的控件须为C方式
    Private m_strGridMove As String = ""     '控制Grid其他设计按键为可用
    '------------------------------------------------

    '-------------------下面是私有的一般属性-----------
    Private m_bTime As Boolean = False         '//是否有时间
    ''' <summary>
    ''' Empty or unparsable text is stored as this sentinel, and ShowDateToCtl shows an empty box
    ''' for any value that is no more than one day after it.
    ''' </summary>
    Private m_dtValue As DateTime = Convert.ToDateTime("1900-01-01")       '//存储的日期
    '------------------------------------------------
    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
        modSysCommon.G_GetPageSvc(Me.Page, G_oSvc)
        If m_bQry Then
            m_ctlcboCondition = New DropDownList
            m_ctlcboCondition.ID = "ctlcboCondition"
            m_ctlcboCondition.TabIndex = -1
            modCtlCommon.InitQryCbo(G_oSvc, 4, m_ctlcboCondition)
            Controls.Add(m_ctlcboCondition)
        End If
        ' The box is added during Init, so it has loaded its posted text before LoadPostData reads
        ' it.
        m_ctltxtDate = New TextBox
        m_ctltxtDate.ID = "ctlMain"
        Controls.Add(m_ctltxtDate)
    End Sub

    Property CapAlign() As Integer
        Get
            Return m_lCapAlign
        End Get
        Set(ByVal value As Integer)
            If m_lCapAlign <> value Then
                m_lCapAlign = value
            End If
        End Set
    End Property

    Property AttEvents() As String
        Get
            Return m_strAttEvents
        End Get
        Set(ByVal Value As String)
            m_strAttEvents = Value
        End Set
    End Property

    Property Caption() As String
        Get
            Return m_strCaption
        End Get
        Set(ByVal Value As String)
            m_strCaption = Value
        End Set
    End Property

    Property Tag() As String
        Get
            Return m_strTag
        End Get
        Set(ByVal Value As String)
            m_strTag = Value
        End Set
    End Property

    Property CaptionIndex() As Integer
        Get
            Return m_lCaptionIndex
        End Get
        Set(ByVal Value As Integer)
            If m_lCaptionIndex <> Value Then
                m_lCaptionIndex = Value
            End If
        End Set
    End Property

    Property Locked() As Boolean
        Get
            Return m_bLocked
        End Get
        Set(ByVal Value As Boolean)
            m_bLocked = Value
        End Set
    End Property

    Property IsQuery() As Boolean
        Get
            Return m_bQry
        End Get
        Set(ByVal Value As Boolean)
            m_bQry = Value
        End Set
    End Property

    Property IsChkChange() As Boolean
        Get
            Return m_bChkChange
        End Get
        Set(ByVal Value As Boolean)
            m_bChkChange = Value
        End Set
    End Property

    Property IsSelectOnly() As Boolean
        Get
            Return m_bSelectOnly
        End Get
        Set(ByVal Value As Boolean)
            m_bSelectOnly = Value
        End Set
    End Property

    Property IsEditGrid() As Boolean
        Get
            Return m_bEditGrid
        End Get
        Set(ByVal Value As Boolean)
            m_bEditGrid = Value
        End Set
    End Property

    Property EditGridMove() As String
        Get
            Return m_strGridMove
        End Get
        Set(ByVal Value As String)
            m_strGridMove = Value
        End Set
    End Property

    Property QryOperator() As Integer
        Get
            Return m_lQryOperator
        End Get
        Set(ByVal Value As Integer)
            m_lQryOperator = Value
        End Set
    End Property

    Property IsTime() As Boolean
        Get
            Return m_bTime
        End Get
        Set(ByVal Value As Boolean)
            m_bTime = Value
        End Set
    End Property

    Property ColorCtrl() As String
        Get
            Return m_strColorCtrl
        End Get
        Set(ByVal Value As String)
            m_strColorCtrl = Value
        End Set
    End Property


    Property Value() As DateTime
        Get
            Return m_dtValue
        End Get
        Set(ByVal Value As DateTime)
            m_dtValue = Value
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

    '重载渲染函数 s_Dis
    '输出格式：
    '<div id=?
    '     class='MyCtlCBaseInput' style='width: xxxpx'>
    '     <div class='MyCtlCCapFrame' style='text-align:right'>
    '         <span class='MyCtlCCapText' style='color:red'>标题</span>
    '     </div>
    '     <div class='MyCtlCInputFrame' style='width:xxx;background:#F3F3F3;'>
    '         <span class='MyCtlCTextFrame'>
    '             <input id=?  class='MyCtlCInputText' style='width；44px' Readonly='readonly' onblur='OnMustChk(this,1)' onchange='OnMustChk(this,0)'>
    '         </span>
    '         <span class='MyCtlCQryFrame'>
    '             <select id=? class='MyCtlCQry'  Readonly='readonly'>
    '             </select>
    '         </span>
    '     </div>
    ' </div>
    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        ' Needed so LoadPostData runs on postback, because the outer div is not a posted field.
        Page.RegisterRequiresPostBack(Me)
        ' Value is written into the box after postback handling, so the box shows Value as any
        ' page code changed it.
        Me.ShowDateToCtl()
    End Sub

    ''' <summary>
    ''' Parses posted text into m_dtValue; every path assigns it, so a failed parse never keeps the
    ''' previous value.
    ''' </summary>
    Private Sub ConvertToDate(ByVal strValue As String)
        Try
            ' The length is tested on the box's own text; the only caller passes that same text.
            If Len(m_ctltxtDate.Text) > 0 Then
                If m_bTime = False Then
                    m_dtValue = Convert.ToDateTime(strValue)
                Else
                    ' With time enabled, a 16-character entry in the form yyyy-MM-dd HH:mm gets
                    ' :00 appended for seconds before parsing; other lengths are parsed as typed.
                    If Len(m_ctltxtDate.Text) = 16 Then
                        m_dtValue = Convert.ToDateTime(strValue & ":00")
                    Else
                        m_dtValue = Convert.ToDateTime(strValue)
                    End If
                End If
            Else
                m_dtValue = Convert.ToDateTime("1900-01-01")
            End If
        Catch ex As Exception
            m_dtValue = Convert.ToDateTime("1900-01-01")
            G_oSvc.Sys_WriteDebug("ConvertToDate", ex.Message)
        End Try
    End Sub

    Private Sub ShowDateToCtl()
        ' Counts whole days from the sentinel, and more than one means a real date. The sentinel
        ' itself, the day after it and anything earlier all give an empty box.
        If DateDiff(DateInterval.Day, CDate("1900-01-01"), m_dtValue) > 1 Then
            If m_bTime = False Then
                ' These formats match what ConvertToDate parses: date only, or date with hours and
                ' minutes.
                m_ctltxtDate.Text = Format(m_dtValue, "yyyy-MM-dd")
            Else
                m_ctltxtDate.Text = Format(m_dtValue, "yyyy-MM-dd HH:mm")
            End If
        Else
            m_ctltxtDate.Text = ""
        End If
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        m_strCaption = modCtlCommon.SubMakeCaption(G_oSvc, m_strCaption, m_lCaptionIndex)

        '----------基本控件格式-----------------------
        Dim strWidth As String = ""
        ' Query mode writes no width on the outer div.
        If m_bQry = False Then
            strWidth = "style='width: " & Width.Value & "px'"
        End If

        If m_bQry = False Then
            writer.Write("<div id='" & Me.ID & "' class='MyCtlCBaseInput' " & strWidth & ">")
        Else
            writer.Write("<div id='" & Me.ID & "' class='MyCtlCBaseQry'>")
        End If

        '----------标题格式-----------------------
        Dim strCapStyle As String = ""
        If Me.m_lCapAlign <> 0 Then
            If m_lCapAlign = 2 Then
                strCapStyle = "style='text-align:center'"
            Else
                strCapStyle = "style='text-align:right'"
            End If
        End If

        ' No caption block is written inside an editable grid.
        If m_bEditGrid = False Then
            Dim strCapDesc As String = G_oSvc.DB_GetFieldCapDesc(m_lCaptionIndex)
            writer.Write("<div class='MyCtlCCapFrame' " & strCapStyle & ">")
            If strCapDesc.Length > 0 Then
                writer.Write("<a title=""" & strCapDesc & """>")
            End If

            If modSysCommon.G_GetPageInputChk(Page, Me.ID) Then
                writer.Write("<span class='MyCtlCCapText' style='color:red'>" & m_strCaption & "</span>")
            Else
                writer.Write("<span class='MyCtlCCapText'>" & m_strCaption & "</span>")
            End If
            If strCapDesc.Length > 0 Then
                writer.Write("</a>")
            End If
            writer.Write("</div>")
        End If

        '----------输入块格式-----------------------
        Dim strBlockStyle As String = ""
        ' Example with Width 200: the frame is 198px inside a grid and 126px otherwise; in query
        ' mode no width is set.
        If m_bEditGrid Then
            strBlockStyle = " style='width:" & Width.Value - 2 & "px;'"
        Else
            If m_bQry = False Then
                strBlockStyle = " style='width:" & Width.Value - 74 & "px;'"
            End If
        End If

        Dim strBlockReadOnlyStyle As String = ""
        ' Locking adds a gray background to the frame. When there is a width, it is recomputed as
        ' Width minus 74, or minus 2 inside a grid, which matches the block width above.
        If m_bLocked Then
            If strBlockStyle.Length = 0 Then
                strBlockReadOnlyStyle = " style='background:#F3F3F3;'"
            Else
                strBlockReadOnlyStyle = " style='width:" & Width.Value - 74 & "px;background:#F3F3F3;'"
                If m_bEditGrid Then
                    strBlockReadOnlyStyle = " style='width:" & Width.Value - 2 & "px;background:#F3F3F3;'"
                End If
            End If
        Else
            strBlockReadOnlyStyle = strBlockStyle
        End If
        writer.Write("<div class='MyCtlCInputFrame'" & strBlockReadOnlyStyle & ">")

        '----------是否有条件选择-----------------------
        If m_bQry Then
            writer.Write("<span class='MyCtlCQryFrame'>")
            modCtlCommon.SetCboValue(m_ctlcboCondition, m_lQryOperator)
            m_ctlcboCondition.CssClass = "MyCtlCQry"
            m_ctlcboCondition.RenderControl(writer)
            writer.Write("</span>")
        End If

        '----------文字块格式-----------------------
        If m_bEditGrid Then
            ' The box is narrower than its frame: with Width 200 it is 171px in a grid and 99px
            ' otherwise, leaving 27px of the frame beside it, where the calendar icon follows.
            m_ctltxtDate.Width = CInt(Me.Width.Value - 29)
        Else
            If Not m_bQry Then m_ctltxtDate.Width = CInt(Me.Width.Value - 101)
        End If
        writer.Write("<span class='MyCtlCTextFrame'" & strBlockStyle & ">")

        '----------增加背景色-----------------------
        If m_strColorCtrl.Length > 0 Then
            ' ColorCtrl is read as a color name; a locked box overwrites it with gray below.
            m_ctltxtDate.BackColor = System.Drawing.Color.FromName(m_strColorCtrl)
        End If

        '----------增加事件-----------------------
        Dim bEditGrid As Boolean = False
        ' Locked boxes get no AttEvents. The pairs are event|handler joined by ';', and inside a
        ' grid an onkeyup handler has EditGridMove appended.
        If m_bLocked = False And Len(m_strAttEvents) > 0 Then       '说明通过调用自身设定attEvent，但是由于更新、修改的需要，需在EditGrid时增加EditGridMove
            Dim i, lCount As Integer
            Dim strResult As String
            lCount = G_oSvc.SB_SeperateGetCount(m_strAttEvents, ";")
            For i = 1 To lCount
                strResult = G_oSvc.SB_SeperateGetItem(m_strAttEvents, i, ";")
                If m_bEditGrid And G_oSvc.SB_SeperateGetItem(strResult, 1, "|") = "onkeyup" Then
                    m_ctltxtDate.Attributes.Add(G_oSvc.SB_SeperateGetItem(strResult, 1, "|"), G_oSvc.SB_SeperateGetItem(strResult, 2, "|") & ";" & m_strGridMove & ";")
                    bEditGrid = True
                Else
                    m_ctltxtDate.Attributes.Add(G_oSvc.SB_SeperateGetItem(strResult, 1, "|"), G_oSvc.SB_SeperateGetItem(strResult, 2, "|"))
                End If
            Next
        End If

        m_ctltxtDate.CssClass = "MyCtlCInputDT"
        ' Locked boxes are readonly and gray. Only editable boxes get the key check and the focus,
        ' blur and double-click scripts, each told whether time is included.
        If m_bLocked Then
            m_ctltxtDate.Attributes("Readonly") = "readonly"
            m_ctltxtDate.BackColor = System.Drawing.Color.FromName("#F3F3F3")
        Else
            m_ctltxtDate.Attributes.Add("onkeydown", "CheckNumber(event)")
            If m_bTime Then
                m_ctltxtDate.Attributes.Add("ondblclick", "DTShowCurrDate(this,true)")
                m_ctltxtDate.Attributes.Add("onfocus", "OnDTGetFoucus(this,true)")
                m_ctltxtDate.Attributes.Add("onblur", "OnDTLostFocus(this,true)")
            Else
                m_ctltxtDate.Attributes.Add("ondblclick", "DTShowCurrDate(this,false)")
                m_ctltxtDate.Attributes.Add("onfocus", "OnDTGetFoucus(this,false)")
                m_ctltxtDate.Attributes.Add("onblur", "OnDTLostFocus(this,false)")
            End If
        End If

        ' A select-only box is readonly even when it is unlocked, but it keeps those scripts and
        ' the icon's click, so the date can still be set through them.
        If m_bSelectOnly Then
            m_ctltxtDate.Attributes("Readonly") = "readonly"
        End If

        ' The grid move script becomes onkeyup when AttEvents set none; this also applies to
        ' locked boxes.
        If m_bEditGrid And bEditGrid = False Then
            m_ctltxtDate.Attributes.Add("onkeyup", m_strGridMove)
        End If

        m_ctltxtDate.RenderControl(writer)
        Dim strClick As String = ""
        ' The icon calls setday with the box's client ID and the time flag; locked boxes get the
        ' icon without a click handler.
        If Not m_bLocked Then strClick = " onclick='" & "setday(document.all." & m_ctltxtDate.ClientID & "," & IIf(m_bTime, "true", "false") & ")'"
        writer.Write("<i class='fa fa-calendar iconAll' aria-hidden='true'" & strClick & "></i>")
        writer.Write("</span>")

        '-------------------------------------

        writer.Write("</div>")
        writer.Write("</div>")
    End Sub

    Public Overloads Function LoadPostData(ByVal postDataKey As String, _
    ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        ' The child box already holds the posted text, which is parsed into Value and replaces any
        ' earlier value.
        ConvertToDate(m_ctltxtDate.Text)
        m_lQryOperator = 0
        If m_bQry Then
            ' Index 0 leaves the operator at 0.
            If m_ctlcboCondition.SelectedIndex > 0 Then
                m_lQryOperator = Convert.ToInt32(m_ctlcboCondition.Items(m_ctlcboCondition.SelectedIndex).Value)
            End If
        End If
    End Function

    ''' <summary>
    ''' Empty, so this control raises no change event.
    ''' </summary>
    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub
End Class
End Namespace
