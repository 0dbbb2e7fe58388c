' Footer data for the grid: each ClsFooterRow wraps a list of field-name/value pairs. Its
' constructor replaces the initial empty list with the caller's list, so both refer to the same
' list object.
Option Explicit On

Imports System.Collections.Generic
Imports CalvoBex


Namespace CustomControls
Public Class ClsFooterRow
    Public m_lstFooterRowData As List(Of ClsFooterRowData) = New List(Of ClsFooterRowData)
    Public Sub New(lstFooterData As List(Of ClsFooterRowData))
        m_lstFooterRowData = lstFooterData
    End Sub
End Class

Public Class ClsFooterRowData
    Public FieldName As String = ""
    Public Value As String
    Public Sub New(strFieldName As String, strValue As String)
        FieldName = strFieldName
        Value = strValue
    End Sub
End Class
End Namespace
