Option Explicit On
Option Strict On
Imports CalvoBex
Imports AlleVel

Imports Fennoza
Imports Fennoza.AWTruckMain
Partial Class TMSSubCarCapacity
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' These are public fields, so the page markup can reach the car bill and container type
    ''' objects.
    ''' </summary>
    Public oCarBill As New TrkCarBill
    Public oCarType As New AWSvcMain.MTContainerType

    ''' <summary>
    ''' The constructor attaches Page_Load to the Load event.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

End Class
