' Renders a client-side Ext JS TabPanel whose tabs come from SysFormTab rows for FormPageIndex and
' from any AddTabURL/AddTabDIV calls made by the host page. Each tab is appended as a JavaScript
' object literal to one shared string. During PreRender, InitTabList filters the rows by privilege
' bits and the TabInvisible list, then turns each remaining row into either an iframe tab or a tab
' bound to an existing element. PreRender then wraps that string in a TabPanel constructor and
' hands it to the page as an on-ready script. Render writes only the empty div the panel attaches
' to, so TabPara, Locked, TabInvisible and TabShowCount must be set before PreRender.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Web.UI.HtmlControls

Imports CalvoBex

Namespace CustomControls
Public Class CtlTabExt
    Inherits System.Web.UI.WebControls.WebControl
    Implements INamingContainer

    Private G_oSvc As SysServer = Nothing

    Const conParaCount As Integer = 10

    ''' <summary>
    ''' Accumulated tab item literals, each ending in a comma; PreRender drops the final comma when
    ''' it builds the items array.
    ''' </summary>
    Dim strTabContense As String = ""
    Dim m_bLocked As Boolean = False
    Dim m_strWidth As String = "720"
    Dim m_strHeight As String = "450"
    Dim m_strInvisible As String = ""
    ''' <summary>
    ''' Values of 0 or below make InitTabList exit at once, so no table-driven tabs are added.
    ''' </summary>
    Dim m_lFormPageIndex As Integer = -1
    Dim m_ArrPara(conParaCount - 1) As String
    ''' <summary>
    ''' Comma-separated "formIndex;count" pairs, e.g. "12;5,14;0"; read by SubGetCapShowCount.
    ''' </summary>
    Dim m_strCapShowCount As String = ""
    ''' <summary>
    ''' Per-row lock flags indexed by the row's position in the SysFormTab result (0..19), not by
    ''' visible tab order.
    ''' </summary>
    Dim m_ArrLock(19) As Integer
    ''' <summary>
    ''' The lock flags are cleared here, so Locked(index) must be set after OnInit or the value is
    ''' lost.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        G_GetPageSvc(Me.Page, G_oSvc)

        Dim lIdx As Integer = 0
        For lIdx = 0 To 19
            m_ArrLock(lIdx) = 0
        Next
        MyBase.OnInit(e)
    End Sub
    Public Property TabWidth() As String
        Get
            Return m_strWidth
        End Get
        Set(ByVal Value As String)
            m_strWidth = Value
        End Set
    End Property

    Public Property TabHeight() As String
        Get
            Return m_strHeight
        End Get
        Set(ByVal Value As String)
            m_strHeight = Value
        End Set
    End Property

    Public Property FormPageIndex() As Integer
        Get
            Return m_lFormPageIndex
        End Get
        Set(ByVal Value As Integer)
            m_lFormPageIndex = Value
        End Set
    End Property

    Default Public Property TabPara(ByVal lIndex As Integer) As String
        Get
            Return m_ArrPara(lIndex)
        End Get
        Set(ByVal Value As String)
            m_ArrPara(lIndex) = Value
        End Set
    End Property

    Public Property TabShowCount() As String
        Get
            Return m_strCapShowCount
        End Get
        Set(ByVal Value As String)
            m_strCapShowCount = Value
        End Set
    End Property

    Public Property Locked() As Boolean
        Get
            Return m_bLocked
        End Get
        Set(ByVal Value As Boolean)
            m_bLocked = Value
        End Set
    End Property

    ''' <summary>
    ''' Locks one row position for iframe tabs; an index outside 0..19 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Property Locked(ByVal lTabIdx As Integer) As Boolean
        Get
            Return (m_ArrLock(lTabIdx) <> 0)
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                m_ArrLock(lTabIdx) = 1
            Else
                m_ArrLock(lTabIdx) = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Comma-separated TabPara values of rows to hide; they are compared exactly, with no trimming.
    ''' </summary>
    Public Property TabInvisible() As String
        Get
            Return m_strInvisible
        End Get
        Set(ByVal Value As String)
            m_strInvisible = Value
        End Set
    End Property

    ''' <summary>
    ''' The caption has backslashes and single quotes escaped so it fits inside the single-quoted
    ''' JavaScript string; the URL is inserted as given.
    ''' </summary>
    Public Function AddTabURL(ByVal strTabCaption As String, ByVal strURL As String) As Integer
        Dim iIdx As Integer

        strTabContense += "{title:'" + strTabCaption.Replace("\", "\\").Replace("'", "\'") + "',html:'<iframe src=""" & strURL & """ width=""100%"" height=""100%"" frameborder=""0"" scrolling=""auto""></iframe>',autoLoad: ''},"
        Return iIdx
    End Function

    ''' <summary>
    ''' contentEl names an element already on the page, and Ext shows that element as the tab body.
    ''' </summary>
    Public Function AddTabDIV(ByVal strTabCaption As String, ByVal strDIV As String) As Integer
        Dim iIdx As Integer

        strTabContense += "{title:'" + strTabCaption.Replace("\", "\\").Replace("'", "\'") + "',contentEl:'" + strDIV + "'},"
        Return iIdx
    End Function

    Public Sub ClearTab()
        strTabContense = ""
    End Sub

    ''' <summary>
    ''' The div id matches the renderTo and id values in the script built during PreRender.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)

        writer.Write("<div id='" + Me.ID + "'></div>")

    End Sub

    Private Sub CtlTabExt_PreRender(sender As Object, e As EventArgs) Handles Me.PreRender
        Dim strScript As String
        Dim SysPage As SysPageBase

        ' Table tabs are appended after any tabs the host added earlier, so host tabs appear
        ' first.
        Call InitTabList()

        strScript = "var My" + Me.ID + "=new Ext.TabPanel({"
        strScript += "renderTo:" + Me.ID + ","
        strScript += "id: '" + Me.ID + "',"
        strScript += "activeTab: 0,"
        ' Width and height are inserted unquoted, so TabWidth and TabHeight must be numeric text.
        strScript += "width:" + m_strWidth + ","
        strScript += "height:" + m_strHeight + ","
        strScript += "resizeTabs: true,"
        strScript += "minTabWidth: 65,"
        strScript += "tabWidth: 80,"
        strScript += "enableTabScroll: true,"
        strScript += "defaults:{autoScroll: true},"
        strScript += "items:["
        ' When no tab was added, this produces "items:[]".
        If (strTabContense.Length > 0) Then
            strScript += Left(strTabContense, strTabContense.Length - 1)
        End If
        strScript += "]"
        strScript += "});"

        ' The host page must derive from SysPageBase; otherwise this assignment throws
        ' InvalidCastException.
        SysPage = Me.Page()
        SysPage.PageAddExtOnReadyScritp(Me.ID, strScript)

    End Sub

    Private Sub InitTabList()
        Dim iIdx As Integer
        Dim sInvTab() As String
        Dim strSQL As String, tbFrmTab As DataTable
        Dim blShow As Boolean
        Dim strCapName As String, strTabIDX As String

        If m_lFormPageIndex <= 0 Then Exit Sub

        sInvTab = m_strInvisible.Split(",")

        ' Only rows with ValidFlag=1 are used, in OrderIdx order.
        strSQL = "Select * From SysFormTab Where ValidFlag=1 And FormPageIndex=" & m_lFormPageIndex & " Order By OrderIdx"
        tbFrmTab = G_oSvc.DB_ExecSelectSQLTable(strSQL, False)

        For iIdx = 0 To tbFrmTab.Rows.Count - 1
            blShow = True
            ' When either privilege column is nonzero, the tab stays visible only if bit
            ' PvBitIndex of privilege value PvValIndex is set. For example, index 3 and bit 2 give
            ' mask 4: a value of 5 passes and a value of 3 hides the tab.
            If (G_oSvc.SB_MyVal(tbFrmTab.Rows(iIdx).Item("PvValIndex")) + G_oSvc.SB_MyVal(tbFrmTab.Rows(iIdx).Item("PvBitIndex"))) > 0 Then
                If (G_oSvc.PV_GetPreviligeValue(G_oSvc.SB_MyVal(tbFrmTab.Rows(iIdx).Item("PvValIndex"))) And CLng(2 ^ G_oSvc.SB_MyVal(tbFrmTab.Rows(iIdx).Item("PvBitIndex")))) = 0 Then
                    blShow = False
                End If
            End If

            ' A row is hidden when its TabPara appears in the TabInvisible list.
            strTabIDX = G_oSvc.SB_MyTrim(tbFrmTab.Rows(iIdx).Item("TabPara"))
            If (strTabIDX.Length > 0) Then
                For iJ As Integer = 0 To sInvTab.Length - 1
                    If sInvTab(iJ) = strTabIDX Then blShow = False
                Next
            End If

            If blShow Then
                strCapName = G_oSvc.SB_MyTrim(tbFrmTab.Rows(iIdx).Item("TabCaption"))
                ' A positive TabCapIdx replaces TabCaption with the field caption it refers to.
                If G_oSvc.SB_MyVal(tbFrmTab.Rows(iIdx).Item("TabCapIdx")) > 0 Then
                    strCapName = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(tbFrmTab.Rows(iIdx).Item("TabCapIdx")))
                End If

                strCapName += SubGetCapShowCount(G_oSvc.SB_MyVal(tbFrmTab.Rows(iIdx).Item("FormListIndex")))

                ' TabType 0 builds an iframe URL; any other type treats TabURL, after placeholder
                ' substitution, as an element id.
                If G_oSvc.SB_MyVal(tbFrmTab.Rows(iIdx).Item("TabType")) = 0 Then
                    Dim strTabActive As String
                    strTabActive = "FormIndex=" & G_oSvc.SB_MyVal(tbFrmTab.Rows(iIdx).Item("FormListIndex"))
                    If G_oSvc.SB_MyVal(tbFrmTab.Rows(iIdx).Item("TabHeight")) > 0 Then
                        strTabActive += "&Height=" & G_oSvc.SB_MyVal(tbFrmTab.Rows(iIdx).Item("TabHeight"))
                    End If

                    If G_oSvc.SB_MyVal(tbFrmTab.Rows(iIdx).Item("MatchIndex")) > 0 Then
                        strTabActive += "&MatchIndex=" & G_oSvc.SB_MyVal(tbFrmTab.Rows(iIdx).Item("MatchIndex"))
                    End If
                    If G_oSvc.SB_MyTrim(tbFrmTab.Rows(iIdx).Item("AttSQL")).Length > 0 Then
                        ' AttSQL has its placeholders substituted, then is Base64 encoded so it
                        ' travels as one query value.
                        strTabActive += "&AttSQL=" & G_oSvc.SB_Base64Encode(ConvertPara(G_oSvc.SB_MyTrim(tbFrmTab.Rows(iIdx).Item("AttSQL"))))
                    End If

                    ' A control-wide lock applies only to rows with PrvLockType 0; other rows fall
                    ' back to the per-position flag.
                    If m_bLocked And G_oSvc.SB_MyVal(tbFrmTab.Rows(iIdx).Item("PrvLockType")) = 0 Then
                        strTabActive += "&Lock=1"
                    ElseIf iIdx <= UBound(m_ArrLock) AndAlso m_ArrLock(iIdx) > 0 Then
                        strTabActive += "&Lock=1"
                    End If
                    strTabActive += "&ParaArr=" + ConvertToArrPara()

                    Dim strURL As String
                    strURL = G_oSvc.SB_MyTrim(tbFrmTab.Rows(iIdx).Item("TabURL"))
                    ' "page.aspx?a=1" becomes "page.aspx?a=1&FormIndex=5…", a URL ending in "&"
                    ' gets the parameters directly, and "page.aspx" becomes
                    ' "page.aspx?FormIndex=5…".
                    If InStr(strURL, "?") > 0 Then
                        If Right(strURL, 1) <> "&" And Left(strTabActive, 1) <> "&" Then
                            strURL += "&" + strTabActive
                        Else
                            strURL += strTabActive
                        End If
                    Else
                        strURL += "?" + strTabActive
                    End If
                    ' Substitution runs over the whole assembled URL, so placeholders written in
                    ' TabURL are resolved too.
                    strURL = ConvertPara(strURL)

                    Call AddTabURL(strCapName, strURL)
                Else
                    Dim strURL As String
                    strURL = G_oSvc.SB_MyTrim(tbFrmTab.Rows(iIdx).Item("TabURL"))
                    strURL = ConvertPara(strURL)
                    Call AddTabDIV(strCapName, strURL)
                End If
            End If
        Next
    End Sub

    Private Function ConvertPara(ByVal strPara As String) As String
        Dim iIdx As Integer
        Dim strPVal As String

        For iIdx = 0 To conParaCount - 1
            strPVal = G_oSvc.SB_MyTrim(m_ArrPara(iIdx))

            strPara = strPara.Replace("@Para" & (iIdx + 1) & "@", strPVal)
        Next

        Return strPara
    End Function

    ''' <summary>
    ''' All ten trimmed values are joined even when empty, so only Para1="A" yields "A" followed by
    ''' nine commas before Base64 encoding.
    ''' </summary>
    Private Function ConvertToArrPara() As String
        Dim iIdx As Integer
        Dim strPVal As String

        strPVal = ""
        For iIdx = 0 To conParaCount - 1
            strPVal += G_oSvc.SB_MyTrim(m_ArrPara(iIdx)) & ","
        Next

        If strPVal.Length > 0 Then
            strPVal = Left(strPVal, strPVal.Length - 1)
        End If

        Return G_oSvc.SB_Base64Encode(strPVal)
    End Function

    ''' <summary>
    ''' The first pair whose form index matches wins and yields "(count)"; with no match, or an
    ''' empty list, the caption is left unchanged.
    ''' </summary>
    Private Function SubGetCapShowCount(ByVal lFormIdx As Integer) As String
        Dim iIdx As Integer
        Dim strN As String, strCnt As String
        Dim lFlag As Integer

        If (Me.m_strCapShowCount.Length > 0) Then
            For iIdx = 1 To G_oSvc.SB_SeperateGetCount(Me.m_strCapShowCount, ",")
                strN = G_oSvc.SB_SeperateGetItem(Me.m_strCapShowCount, iIdx, ",")
                If strN.Length > 0 Then
                    lFlag = G_oSvc.SB_MyVal(G_oSvc.SB_SeperateGetItem(strN, 1, ";"))
                    strCnt = G_oSvc.SB_SeperateGetItem(strN, 2, ";")
                    If lFlag = lFormIdx Then
                        Return "(" + strCnt + ")"
                    End If
                End If
            Next
        End If
        Return ""
    End Function

End Class
End Namespace
