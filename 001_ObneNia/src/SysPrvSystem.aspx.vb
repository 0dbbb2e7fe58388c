' Edits the object-type privilege of one SysPrevilige record. On save, the handler reloads the
' record, applies the checkbox value, saves it, and shows the saved value again.
Imports CalvoBex
Imports Fennoza.AWSysPrevlige
Imports WelraVio

Partial Public Class SysPrvSystem
    Inherits WelraVio.SysPageBase
    Dim lPrvFromIdx As Int32 = -1
    Dim lPrvValue As CalvoBex.SysConst.PrvFormOperatorConstants = CalvoBex.SysConst.PrvFormOperatorConstants.AW_Form_PrvFull_Info
    Public strAttSQL As String = ""
    Public lPrvID As Int32
    Private oPrv As New SysPrevilige

    Public Sub New()
        ' Page_Load has no Handles clause, so the Load event is connected here.
        AddHandler Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Takes the privilege (MainKey) as the SetPrv pages do and binds oPrv to the service; the first
    ''' request shows its object-type privilege.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This is set on every request, so the click handler, which runs after Load, sees the id.
        lPrvID = m_lKeyID
        oPrv.SetService(G_objService)
        If Not IsPostBack Then
            If oPrv.LoadFromDB(lPrvID) Then chkObjTypeIdx.Value = oPrv.ObjTypePrv
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' Nothing is saved for a zero or negative id. A failed load or save leaves the control
        ' unchanged and shows no message.
        If lPrvID > 0 Then
            Dim bRet As Boolean
            bRet = oPrv.LoadFromDB(lPrvID)
            If bRet = True Then
                oPrv.ObjTypePrv = chkObjTypeIdx.Value
                bRet = oPrv.SaveToDB()
                If bRet = True Then
                    chkObjTypeIdx.Value = oPrv.ObjTypePrv
                End If
            End If
        End If
    End Sub

End Class
