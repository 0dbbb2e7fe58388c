' Date and time helpers. They split a date string into its parts, clamp the hour difference
' between two clock times, return the current system time and convert elapsed hours into standard
' working hours. The functions do not depend on each other.
Option Explicit On
Option Strict Off

Namespace AwFoundation
    ''' <summary>
    ''' 日期结构: 年/月/日/星期
    ''' </summary>
    Public Structure AWDateTimeStructure
        Dim Year As Integer
        Dim Month As Integer
        Dim Day As Integer
        Dim DayOfWeek As Integer
    End Structure
End Namespace

Partial Public Module modCalendar

    ''' <summary>
    ''' 两个时间(HH:mm)之间的小时数，不超过当天的工作时间 dblInterval
    ''' </summary>
    Public Function CalcTwoTimeHours(ByVal strStartTime As String, ByVal strEndTime As String, ByVal dblInterval As Double) As Double
        Dim dblHours As Double
        ' TimeSpan.Parse throws on text it cannot read, such as "8h".
        dblHours = TimeSpan.Parse(strEndTime).Subtract(TimeSpan.Parse(strStartTime)).TotalHours
        If dblHours < 0 Then dblHours = 0
        ' Example: "08:30" to "17:00" is 8.5 hours, which becomes 8 when dblInterval is 8. An end
        ' before the start gives 0.
        If dblHours > dblInterval Then dblHours = dblInterval
        Return dblHours
    End Function

    ''' <summary>
    ''' 把日期字符串(yyyy-MM-dd)拆成日期结构
    ''' </summary>
    Public Function TM_GetDateTimeStructure(ByVal strDate As String) As AwFoundation.AWDateTimeStructure
        Dim dtDate As Date = DBCvt_MyDate(strDate)
        Dim tpDate As AwFoundation.AWDateTimeStructure
        tpDate.Year = dtDate.Year
        tpDate.Month = dtDate.Month
        tpDate.Day = dtDate.Day
        ' Stored as the .NET DayOfWeek number, from Sunday 0 to Saturday 6.
        tpDate.DayOfWeek = dtDate.DayOfWeek
        Return tpDate
    End Function

    ''' <summary>
    ''' 系统日期(本机时钟,与流水号一致)
    ''' </summary>
    Public Function TM_GetSysDate() As Date
        Return Now
    End Function

    ''' <summary>
    ''' 按标准工时换算: 日历编号大于0时, 每24小时按 m_dblHoursLimit 小时计, 余数最多计 m_dblHoursLimit
    ''' </summary>
    Public Function FC_ConvertWorkHoursByStandardType(ByVal dblHours As Double, ByVal lCalendarNo As Integer) As Double
        If lCalendarNo <= 0 Or dblHours <= 0 Then Return dblHours
        Dim lDays As Integer = Int(dblHours / 24)
        ' Example with m_dblHoursLimit 8: 50 hours is 2 days (16) plus min(2, 8), giving 18; 30
        ' hours is 8 plus min(6, 8), giving 14. Int rounds down, so 23.9 hours counts as 0 days.
        Return lDays * m_dblHoursLimit + Math.Min(dblHours - lDays * 24, m_dblHoursLimit)
    End Function

End Module
