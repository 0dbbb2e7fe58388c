Option Strict Off
Option Explicit On

Imports CalvoBex

''' <summary>
''' 库位关系 (WMSLocationRel): WMSFunHandle.HandleInventByInItemDtl declares one and uses no member
''' of it, so the class holds nothing beyond the shared base.
''' </summary>
Public Class WMSLocationRel
    Inherits SysBaseCargo
End Class
