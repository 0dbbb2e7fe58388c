' Inherits the base stock barcode class unchanged and adds no members of its own.
Imports Fennoza.CalvoBex.SysConst
Imports ADODB
Imports System.Timers


Public Class TrkStockBarCode
    Inherits AWTruckBase.TrkStockBarCode

End Class
