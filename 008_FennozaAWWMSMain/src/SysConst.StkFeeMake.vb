Option Strict Off
Option Explicit On

' State names WMSOPStkFeeMake uses unqualified for its object status; they are the core
' SysObjStatusConstants states under the names that class gives them.
Partial Public Class SysConst
    Public Const SOS_NEW As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusInitial
    Public Const SOS_SAVED As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusSaved
    Public Const SOS_CHANGEED As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusModified
    Public Const SOS_DELETED As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusDeleted
End Class
