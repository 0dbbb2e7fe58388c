''' <summary>
''' Serves requests without the login check, because Page_Init clears m_bCheckLogin before Load
''' runs. G_ConvertPrvBOOL turns a privilege value into a caption fetched by ID: 0 gives caption
''' 50261408, and any other value gives 50261409.
''' </summary>
Public Class SetPrvBtn
    Inherits WelraVio.SysPageBase
    Public strAttSQL As String = ""
    Public oData As New DataTable
    Public oRow As DataRow
    Public lPrvID As Integer
    Private oPrv As New Fennoza.AWSysPrevlige.SysPrevilige

    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        m_bCheckLogin = False
    End Sub

    Public Function G_ConvertPrvBOOL(ByVal lPrv As Long) As String
        If lPrv = 0 Then
            Return G_objService.DB_GetFieldCaption(50261408)
        Else
            Return G_objService.DB_GetFieldCaption(50261409)
        End If
    End Function

End Class
