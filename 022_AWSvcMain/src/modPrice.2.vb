' Builds a fee group key from a prefix chosen by lType (0 Pri, 1 Con, 2 Dis, 3 DCn) followed by
' lID, so type 2 with ID 15 gives Dis15; other types give just the number.
Option Strict Off
Option Explicit On

Imports ADODB

Module modPrice
    Public Function GetFeeGroupNo(ByVal lType As Integer, ByVal lID As Integer) As String
        Dim strGroupNo As String = ""
        Select Case lType
            Case 0
                strGroupNo = "Pri"
            Case 1
                strGroupNo = "Con"
            Case 2
                strGroupNo = "Dis"
            Case 3
                strGroupNo = "DCn"
        End Select
        GetFeeGroupNo = strGroupNo & lID
    End Function

End Module
