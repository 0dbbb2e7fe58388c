Imports CalvoBex
Imports AWSvcMain
Partial Public Class TMSOrderSpell
    Inherits WelraVio.SysPageBase
    Private strMainKey As String = ""
	Private oOrderBill As New SvcOrderBill
	Public strMsg As String = ""

    ''' <summary>
    ''' Page_Load is attached in the constructor instead of through a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub
End Class
