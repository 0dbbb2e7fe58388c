''' <summary>
''' Logs in the employee whose number arrives as the UID request value, but only when it equals
''' Session("AppUID"): it reads that employee's stored password from MTEmployee and passes both to
''' G_objService.LG_Login, then logs parameter strings 100 and 101 whatever the outcome.
''' </summary>
Public Class HandleMain
    Inherits WelraVio.SysPageBase
    Public strUID As String = ""

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

        '1.初始化
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim objRs As ADODB.Recordset

        Me.strUID = G_objService.SB_MyTrim(Request("UID"))
        'only the session whose password HandleScanLogin checked (Session("AppUID")) is logged in here
        If (Me.strUID.Length > 0 And Me.strUID = G_objService.SB_MyTrim(Session("AppUID"))) Then
            ' Apostrophes are doubled so the UID stays a single SQL string literal, e.g. O'Neil
            ' becomes 'O''Neil'.
            objRs = G_objService.DB_ExecSelectSQL("Select Password From MTEmployee where EmployeeNo='" & Replace(Me.strUID, "'", "''") & "'", False)
            If (objRs.EOF = False) Then
                If (G_objService.LG_Login(Me.strUID, G_objService.SB_MyTrim(objRs.Fields("Password").Value), 0, Me, "")) Then

                End If
            End If
        End If


        G_objService.Sys_WriteDebug("HandleMain", G_objService.LG_GetParaStr(100) & "--------" & G_objService.LG_GetParaStr(101))

    End Sub
End Class
