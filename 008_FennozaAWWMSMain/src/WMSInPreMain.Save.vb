Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

' SaveToDB stands in neither version of WMSInPreMain; it is written here from the class's own
' GetInsertSQL/GetUpdateSQL, SubSetFlowNo and status handling.
Partial Public Class WMSInPreMain

    ''' <summary>
    ''' 保存: a new record (or a new one already edited) gets its flow numbers and is inserted, an
    ''' edited loaded one is updated, an unchanged one is left as it is.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            Return False
        End If
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjNew
                SubSetFlowNo()
                lInPreMainID = G_objService.DB_GetInsertID(GetInsertSQL(), False)
                If lInPreMainID <= 0 Then
                    strErrorMsg = "新增数据错误!"
                    Return False
                End If
            Case SysObjStatusConstants.SysObjModified
                If Not G_objService.DB_ExecUpdateSQL(GetUpdateSQL(), False) Then
                    strErrorMsg = "更新数据错误!"
                    Return False
                End If
            Case SysObjStatusConstants.SysObjOriginal
                Return True
            Case Else
                strErrorMsg = "当前对象状态错误!"
                Return False
        End Select
        lObjStatus = SysObjStatusConstants.SysObjOriginal
        Return True
    End Function
End Class
