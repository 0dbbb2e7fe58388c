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
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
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
