' Holds program-wide shared state and two control helpers. The state is one SysServer instance,
' the certificate server host names, a test user ID and the current user number. Each helper sets
' a control's enabled flag and background colour together.
Imports CalvoBex
Module modGlobal
    Public G_objService As New SysServer
    Public G_strCertServer As String = ""
    Public Const conUIDTest As String = "TSTU"
    Public Const conCertSvr1 As String = "cert.vendorone.example"
    Public Const conCertSvr2 As String = "www.vendorone.example"
    Public Const conCertSvr3 As String = "cert.vendortwo.example"
    Public G_strUserNo As String = ""

    Public Function UnLockControl(ByRef oText As Control) As Boolean
        oText.Enabled = True
        oText.BackColor = Color.White
    End Function

    ''' <summary>
    ''' Sets the control to disabled with a light grey background. UnLockControl undoes both
    ''' settings, restoring enabled and white.
    ''' </summary>
    Public Function LockControl(ByRef oText As Control) As Boolean
        oText.Enabled = False
        oText.BackColor = Color.LightGray
    End Function

End Module
