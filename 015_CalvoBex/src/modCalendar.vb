' Computes working hours and deadlines for a staff member from database calendar rows and a fixed
' daily hour limit. G_FC_CalWorkHours walks a span day by day and takes each day's hour value from
' one of two lookups. G_FC_GetCorrectWorkTime uses the general setting, which a same-date detail
' row overrides; when a time type is given, G_FC_GetCorrectWorkTimeWithType uses detail rows only.
' Both lookups query through G_FC_FillDataSet on the caller's connection. FC_GetEndDateTime and
' FC_GetDeadDate use no database and step whole days by m_dblHoursLimit.
Option Explicit On
Option Strict Off

Imports System.Data.SqlClient


Partial Public Module modCalendar

    ''' <summary>
    ''' Daily hour limit for FC_GetEndDateTime: smaller amounts are added directly, and larger ones
    ''' are stepped day by day at this rate.
    ''' </summary>
    Dim m_dblHoursLimit As Double = 8

#Region "私有函数"
    ''' <summary>
    ''' Returns 24 when there is no connection or no matching row. The newest B_Calendar row dated
    ''' on or before dtDate is used; it must belong to the company and either match the staff number
    ''' or contain the team number in its team field. That row supplies the value and a
    ''' time-definition key, and a B_CalendarDetail row for exactly that date and key then replaces
    ''' the value. On an exception it logs the SQL and returns the value reached so far.
    ''' </summary>
    Private Function G_FC_GetCorrectWorkTime(ByRef G_Connection As SqlConnection, ByVal dtDate As Date, ByVal lDepComNo As Integer, ByVal lUserNo As Integer, ByVal strUserTeamNo As String) As Double
        Dim dblInterval As Double = 24
        If Not DBSys_IsDBConnectNet(G_Connection) Then Return 24
        Dim SQLStr As String
        Dim dsTM As DataSet
        Try
            SQLStr = " Select Top 1 CLNCWorkTime,CLNCWorkTimeZone From B_Calendar" _
                   & " WHERE (CLNCDepCompanyNo = " & lDepComNo & ")" _
                   & " AND (CLNCStaffNo = " & lUserNo & " Or CLNCTeamNo Like '%' + @UserTeamNo + '%')" _
                   & "  And Convert(Datetime,CLNCDate) <= '" & Format(dtDate, "yyyy-MM-dd") & "'" _
                   & "  Order By CLNCDate DESC "
            ' A Nothing team number is sent as an empty string, so the LIKE pattern becomes '%%'
            ' and matches every non-null team value.
            dsTM = G_FC_FillDataSet(G_Connection, SQLStr, New SqlParameter("@UserTeamNo", If(strUserTeamNo, "")))

            Dim strWorkTimeZone As String
            If dsTM.Tables.Count > 0 Then
                If dsTM.Tables(0).Rows.Count > 0 Then
                    dblInterval = DBCvt_MyVal(dsTM.Tables(0).Rows(0)(0))
                    strWorkTimeZone = DBCvt_MyTrim(dsTM.Tables(0).Rows(0)(1))
                End If
            End If
 
            SQLStr = " Select CLNDCalendarNo,CLNDDepCompanyNo,CLNDStaffNo,CLNDTeamNo, CLNDWorkTime,CLNDWorkTimeZone,CLNDTimeDefNo From B_CalendarDetail" _
                   & " Where (CLNDTimeDefNo = @TimeDefNo) And (CLNDDepCompanyNo = " & lDepComNo & ")" _
                   & " AND (CLNDStaffNo = " & lUserNo & " OR CLNDTeamNo = @UserTeamNo) AND (CLNDDate = '" & Format(dtDate, "yyyy-MM-dd") & "')"
            ' Column 4 below is CLNDWorkTime. When the first query found no row, strWorkTimeZone
            ' is still Nothing and is sent as an empty string.
            dsTM = G_FC_FillDataSet(G_Connection, SQLStr, New SqlParameter("@TimeDefNo", If(strWorkTimeZone, "")), New SqlParameter("@UserTeamNo", If(strUserTeamNo, "")))
            If dsTM.Tables.Count > 0 Then
                If dsTM.Tables(0).Rows.Count > 0 Then
                    dblInterval = DBCvt_MyVal(dsTM.Tables(0).Rows(0)(4))
                End If
            End If
            G_FC_GetCorrectWorkTime = dblInterval
        Catch ex As Exception
            G_WriteDebug("G_FC_GetCorrectWorkTime", ex.Message & SQLStr)
            G_FC_GetCorrectWorkTime = dblInterval
        End Try
    End Function

    ''' <summary>
    ''' Same-date detail lookup for an explicit time type, with no fallback to B_Calendar. It
    ''' returns -1 for no connection, no matching row or an error, and G_FC_CalWorkHours skips days
    ''' with a negative value.
    ''' </summary>
    Private Function G_FC_GetCorrectWorkTimeWithType(ByRef G_Connection As SqlConnection, ByVal dtDate As Date, ByVal lDepComNo As Integer, ByVal lUserNo As Integer, ByVal strUserTeamNo As String, ByVal strTimeDefNo As String) As Double
        Dim dblInterval As Double = -1
        If Not DBSys_IsDBConnectNet(G_Connection) Then Return dblInterval
        Dim SQLStr As String
        Dim dsTM As DataSet
        Try
            Dim strWorkTimeZone As String

            SQLStr = " Select CLNDCalendarNo,CLNDDepCompanyNo,CLNDStaffNo,CLNDTeamNo, CLNDWorkTime,CLNDWorkTimeZone,CLNDTimeDefNo From B_CalendarDetail" _
                   & " Where (CLNDTimeDefNo = @TimeDefNo) And (CLNDDepCompanyNo = " & lDepComNo & ")" _
                   & " AND (CLNDStaffNo = " & lUserNo & " OR CLNDTeamNo = @UserTeamNo) AND (CLNDDate = '" & Format(dtDate, "yyyy-MM-dd") & "')"
            dsTM = G_FC_FillDataSet(G_Connection, SQLStr, New SqlParameter("@TimeDefNo", If(strTimeDefNo, "")), New SqlParameter("@UserTeamNo", If(strUserTeamNo, "")))
            If dsTM.Tables.Count > 0 Then
                If dsTM.Tables(0).Rows.Count > 0 Then
                    dblInterval = DBCvt_MyVal(dsTM.Tables(0).Rows(0)(4))
                End If
            End If
            G_FC_GetCorrectWorkTimeWithType = dblInterval
        Catch ex As Exception
            G_WriteDebug("G_FC_GetCorrectWorkTimeWithType", ex.Message & SQLStr)
            G_FC_GetCorrectWorkTimeWithType = -1
        End Try
    End Function

    ''' <summary>
    ''' Disposes the command and adapter but not the connection. SqlDataAdapter.Fill opens a closed
    ''' connection for the call and closes it again, and leaves an open one open.
    ''' </summary>
    Private Function G_FC_FillDataSet(ByVal G_Connection As SqlConnection, ByVal SQLStr As String, ByVal ParamArray params() As SqlParameter) As DataSet
        Dim ds As New DataSet
        Using cmd As New SqlCommand(SQLStr, G_Connection)
            cmd.Parameters.AddRange(params)
            Using da As New SqlDataAdapter(cmd)
                da.Fill(ds)
            End Using
        End Using
        Return ds
    End Function
