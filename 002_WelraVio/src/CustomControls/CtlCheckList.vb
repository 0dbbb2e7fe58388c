' A server control draws a captioned checkbox per constant returned by DB_ConstGetAll for
' ConstType and turns the posted codes back into a bitmask. OnInit fetches the page service that
' Render and the captions depend on. OnPreRender registers for postback, so LoadPostData runs on
' every postback, even when no box is checked. Value thus round-trips: Render sets checked boxes
' from the mask, and the next postback rebuilds the mask from what the browser sends.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex
Namespace CustomControls
''' <summary>
''' 多选框列表: ConstType 的系统常量逐项一个复选框, Value 为选中项的位值之和 (代码 n 对应 2^n)。
''' LockItems 为按列表顺序(从0起)锁定的项, 逗号分隔。
''' </summary>
Public Class CtlCheckList
    Inherits WebControl
    Implements IPostBackDataHandler

    Private G_oSvc As SysServer = Nothing
    Private m_lCaptionIndex As Integer = -1         '//Caption对应的字段ID
    Private m_strCaption As String = ""             '//标题
    Private m_bLocked As Boolean = False            '是否只读
    Private m_lConstType As Integer = 1             '常量类型
    ''' <summary>
    ''' Code n sets bit 2^n, so codes 1 and 3 give 10.
    ''' </summary>
    Private m_lValue As Integer = 0                 '选中项的位值之和
    ''' <summary>
    ''' These are positions, not codes: "0,2" locks the first and third boxes whatever their codes.
    ''' </summary>
    Private m_strLockItems As String = ""           '锁定的项(列表顺序,从0起)

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
        modSysCommon.G_GetPageSvc(Page, G_oSvc)
    End Sub

    Property Caption() As String
        Get
            Return m_strCaption
        End Get
        Set(ByVal Value As String)
            m_strCaption = Value
        End Set
    End Property

    Property CaptionIndex() As Integer
        Get
            Return m_lCaptionIndex
        End Get
        Set(ByVal Value As Integer)
            m_lCaptionIndex = Value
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

    Property ConstType() As Integer
        Get
            Return m_lConstType
        End Get
        Set(ByVal Value As Integer)
            m_lConstType = Value
        End Set
    End Property

    Property Value() As Integer
        Get
            Return m_lValue
        End Get
        Set(ByVal Value As Integer)
            m_lValue = Value
        End Set
    End Property

    Property LockItems() As String
        Get
            Return m_strLockItems
        End Get
        Set(ByVal Value As String)
            m_strLockItems = Value
        End Set
    End Property

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        Page.RegisterRequiresPostBack(Me)
    End Sub

    Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        '选中(及锁定且选中)的项以同名回传: "1,3" -> 2^1 + 2^3
        m_lValue = 0
        Dim strPost As String = postCollection(postDataKey)
        If strPost Is Nothing Then Return False
        For Each strCode As String In strPost.Split(","c)
            ' Or makes a code posted twice count once.
            If strCode.Length > 0 Then m_lValue = m_lValue Or CInt(2 ^ Val(strCode))
        Next
        ' Returning False means RaisePostDataChangedEvent is never called.
        Return False
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        ' The resolved caption is written back into the field, so it persists after rendering.
        m_strCaption = modCtlCommon.SubMakeCaption(G_oSvc, m_strCaption, m_lCaptionIndex)
        writer.Write("<div id='" & Me.ID & "' class='MyCtlCBaseInput'>")
        writer.Write("<div class='MyCtlCCapFrame'><span class='MyCtlCCapText'>" & m_strCaption & "</span></div>")
        writer.Write("<div class='MyCtlCInputFrame'>")

        ' Wrapping in commas turns "0, 2" into ",0,2,", so looking up ",2," matches position 2 but
        ' not 12.
        Dim strLock As String = "," & m_strLockItems.Replace(" ", "") & ","
        Dim strResult As String = G_oSvc.DB_ConstGetAll(False, m_lConstType)
        Dim lCount As Integer = G_oSvc.SB_SeperateGetCount(strResult, ",")
        For i As Integer = 1 To lCount
            Dim lCode As Integer = CInt(G_oSvc.SB_MyVal(G_oSvc.SB_SeperateGetItem(strResult, i, ",")))
            ' Example: Value 10 and code 3 give 10 And 8 = 8, so the box is checked.
            Dim bChecked As Boolean = (m_lValue And CInt(2 ^ lCode)) <> 0
            Dim bLock As Boolean = m_bLocked Or strLock.Contains("," & (i - 1).ToString & ",")
            ' Every box shares the name UniqueID, so the browser posts the checked codes joined by
            ' commas under one key, as LoadPostData expects.
            Dim strID As String = Me.ClientID & "_" & (i - 1).ToString
            writer.Write("<input type='checkbox' id='" & strID & "' name='" & Me.UniqueID & "' value='" & lCode & "'" & _
                IIf(bChecked, " checked='checked'", "") & IIf(bLock, " disabled='disabled'", "") & " />")
            writer.Write("<label for='" & strID & "'>" & G_oSvc.DB_ConstConvert(False, m_lConstType, lCode) & "</label>")
            '锁定的项不回传,选中时用隐藏域保留其值
            If bLock And bChecked Then writer.Write("<input type='hidden' name='" & Me.UniqueID & "' value='" & lCode & "' />")
        Next
        writer.Write("</div></div>")
    End Sub
End Class
End Namespace
