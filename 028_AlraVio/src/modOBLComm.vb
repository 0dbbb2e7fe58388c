' Builds the text records of a colon-separated message format: Get00 makes the opening "00" record
' and Get99 the closing "99" record with a count. Each record ends with an apostrophe and a line
' break. The shared helpers convert between half-width and full-width characters and count how
' often one string occurs in another.
Option Explicit On 

Module modOBLComm
#Region "01-09 CI Reference Group"

    Function Get00(ByVal lType As Integer, ByVal strType As String, ByVal strTypeDes As String) As String

        Dim sMessage As String

        ' The record is "00", the two type values and the fixed fields "9", "SNDRCD" and "RCVRCD",
        ' with a trailing empty field before the terminator.
        sMessage = "00:" & strType & ":" & strTypeDes

        '打印公司开票信息
        sMessage = sMessage & ":9:SNDRCD:RCVRCD:"
        sMessage = sMessage & "'"

        Return sMessage & vbNewLine

    End Function
    Function Get99(ByVal lCount As Integer) As String

        Dim sMessage As String

        sMessage = "99:" & lCount.ToString & "'"

        ' Two line breaks follow the trailer, so a blank line separates this message from anything
        ' appended after it.
        Return sMessage & vbNewLine & vbNewLine

    End Function
#End Region

#Region "公共函数"

    Public Function ToFullWidth(input As String) As String
        '半角转全角：
        Dim c As Char() = input.ToCharArray()
        For i As Integer = 0 To c.Length - 1
            ' A space maps to the ideographic space, which lies outside the shifted range below.
            If (c(i) = CChar(" ")) Then
                c(i) = "　"

            ElseIf (AscW(c(i)) > 32 AndAlso AscW(c(i)) < 127) Then
                ' Printable ASCII 33 to 126 moves up by 65248 (0xFEE0) into the full-width forms
                ' block, e.g. "A" (65) becomes 65313 (U+FF21).
                c(i) = ChrW(AscW(c(i)) + 65248)

            End If
        Next
        Return New [String](c)
    End Function
    Public Function ToHalfWidth(input As String) As String
        '全角转半角：
        Dim c As Char() = input.ToCharArray()
        For i As Integer = 0 To c.Length - 1

            If (c(i) = CChar("　")) Then

                c(i) = " "
            ElseIf (AscW(c(i)) > &HFF00 AndAlso AscW(c(i)) < &HFF5F) Then

                c(i) = ChrW(AscW(c(i)) - 65248)
            End If
        Next
        Return New [String](c)
    End Function
    Public Function Cnt(ByVal s1 As String, ByVal s2 As String) As Long
        Dim i As Integer
        Dim t As Long
        i = 1
        t = 0
        i = InStr(i, s1, s2)
        While (i <> 0)
            t = t + 1
            ' The search restarts one character past the last match, so overlapping matches are
            ' counted: Cnt("aaa", "aa") returns 2.
            i = i + 1
            i = InStr(i, s1, s2)
        End While
        Cnt = t

    End Function

#End Region

#Region "公共日志解析"
#End Region
End Module
