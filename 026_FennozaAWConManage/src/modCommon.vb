' Holds the shared service object that every ConMTConUse database call uses.
Option Strict Off
Option Explicit On

Module modCommon
	Public G_objService As CalvoBex.SysServer
End Module
