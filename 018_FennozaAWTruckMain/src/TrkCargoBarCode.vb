' Derives from the base TrkCargoBarCode class without adding members.
Imports Fennoza.CalvoBex.SysConst
Public Class TrkCargoBarCode
    Inherits Fennoza.AWTruckBase.TrkCargoBarCode

End Class
