' Works out the date an object's bill is issued from three settings on its MTObject row: a cut
' day, an issue day and a month offset. AccGetObjectPayDay compares the operation date with that
' month's cut day to pick the issue month. GetDay turns each configured day into a valid day of
' the chosen month before the date is rebuilt from year, month and day text.
Option Strict Off
Option Explicit On
Imports ADODB
Imports CalvoBex.SysBaseCargo
Imports CalvoBex

Module modSvcAccount

    '计算账单的开账日
    Public Function AccGetObjectPayDay(ByVal G_objService As SysServer, ByVal strObjectNo As String, ByVal dtOpDate As Date) As Date

        Dim rsTemp As Recordset
        Dim sSql As String
        Dim dtPayTemp As Date
        Dim dtCutTemp As Date
        Dim dtReturn As Date = CDate("1900-01-01")

        ' One row per object is expected; if none is found, or AccPayDay is 0 or less, the
        ' function returns 1900-01-01 as its no-date value.
        sSql = "Select AccPayMonType,AccCutDay,AccPayDay From MTObject Where (ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "')"
        rsTemp = G_objService.DB_ExecSelectSQL(sSql, False)
        '找到当前年月的结账日、开账日
        If Not rsTemp.EOF Then
            If G_objService.SB_MyVal(rsTemp.Fields("AccPayDay").Value) > 0 Then
                ' An offset of 0 puts the issue date in the operation month or the next one.
                ' Example: operation date 2024-03-20, cut day 15, issue day 25. The cut date
                ' 2024-03-15 is before the operation date, so the month moves to April and the
                ' result is 2024-04-25. On 2024-03-10 the result would be 2024-03-25.
                If G_objService.SB_MyVal(rsTemp.Fields("AccPayMonType").Value) = 0 Then
                    dtPayTemp = dtOpDate
                    dtCutTemp = CDate(Year(dtPayTemp) & "-" & Month(dtPayTemp) & "-" & GetDay(Year(dtPayTemp), Month(dtPayTemp), G_objService.SB_MyVal(rsTemp.Fields("AccCutDay").Value)))
                    ' A negative DateDiff in days means the operation date is already past this
                    ' month's cut day.
                    If DateDiff("d", dtOpDate, dtCutTemp) < 0 Then
                        dtPayTemp = DateAdd("m", 1, dtPayTemp)
                    End If
                    dtReturn = CDate(Year(dtPayTemp) & "-" & Month(dtPayTemp) & "-" & GetDay(Year(dtPayTemp), Month(dtPayTemp), G_objService.SB_MyVal(rsTemp.Fields("AccPayDay").Value)))
                Else
                    ' A nonzero offset first adds that many months. Example: offset 2, operation
                    ' date 2024-03-20, cut day 15, issue day 10. The date becomes 2024-05-20, then
                    ' 2024-06-20 because it is past the cut day, and finally the day is replaced
                    ' to give 2024-06-10.
                    dtReturn = DateAdd("m", G_objService.SB_MyVal(rsTemp.Fields("AccPayMonType").Value), dtOpDate)
                    dtPayTemp = dtOpDate
                    ' The cut day is judged against the operation month, not the shifted month.
                    dtCutTemp = CDate(Year(dtPayTemp) & "-" & Month(dtPayTemp) & "-" & GetDay(Year(dtPayTemp), Month(dtPayTemp), G_objService.SB_MyVal(rsTemp.Fields("AccCutDay").Value)))
                    If DateDiff("d", dtOpDate, dtCutTemp) < 0 Then
                        dtReturn = DateAdd("m", 1, dtReturn)
                    End If
                    dtReturn = CDate(Year(dtReturn) & "-" & Month(dtReturn) & "-" & GetDay(Year(dtReturn), Month(dtReturn), G_objService.SB_MyVal(rsTemp.Fields("AccPayDay").Value)))
                End If
            End If
        End If
        AccGetObjectPayDay = dtReturn
    End Function

    ''' <summary>
    ''' Makes a configured day usable as a day of the month: 0 becomes 1, and 30 or more, or a day past
    ''' the month's end, becomes the month's last day, so 30 in January gives 31 and 31 in February 2024 gives 29.
    ''' </summary>
    Private Function GetDay(ByVal lYear As Long, _
                            ByVal lMon As Long, _
                            ByVal lDay As Long) As Long

        Dim dtotmp As Date

        If lDay = 0 Then lDay = 1

        If lDay >= 29 Then
            ' The first of the month plus one month, minus one day, gives the month's last day:
            ' for example 2024-02-01 becomes 2024-03-01 and then 2024-02-29.
            dtotmp = CDate(Trim(lYear) & "-" & Trim(lMon) & "-01")
            dtotmp = DateAdd("m", 1, dtotmp)
            dtotmp = DateAdd("d", -1, dtotmp)
            If lDay >= 30 Or lDay > Microsoft.VisualBasic.Day(dtotmp) Then lDay = Microsoft.VisualBasic.Day(dtotmp)
        End If
        GetDay = lDay
    End Function
End Module
