' Adds a read-only ErrorMessage over the private strErrorMsg field to the inherited
' LanleTec.WMSInPreItem class.
Imports System.Data.SqlClient
Imports CalvoBex
Imports AWTruckMain

Public Class WMSInPreItem
    Inherits LanleTec.WMSInPreItem
    Private strErrorMsg As String

    ''' <summary>
    ''' 获取错误状态
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

End Class
