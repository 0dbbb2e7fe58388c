' Maps currency type numbers to Chinese currency names and formats dates for invoice output.
Imports CalvoBex
Imports AWSysPrevlige
Imports AWSvcMain
Imports System.XML
Imports DorneZo
Imports LanleTec
Imports AWFinMain


Module modSvcInvoice
    '转换货币符号
    Private Function ConvertCurrCHN(ByVal lCurrType As Integer) As String
        ' Codes 0 to 4 each have a name. Any other code, negative ones included, gives an empty
        ' string.
        Select Case lCurrType
            Case 0
                ConvertCurrCHN = "人民币"
            Case 1
                ConvertCurrCHN = "美元"
            Case 2
                ConvertCurrCHN = "港币"
            Case 3
                ConvertCurrCHN = "欧元"
            Case 4
                ConvertCurrCHN = "日元"
            Case Else
                ConvertCurrCHN = ""
        End Select
    End Function

    Public Function getdate(ByVal times As DateTime) As String
        ' Matches getdate in modSvcHBillSea: the compared value prints as empty text, anything
        ' else as its date plus a space.
        If times <> CDate("1900-01-01") Then
            Dim strDate As String = Format(times, "yyyy-MM-dd ")
            Return strDate
        Else
            Return ""
        End If
    End Function
End Module
