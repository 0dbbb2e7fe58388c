' Builds a vehicle track for a map from the SysGPS rows of one driver within a time range, ordered
' by GPSTime, and leaves it in strArray as comma-separated entries
' ['longitude','latitude','Pxxx','speed','yyyy-MM-dd HH:mm:ss']. Under 300 rows every row is
' emitted; otherwise about 300 evenly spaced rows plus the last are sampled. GetGPSImage turns
' each Direction into a heading code.
Imports WelraVio
Imports ADODB
Imports CalvoBex
Imports RenveTor

Public Class GPSMapCarTrack
    Inherits SysPageBase
    Public strArray As String = "" '数组
    Public lFromType As Int32 = 0 '1=Excel 报表2=Word 表格=3=打印

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        m_bCheckLogin = True

    End Sub
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim m_Rst As New ADODB.Recordset
        Dim strDriver As String = G_objService.SB_MyTrim(Request("Driver"))
        Dim strMinTime As String = G_objService.SB_MyTrim(Request("MinTime"))
        Dim strMaxTime As String = G_objService.SB_MyTrim(Request("MaxTime"))
        lFromType = G_objService.SB_MyVal(Request("FromType"))

        ' Single quotes in each request value are doubled to keep it inside its literal; both time
        ' bounds are inclusive.
        Dim strSql As String = "Select * from SysGPS Where Driver='" & Replace(strDriver, "'", "''") & "' and GPSTime>='" & Replace(strMinTime, "'", "''") & "' and GPSTime<='" & Replace(strMaxTime, "'", "''") & "' Order By GPSTime"
        G_objService.DB_GetRecordSet(m_Rst, strSql, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        ' The static cursor requested above makes RecordCount the real row count that this branch
        ' relies on.
        If m_Rst.RecordCount < 300 Then
            For i As Integer = 0 To m_Rst.RecordCount - 1
                strArray = strArray & "['" & G_objService.SB_MyTrim(m_Rst.Fields("Longitude").Value) & "','" & G_objService.SB_MyTrim(m_Rst.Fields("Latitude").Value) & "','" & GetGPSImage(CInt(G_objService.SB_MyVal(m_Rst.Fields("Direction").Value))) & "','" & G_objService.SB_MyTrim(m_Rst.Fields("Speed").Value) & "','" & Format(m_Rst.Fields("GPSTime").Value, "yyyy-MM-dd HH:mm:ss") & "'],"
                m_Rst.MoveNext()
            Next i
        Else
            Dim iPercent As Double '不小于1采用1 
            Dim i As Int32
            Dim dA As Double
            Dim iB As Int32
            Dim iLast As Int32 = 0 '小于1的话再累计
            Dim iTotal As Int32 = 0
            Dim iNext As Int32 = 0
            iTotal = 0 '将大于等于300条的分在300条中
            ' With 600 rows the step is 2, so pass i targets row round(2*i) and rows 0, 2, 4 … 598
            ' are emitted.
            iPercent = m_Rst.RecordCount / 300
            For i = 0 To 299
                dA = iPercent * i  '相减大于1是产生截取点
                iTotal = Math.Round(dA, 0)
                iNext = iTotal - iLast
                ' Pass 0 emits the first row without moving; later passes emit only when the
                ' rounded target has moved past the last emitted row, so no row repeats.
                If iNext >= 1 OrElse i = 0 Then
                    For k As Int32 = 0 To iNext - 1 '数据定位，中间间隔都不要
                        ' Keeps the cursor from moving past the last record.
                        If (iTotal + k) < m_Rst.RecordCount Then m_Rst.MoveNext()
                    Next
                    strArray = strArray & "['" & G_objService.SB_MyTrim(m_Rst.Fields("Longitude").Value) & "','" & G_objService.SB_MyTrim(m_Rst.Fields("Latitude").Value) & "','" & GetGPSImage(CInt(G_objService.SB_MyVal(m_Rst.Fields("Direction").Value))) & "','" & G_objService.SB_MyTrim(m_Rst.Fields("Speed").Value) & "','" & Format(m_Rst.Fields("GPSTime").Value, "yyyy-MM-dd HH:mm:ss") & "'],"
                    iLast = iTotal
                End If
            Next
            ' Sampled targets stop short of the end (598 of 600 above), so the final record is
            ' appended separately.
            If iTotal < m_Rst.RecordCount Then '最后一个必须要定位上的点，IE下显示正确
                m_Rst.MoveLast()
                strArray = strArray & "['" & G_objService.SB_MyTrim(m_Rst.Fields("Longitude").Value) & "','" & G_objService.SB_MyTrim(m_Rst.Fields("Latitude").Value) & "','" & GetGPSImage(CInt(G_objService.SB_MyVal(m_Rst.Fields("Direction").Value))) & "','" & G_objService.SB_MyTrim(m_Rst.Fields("Speed").Value) & "','" & Format(m_Rst.Fields("GPSTime").Value, "yyyy-MM-dd HH:mm:ss") & "'],"
            End If
        End If

        m_Rst.Close()

        If strArray.Length > 0 Then
            ' Skipped when no rows were found, which would otherwise give Left a negative length.
            strArray = Microsoft.VisualBasic.Left(strArray, strArray.Length - 1) '去掉之后那个点
        End If
    End Sub
    ''' <summary>
    ''' Maps degrees to one of eight 45-degree sectors: 100 gives P090, while 21, 338, 360 or a
    ''' negative value fall through to P000.
    ''' </summary>
    Private Function GetGPSImage(ByVal lDirect As Int32) As String
        If lDirect >= 22 And lDirect < 67 Then '= 45 '东北
            Return "P045"
        ElseIf lDirect >= 67 And lDirect < 112 Then ' = 90  '东
            Return "P090"
        ElseIf lDirect >= 112 And lDirect < 157 Then ' = 135 '东南
            Return "P135"
        ElseIf lDirect >= 157 And lDirect < 203 Then ' = 180 '南
            Return "P180"
        ElseIf lDirect >= 203 And lDirect < 248 Then ' = 225 '西南
            Return "P225"
        ElseIf lDirect >= 248 And lDirect < 294 Then '= 270  '西
            Return "P270"
        ElseIf lDirect >= 294 And lDirect < 338 Then ' = 315 '西北
            Return "P315"
        Else
            Return "P000" '北
        End If
    End Function

End Class
