' Holds shared objects; G_objService must be set before any database call uses its connection.
Option Strict Off
Option Explicit On
Imports CalvoBex

Module modSysCommon

    Public G_objService As SysServer = Nothing
    Public G_Array As SysArray

End Module
