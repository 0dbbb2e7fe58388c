' Two independent lookups turn an integer code into a display string: one gives a month label for
' 1 to 12, and the other gives a currency code for 0 to 15; neither keeps state, so they can be
' called in any order.
Imports CalvoBex
Imports LanleTec

Partial Public Class FinBalanceStatement
    Inherits SvcHBill
    Public Function GetFinpro(ByVal lnum As Integer) As String
        ' This empty default is also the result for any number outside 0 to 12, such as 13 or -1,
        ' so Case 0 only repeats it.
        GetFinpro = ""
        ' lNum is the lnum parameter, since Visual Basic names ignore case.
        Select Case lNum
            Case 0
                GetFinpro = ""
            Case 1
                GetFinpro = "1月"
            Case 2
                GetFinpro = "2月"
            Case 3
                GetFinpro = "3月"
            Case 4
                GetFinpro = "4月"
            Case 5
                GetFinpro = "5月"
            Case 6
                GetFinpro = "6月"
            Case 7
                GetFinpro = "7月"
            Case 8
                GetFinpro = "8月"
            Case 9
                GetFinpro = "9月"
            Case 10
                GetFinpro = "10月"
            Case 11
                GetFinpro = "11月"
            Case 12
                GetFinpro = "12月"
        End Select

    End Function

    Public Function GetCurr(ByVal lnum As Integer) As String
        ' This label survives only for codes outside 0 to 15, so 16 returns it while 0 returns
        ' RMB.
        GetCurr = "本位币"
        Select Case lNum
            Case 0
                GetCurr = "RMB"
            Case 1
                GetCurr = "USD"
            Case 2
                GetCurr = "HKD"
            Case 3
                GetCurr = "EUR"
            Case 4
                GetCurr = "JPY"
            Case 5
                GetCurr = "GBP"
            Case 6
                GetCurr = "AUD"
            Case 7
                GetCurr = "SGD"
            Case 8
                GetCurr = "TWD"
            Case 9
                GetCurr = "CHF"
            Case 10
                GetCurr = "SEK"
            Case 11
                GetCurr = "DKK"
            Case 12
                GetCurr = "CAD"
            Case 13
                GetCurr = "ZAR"
            Case 14
                GetCurr = "NZD"
            Case 15
                GetCurr = "NOK"
        End Select

    End Function


End Class
