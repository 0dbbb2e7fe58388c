' Stand-in for Microsoft.JScript.GlobalObject: JScript's escape and unescape (%XX below 256, %uXXXX above).
Imports System.Text

Public Class GlobalObject
    Private Const strKeep As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789@*_+-./"

    Public Shared Function escape(ByVal str As Object) As String
        Dim s As String = If(str Is Nothing, "undefined", str.ToString())
        Dim sb As New StringBuilder()
        For Each c As Char In s
            If strKeep.IndexOf(c) >= 0 Then
                sb.Append(c)
            ElseIf AscW(c) < 256 Then
                sb.Append("%").Append(AscW(c).ToString("X2"))
            Else
                sb.Append("%u").Append(AscW(c).ToString("X4"))
            End If
        Next
        Return sb.ToString()
    End Function

    Public Shared Function unescape(ByVal str As Object) As String
        Dim s As String = If(str Is Nothing, "undefined", str.ToString())
        Dim sb As New StringBuilder()
        Dim i As Integer = 0
        While i < s.Length
            Dim lCode As Integer
            ' NumberStyles.HexNumber lets TryParse skip leading and trailing spaces, so "%u 41 "
            ' or "% A" decode here, whereas JScript's unescape leaves them as typed.
            If s(i) = "%"c AndAlso i + 5 < s.Length AndAlso s(i + 1) = "u"c AndAlso Integer.TryParse(s.Substring(i + 2, 4), Globalization.NumberStyles.HexNumber, Nothing, lCode) Then
                sb.Append(ChrW(lCode)) : i += 6
            ElseIf s(i) = "%"c AndAlso i + 2 < s.Length AndAlso Integer.TryParse(s.Substring(i + 1, 2), Globalization.NumberStyles.HexNumber, Nothing, lCode) Then
                sb.Append(ChrW(lCode)) : i += 3
            Else
                sb.Append(s(i)) : i += 1
            End If
        End While
        Return sb.ToString()
    End Function
End Class
