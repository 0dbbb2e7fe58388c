' Checks a flight row before it is saved. It rejects a voyage type already used on the same order
' bill and requires the order's first row to have type 0. The result is a Boolean, and the reason
' for a rejection is left in ErrorMessage.
Imports CalvoBex
Imports System.Math
Imports LanleTec
Public Class SvcOrderFlightInfo
    Inherits LanleTec.SvcOrderFlightInfo
    Private strErrorMsg As String

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Function ISVType(ByVal OBID As Integer, ByVal VoyageType As Integer, ByVal FIID As Integer) As Boolean
        ' An FIID of zero means a new row. Any other value is an existing row being edited, and
        ' that row is excluded from its own duplicate check.
        If FIID = 0 Then
            Dim ss As String
            ss = "select VoyageType from SvcOrderFlightInfo where orderBillID =" & OBID & " and VoyageType =" & VoyageType
            Dim st As DataTable
            st = G_objService.DB_ExecSelectSQLTable(ss, False)
            ' If the query returns Nothing, every check in this branch is skipped and the method
            ' returns True.
            If Not st Is Nothing Then
                If st.Rows.Count > 0 Then
                    strErrorMsg = "航程类型重复，请重新添加!"
                    Return False
                End If

                Dim sw As String = "select VoyageType from SvcOrderFlightInfo where orderBillID =" & OBID

                Dim ssw As DataTable

                ssw = G_objService.DB_ExecSelectSQLTable(sw, False)
                ' The order has no flight rows yet, so the row being added must have VoyageType 0.
                If ssw.Rows.Count = 0 Then
                    If Not VoyageType = 0 Then
                        strErrorMsg = "首程类型需为一程请修改好后在进行添加!"
                        Return False
                    End If
                End If
            End If
        Else
            Dim ss As String = "select VoyageType from SvcOrderFlightInfo where orderBillID =" & OBID & " and VoyageType =" & VoyageType & " and flightInfoID <> " & FIID & " "
            Dim st As DataTable
            st = G_objService.DB_ExecSelectSQLTable(ss, False)
            If Not st Is Nothing Then
                If st.Rows.Count > 0 Then
                    strErrorMsg = "航程类型重复，请重新添加!"
                    Return False
                End If
            End If
        End If
        Return True
    End Function

End Class
