' Base web control that gives derived controls shared state and page helpers. OnInit hands the
' control's SysServer field to G_GetPageSvc along with the page. WHStr turns the Width and Height
' units into inline CSS. RegCss and RunScript register style and script blocks with the page's
' ClientScript manager and skip blank input. OnPreRender uses RunScript to register a browser
' check under a fixed key.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Web.UI
Imports CalvoBex
Imports System.Runtime.InteropServices

Namespace CustomControls
Public Class CtlBase
    Inherits System.Web.UI.WebControls.WebControl
    Implements INamingContainer

    ''' <summary>
    ''' Nothing until OnInit passes it to G_GetPageSvc together with the page.
    ''' </summary>
    Private m_oSvc As SysServer = Nothing
    Private m_bLocked As Boolean = False
    Private m_strTag As String = ""
    Private m_bChkChange As Boolean = False
    Private m_strAttEvents As String = ""
    Private m_strColorCtrl As String = ""
    Private m_bNotNull As Boolean = False

    Public Property Svc As SysServer
        Get
            Return m_oSvc
        End Get
        Set(value As SysServer)
            m_oSvc = value
        End Set
    End Property

    Public Enum Align
        Left
        Right
        Center
        Top
    End Enum

    Public ReadOnly Property WHStr As String
        Get
            Dim strW As String
            Dim strH As String
            ' Comparing a Unit with Nothing tests for the empty default unit. An unset width
            ' therefore gives no width rule, while an unset height gives height:auto. For example,
            ' Width 50% with Height unset yields "width:50%;height:auto;". Any unit that is not a
            ' percentage, such as em or pt, is written as px with its raw number.
            If Me.Width = Nothing Then
                strW = ""
            Else
                If Me.Width.Type = System.Web.UI.WebControls.UnitType.Percentage Then
                    strW = "width:" & Width.Value & "%;"
                Else
                    strW = "width:" & Width.Value & "px;"
                End If
            End If

            If Me.Height = Nothing Then
                strH = "height:" & "auto" & ";"
            Else
                If Me.Height.Type = System.Web.UI.WebControls.UnitType.Percentage Then
                    strH = "height:" & Height.Value & "%;"
                Else
                    strH = "height:" & Height.Value & "px;"
                End If
            End If

            Return strW & strH
        End Get
    End Property

    Public Property Locked As Boolean
        Get
            Return m_bLocked
        End Get
        Set(value As Boolean)
            m_bLocked = value
        End Set
    End Property

    Public Property Tag As String
        Get
            Return m_strTag
        End Get
        Set(value As String)
            m_strTag = value
        End Set
    End Property

    Public Property IsChkChange As Boolean
        Get
            Return m_bChkChange
        End Get
        Set(value As Boolean)
            m_bChkChange = value
        End Set
    End Property

    Private m_bUseDefaultStyle As Boolean = True
    Public Property UseDefaultStyle As Boolean
        Get
            Return m_bUseDefaultStyle
        End Get
        Set(value As Boolean)
            m_bUseDefaultStyle = value
        End Set
    End Property

    Public Property AttEvents As String 'onclick,onblur,onchange...
        Get
            Return m_strAttEvents
        End Get
        Set(value As String)
            m_strAttEvents = value
        End Set
    End Property

    Public Property ColorCtrl As String 'method,property,variable,event,object,keyword,comment
        Get
            Return m_strColorCtrl
        End Get
        Set(value As String)
            m_strColorCtrl = value
        End Set
    End Property

    Public Property NotNull As Boolean
        Get
            Return m_bNotNull
        End Get
        Set(value As Boolean)
            m_bNotNull = value
        End Set
    End Property

    Protected Overrides Sub OnInit(e As EventArgs)
        MyBase.OnInit(e)
        ' The base call comes first, so the control is initialized before the service lookup uses
        ' Page.
        G_GetPageSvc(Page, m_oSvc)
    End Sub

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        ' The key is fixed, so if several controls on one page register it, ClientScript keeps
        ' only the first. The expression sets _IsIE true only in old IE engines, which count the
        ' trailing comma in [1,] as an element.
        RunScript("isIE", "var _IsIE=! -[1, ];")
    End Sub

    Public Sub RegCss(strKey As String, strCss As String)
        ' strCss must not be Nothing, because Trim would throw. A blank or whitespace-only string
        ' registers nothing.
        If strCss.Trim() <> "" Then
            Page.ClientScript.RegisterClientScriptBlock(Page.[GetType](), strKey, "<style>" & strCss & "</style>")
        End If
    End Sub

    Public Sub RunScript(strScript As String)
        If strScript.Trim() <> "" Then
            ' A fresh GUID key means no two calls ever share a key, so every call is emitted. The
            ' jQuery ready wrapper delays the script until the DOM is loaded.
            Page.ClientScript.RegisterStartupScript(Page.[GetType](), Guid.NewGuid().ToString(), "<script>$(function(){" & strScript & "});</script>" & vbCrLf)
        End If
    End Sub

    Public Sub RunScript(strKey As String, strScript As String)
        ' Delegates to the Page overload using this control's own Page.
        RunScript(Page, strKey, strScript)
    End Sub

    Public Sub RunScript(oPage As System.Web.UI.Page, strKey As String, strScript As String)
        If strScript.Trim() <> "" Then
            ' Unlike the keyless overload, this one adds no ready wrapper. A second registration
            ' with the same page type and strKey is ignored.
            oPage.ClientScript.RegisterStartupScript(oPage.[GetType](), strKey, "<script>" & strScript & "</script>" & vbCrLf)
        End If
    End Sub


End Class
End Namespace
