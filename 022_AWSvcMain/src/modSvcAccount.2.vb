' Works out when an account object's payment falls due. AccGetObjectPayDay reads the object's cut
' day, pay day and month offset from MTObject, and GetDay turns each stored day number into a
' valid day of the target month.
Option Strict Off
Option Explicit On

Imports ADODB

Module modSvcAccount
    Public Function AccGetObjectPayDay(ByVal G_objService As CalvoBex.SysServer, ByVal strObjectNo As String, ByVal dtOpDate As Date) As Date
        Dim rsObject As ADODB.Recordset
        Dim dtLastCutDate, dtLastPayDay As Date
        dtLastPayDay = CDate("1900-01-01")
        Dim strSql As String = "Select AccPayMonType,AccCutDay,AccPayDay From MTObject Where (ObjectNo='" & Replace(strObjectNo, "'", "''") & "')"
        rsObject = G_objService.DB_ExecSelectSQL(strSql, False)
        ' With no object row, or with a pay day of 0 or less, the initial sentinel date is
        ' returned unchanged.
        If rsObject.EOF = False Then
            If G_objService.SB_MyVal(rsObject.Fields("AccPayDay").Value) > 0 Then
                If G_objService.SB_MyVal(rsObject.Fields("AccPayMonType").Value) = 0 Then
                    dtLastCutDate = dtOpDate
                    dtLastCutDate = CDate(Year(dtLastCutDate) & "-" & Month(dtLastCutDate) & "-" & GetDay(Year(dtLastCutDate), Month(dtLastCutDate), G_objService.SB_MyVal(rsObject.Fields("AccCutDay").Value)))
                    dtLastPayDay = dtOpDate
                    ' Type 0 pays in the operation month, but an operation date later than that
                    ' month's cut day moves payment one month on.
                    If DateDiff("d", dtOpDate, dtLastCutDate) < 0 Then dtLastPayDay = DateAdd("m", 1, dtLastPayDay)
                    dtLastPayDay = CDate(Year(dtLastPayDay) & "-" & Month(dtLastPayDay) & "-" & GetDay(Year(dtLastPayDay), Month(dtLastPayDay), G_objService.SB_MyVal(rsObject.Fields("AccPayDay").Value)))
                Else
                    dtLastCutDate = dtOpDate
                    dtLastCutDate = CDate(Year(dtLastCutDate) & "-" & Month(dtLastCutDate) & "-" & GetDay(Year(dtLastCutDate), Month(dtLastCutDate), G_objService.SB_MyVal(rsObject.Fields("AccCutDay").Value)))
                    ' A nonzero AccPayMonType counts months after the operation date, plus one
                    ' more when the cut day has passed. For example, type 1 with cut day 25 and
                    ' pay day 10, operating on the 28th, gives the 10th two months later.
                    dtLastPayDay = DateAdd("m", G_objService.SB_MyVal(rsObject.Fields("AccPayMonType").Value), dtOpDate)
                    If DateDiff("d", dtOpDate, dtLastCutDate) < 0 Then dtLastPayDay = DateAdd("m", 1, dtLastPayDay)
                    dtLastPayDay = CDate(Year(dtLastPayDay) & "-" & Month(dtLastPayDay) & "-" & GetDay(Year(dtLastPayDay), Month(dtLastPayDay), G_objService.SB_MyVal(rsObject.Fields("AccPayDay").Value)))
                End If
            End If
        End If
        AccGetObjectPayDay = dtLastPayDay
    End Function

    ''' <summary>
    ''' A day of 0 becomes 1. Any day of 30 or above always means month end, while 29 is cut to
    ''' month end only in a 28-day February.
    ''' </summary>
    Private Function GetDay(ByVal lYear As Long, ByVal lMon As Long, ByVal lDay As Long) As Long
        If lDay = 0 Then lDay = 1
        Dim dtNew As Date

        '取月底
        If lDay >= 29 Then
            dtNew = CDate(Trim(lYear) & "-" & Trim(lMon) & "-01")
            dtNew = DateAdd("m", 1, dtNew)
            dtNew = DateAdd("d", -1, dtNew)
            If lDay >= 30 Or lDay > Day(dtNew) Then lDay = Day(dtNew)
        End If
        GetDay = lDay
    End Function

End Module
