' Derives from the base TrkCarVerify class without adding members.
Imports Fennoza.AWTruckBase
Public Class TrkCarVerify
    Inherits Fennoza.AWTruckBase.TrkCarVerify


End Class