#End Region

    ''' <summary>
    ''' 计算工作时间
    ''' </summary>
    ''' <param name="StartDate">起始日期</param>
    ''' <param name="EndDate">截止日期</param>
    ''' <param name="DepComNo"></param>
    ''' <param name="UserNo"></param>
    ''' <param name="UserTeamNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function G_FC_CalWorkHours(ByRef G_Connection As SqlConnection, ByVal StartDate As Date, ByVal EndDate As Date, ByVal DepComNo As Integer, ByVal UserNo As Integer, ByVal UserTeamNo As String, Optional ByVal TimeDefNo As String = "") As Double
        Dim dblInterval As Double = 0
        Dim dblHours As Double = 0
        Dim iTotalDays As Integer
        Dim iDay As Integer
        ' Spans that are zero or negative give 0. iTotalDays counts calendar dates crossed
        ' regardless of time of day: Monday 22:00 to Wednesday 06:00 gives 2.
        If EndDate <= StartDate Then Return 0
        iTotalDays = EndDate.Date.Subtract(StartDate.Date).Days

        ' An empty TimeDefNo uses the general lookup with its 24-hour default; otherwise days with
        ' no detail row for that type add nothing.
        If TimeDefNo.Length = 0 Then   '不选择类型的计算
            '如果开始日期和截止日期相同，直接求余数；否则需要分开时间求
            If DateDiff(DateInterval.DayOfYear, StartDate, EndDate) = 0 Then
                '获取最近的工作时间设置
                dblInterval = G_FC_GetCorrectWorkTime(G_Connection, StartDate, DepComNo, UserNo, UserTeamNo)
                ' Elapsed hours are taken modulo the day's value and rounded by CInt. For 09:00 to
                ' 17:30 with value 24 this gives 8.5 and then 8, since ties round to even; with
                ' value 8 it gives 0.5 and then 0.
                dblHours = (dblHours + EndDate.Subtract(StartDate).TotalHours) Mod dblInterval
                G_FC_CalWorkHours = CInt(dblHours)
            Else
                '第一天 - 短日期 获取最近的工作时间设置
                dblInterval = G_FC_GetCorrectWorkTime(G_Connection, StartDate, DepComNo, UserNo, UserTeamNo)
                dblHours = dblInterval + dblHours
                ' Start day: its value plus CalcTwoTimeHours from the start's HH:mm to 23:59.
                dblHours = CalcTwoTimeHours(Format(StartDate, "HH:mm"), "23:59", dblInterval) + dblHours
                For iDay = 1 To iTotalDays
                    StartDate = DateAdd(DateInterval.Day, 1, StartDate)
                    ' The value is fetched again for each day, so a settings change within the
                    ' span is picked up. The pass where DateDiff reports zero days to EndDate uses
                    ' EndDate's HH:mm as the bound, and earlier passes use the full 00:00 to 23:59
                    ' range.
                    dblInterval = G_FC_GetCorrectWorkTime(G_Connection, StartDate, DepComNo, UserNo, UserTeamNo)
                    dblHours = dblInterval + dblHours

                    If DateDiff(DateInterval.DayOfYear, StartDate, EndDate) = 0 Then
                        dblHours = CalcTwoTimeHours("00:00", Format(EndDate, "HH:mm"), dblInterval) + dblHours
                    Else
                        dblHours = CalcTwoTimeHours("00:00", "23:59", dblInterval) + dblHours
                    End If
                Next
                ' CInt rounds the sum to whole hours although the return type is Double.
                G_FC_CalWorkHours = CInt(dblHours)
            End If

        Else
            '如果开始日期和截止日期相同，直接求余数；否则需要分开时间求
            If DateDiff(DateInterval.DayOfYear, StartDate, EndDate) = 0 Then
                '获取最近的工作时间设置
                dblInterval = G_FC_GetCorrectWorkTimeWithType(G_Connection, StartDate, DepComNo, UserNo, UserTeamNo, TimeDefNo)
                ' A negative value means there is no detail row for this type on that date, and
                ' the result is 0.
                If dblInterval >= 0 Then
                    dblHours = (dblHours + EndDate.Subtract(StartDate).TotalHours) Mod dblInterval
                    G_FC_CalWorkHours = CInt(dblHours)
                Else
                    G_FC_CalWorkHours = 0
                End If
            Else
                '第一天 - 短日期 获取最近的工作时间设置
                dblInterval = G_FC_GetCorrectWorkTimeWithType(G_Connection, StartDate, DepComNo, UserNo, UserTeamNo, TimeDefNo)
                If dblInterval >= 0 Then
                    dblHours = dblInterval + dblHours
                    dblHours = CalcTwoTimeHours(Format(StartDate, "HH:mm"), "23:59", dblInterval) + dblHours
                End If

                For iDay = 1 To iTotalDays
                    StartDate = DateAdd(DateInterval.Day, 1, StartDate)
                    dblInterval = G_FC_GetCorrectWorkTimeWithType(G_Connection, StartDate, DepComNo, UserNo, UserTeamNo, TimeDefNo)
                    If dblInterval >= 0 Then
                        dblHours = dblInterval + dblHours

                        If DateDiff(DateInterval.DayOfYear, StartDate, EndDate) = 0 Then
                            dblHours = CalcTwoTimeHours("00:00", Format(EndDate, "HH:mm"), dblInterval) + dblHours
                        Else
                            dblHours = CalcTwoTimeHours("00:00", "23:59", dblInterval) + dblHours
                        End If
                    End If
                Next
                G_FC_CalWorkHours = CInt(dblHours)
            End If
        End If

    End Function
    ''' <summary>
    ''' 由起始时间给定工作时间(小时)求截止时间
    ''' </summary>
    ''' <param name="startTime">起始日期</param>
    ''' <param name="workHours">工作时间(小时)</param>
    ''' <example>FC_GetEndDateTime(systime().Now,2)</example>
    ''' <returns>返回截止日期</returns>
    ''' <remarks></remarks>
    Public Function FC_GetEndDateTime(ByVal startTime As DateTime, ByVal workHours As Double) As DateTime
        '由起始时间给定工作时间(小时)求截止时间
        Dim tempEndDate As DateTime
        Dim tempStartDate As DateTime
        Dim totalHours As Double = 0
        tempStartDate = startTime
        tempEndDate = tempStartDate.AddHours(workHours)
        ' Zero hours returns the start, and less than m_dblHoursLimit returns the start plus the
        ' hours exactly. Anything larger enters the loop, which always ends at midnight of some
        ' day.
        If workHours = 0 Then
            Return startTime
        ElseIf workHours < m_dblHoursLimit Then
            Return tempEndDate
        Else
            ' The first pass adds the limit minus the start hour, read from TimeSpan "hh" text and
            ' converted under Option Strict Off; later passes start at midnight and add the full
            ' limit. The loop ends once the total reaches workHours and the date reaches that of
            ' start plus workHours. Example: start 00:00 with 16 hours targets next day 16:00; the
            ' passes reach 8 then 16, and day three at 00:00 is returned.
            While totalHours < workHours Or tempStartDate.Date < tempEndDate.Date  '未达到限定工作时间或者未到截止日期当天，继续
                totalHours = totalHours + m_dblHoursLimit - tempStartDate.TimeOfDay.ToString("hh")
                tempStartDate = DateAdd(DateInterval.Day, 1, tempStartDate).Date
            End While
        End If
        Return tempStartDate
    End Function
    ''' <summary>
    ''' 由起始时间和截止时间求工作时间(小时)
    ''' </summary>
    ''' <param name="startTime">起始日期</param>
    ''' <param name="endTime">截止日期</param>
    ''' <example> FC_GetWorkHours(#1/2/2019#,TM_GetSysDateTime(),2)</example>
    ''' <returns>返回工作时间(小时)</returns>
    ''' <remarks></remarks>
    Public Function FC_GetWorkHours(ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal calendarNo As Integer) As Double
        '由起始时间和截止时间求工作时间(小时)
        Dim workHours As Double
        Dim tempStartDate As DateTime
        Dim tempEndtDate As DateTime
        Dim sysData As AwFoundation.AWDateTimeStructure
        Dim startData As AwFoundation.AWDateTimeStructure
        Dim endData As AwFoundation.AWDateTimeStructure
        sysData = TM_GetDateTimeStructure(Format(TM_GetSysDate, "yyyy-MM-dd"))
        startData = TM_GetDateTimeStructure(Format(startTime, "yyyy-MM-dd"))
        endData = TM_GetDateTimeStructure(Format(endTime, "yyyy-MM-dd"))
        '时间格式为  yyyy-mm-dd HH:mm
        tempStartDate = startTime
        tempEndtDate = endTime

        ' Raw elapsed hours, e.g. 24.5 for 09:00 to 09:30 the next day, converted for calendarNo
        ' by FC_ConvertWorkHoursByStandardType.
        workHours = tempEndtDate.Subtract(tempStartDate).TotalHours
        Return FC_ConvertWorkHoursByStandardType(workHours, calendarNo)
    End Function


    Public Function FC_IsWorkTime(ByVal dtCheckDate As Date, ByVal lBizType As Integer) As Boolean

    End Function

    Public Function FC_GetDeadDate(ByVal dtStartDate As DateTime, ByVal iDuration As Double, ByVal iType As Integer) As String
        Dim rDate As DateTime
        ' DBCvt_ShowDate formats the deadline as yyyy-MM-dd, so its time of day is dropped.
        rDate = FC_GetEndDateTime(dtStartDate, iDuration)
        Return DBCvt_ShowDate(rDate)
    End Function

End Module
