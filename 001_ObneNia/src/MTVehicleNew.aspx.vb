''' <summary>
''' Completed by the designer partial class, which declares every form control.
''' </summary>
Public Class MTVehicleNew
    Inherits WelraVio.SysPageBase


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

End Class
