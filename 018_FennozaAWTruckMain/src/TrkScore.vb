' Inherits its base class unchanged; both member regions are empty.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Public Class TrkScore
    Inherits Fennoza.AWTruckBase.TrkScore
#Region "Public method and function"

#End Region

#Region "Local Method and function"

#End Region
End Class
