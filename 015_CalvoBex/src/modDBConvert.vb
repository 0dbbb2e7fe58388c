' Converts database values to plain strings, numbers and dates with fixed fallbacks, and
' normalizes free-form time text to HH:mm:ss. DBNull maps to an empty string, 0 or 1900-01-01, and
' failed number or date conversions give 0 or 1900-01-01. DBCvt_ShowDate turns that date back into
' an empty string for display.
Option Compare Text
Option Explicit On
Option Strict Off

Imports Microsoft.Win32
Imports System.Math
Imports System.Security.Cryptography
Module modDBConvert


    Public Function DBCvt_MyTrim(ByVal oValue As Object) As String
        If IsDBNull(oValue) Then
            DBCvt_MyTrim = ""
        Else
            DBCvt_MyTrim = Trim(CStr(oValue))
        End If
    End Function

    Public Function DBCvt_MyVal(ByVal oValue As Object) As Double
        Try
            If IsDBNull(oValue) Then
                DBCvt_MyVal = 0
            Else
                ' Val reads only the leading numeric part, so "12.5h" gives 12.5 and "abc" gives
                ' 0.
                DBCvt_MyVal = Val(oValue)
            End If
        Catch ex As Exception
            DBCvt_MyVal = 0
        End Try

    End Function

    Public Function DBCvt_MyDate(ByVal oValue As Object) As Date
        Try
            If IsDBNull(oValue) Then
                DBCvt_MyDate = CType("1900-01-01", Date)
                Exit Function
            End If
            DBCvt_MyDate = Convert.ToDateTime(oValue)
        Catch ex As Exception
            DBCvt_MyDate = CType("1900-01-01", Date)
        End Try

    End Function

    ''' <summary>
    ''' 显示时间格式化
    ''' </summary>
    ''' <param name="dtDate">需要格式化的时间</param>
    ''' <returns>返回规定格式的时间</returns>
    ''' <remarks>如果是1900-01-01则返回空值</remarks>
    Public Function DBCvt_ShowDate(ByVal dtDate As Date) As String
        Dim strTmp As String = ""
        ' Only dates more than one day after 1900-01-01 are shown; that date and the next day both
        ' produce an empty string.
        If DateDiff(DateInterval.Day, CType("1900-01-01", Date), dtDate) > 1 Then
            strTmp = Format(dtDate, "yyyy-MM-dd")
        End If
        Return strTmp

    End Function

    Public Function DBCvt_StrToDateTime(ByVal strTime As String, Optional ByVal lType As Integer = 0) As String
        '将时间转换为时间串00:00:00
        Dim rString As String
        '将时间转换为时间串00:00:00
        On Error GoTo L0
        ' Any error raised inside the parser jumps to L0 and yields "00:00:00".
        Return DBSubCvtStrToTime(strTime)
L0:
        Return "00:00:00"
    End Function
    Private Function DBSubCvtStrToTime(ByVal strTime As String) As String
        Dim strTemp As String, lHour As Integer, lMinute As Integer, lSecond As Integer, arrResult() As String
        strTemp = ""
        lHour = 0
        lMinute = 0
        lSecond = 0
        strTime = Trim(strTime)
        ' With colons, the count FC_SeperateGetCount reports decides whether the first one, two or
        ' three items are read as hour, minute and second. Without colons, up to two characters
        ' are hours and three or four are HH then minutes. Longer text is read as HH, mm and the
        ' rest as seconds.
        If InStr(strTime, ":") > 0 Then
            Select Case FC_SeperateGetCount(strTime, ":")
                Case 1
                    lHour = DBCvt_MyVal(FC_SeperateGetItem(strTime, 1, ":"))
                Case 2
                    lHour = DBCvt_MyVal(FC_SeperateGetItem(strTime, 1, ":"))
                    lMinute = DBCvt_MyVal(FC_SeperateGetItem(strTime, 2, ":"))
                Case Is >= 3
                    lHour = DBCvt_MyVal(FC_SeperateGetItem(strTime, 1, ":"))
                    lMinute = DBCvt_MyVal(FC_SeperateGetItem(strTime, 2, ":"))
                    lSecond = DBCvt_MyVal(FC_SeperateGetItem(strTime, 3, ":"))
            End Select
        Else
            '报时方式为 HH  HHmm
            If strTime.Length <= 2 Then lHour = DBCvt_MyVal(strTime)
            ' "0930" gives 09:30:00 and "093015" gives 09:30:15.
            If strTime.Length > 2 And strTime.Length <= 4 Then
                lHour = DBCvt_MyVal(Left(strTime, 2))
                lMinute = DBCvt_MyVal(Right(strTime, strTime.Length - 2))
            End If
            If strTime.Length > 4 Then
                lHour = DBCvt_MyVal(Left(strTime, 2))
                lMinute = DBCvt_MyVal(Mid(strTime, 3, 2))
                lSecond = DBCvt_MyVal(Right(strTime, strTime.Length - 4))
            End If
        End If

        ' Each part out of range becomes 00 on its own, so "2510" gives 00:10:00.
        If lHour >= 0 And lHour < 24 Then
            strTemp = Format(lHour, "00:")
        Else
            strTemp = "00:"
        End If
        If lMinute >= 0 And lMinute < 60 Then
            strTemp = strTemp & Format(lMinute, "00:")
        Else
            strTemp = strTemp & "00:"
        End If
        If lSecond >= 0 And lSecond < 60 Then
            strTemp = strTemp & Format(lSecond, "00")
        Else
            strTemp = strTemp & "00"
        End If

        Return strTemp
    End Function
End Module
