Option Strict Off
Option Explicit On
Imports CalvoBex.SysConst

Partial Public Class SetPrvObj
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object

    Private lPrvFromIdx As Integer = -1 '功能权限FromIndex
    Private lPrvValue As PrvFormOperatorConstants = PrvFormOperatorConstants.PREV_CTL_CANADDNEW '功能权限FormValuex
    Public strAttSQL As String = ""
    ''' <summary>
    ''' Id of the permission record to edit. At its default of 0 the save button does nothing.
    ''' </summary>
    Public lPrvID As Integer
    Dim oPrv As New Fennoza.AWSysPrevlige.SysPrevilige

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lPrvID = m_lKeyID
        oPrv.SetService(G_objService)
        If Not IsPostBack AndAlso oPrv.LoadFromDB(lPrvID) Then chkObjTypeIdx.Value = oPrv.ObjTypePrv
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        'CODEGEN: 该方法调用是 ASP.NET Web 窗体设计器所必须的
        '不要使用代码编辑器修改它。
        '
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Loads the record, replaces its object-type setting with the checklist value and saves it.
    ''' Each step runs only if the previous one succeeded, so a failed load leaves the record
    ''' untouched. The checklist is refreshed from the saved object only after a successful save.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Dim blnTmp As Boolean
        If lPrvID > 0 Then
            blnTmp = oPrv.LoadFromDB(lPrvID)
            If blnTmp Then
                oPrv.ObjTypePrv = chkObjTypeIdx.Value
                blnTmp = oPrv.SaveToDB()
                If blnTmp Then
                    chkObjTypeIdx.Value = oPrv.ObjTypePrv
                End If
            End If
        End If
        Return

    End Sub
End Class
