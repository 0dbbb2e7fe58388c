' Builds numbered codes from a SysFlowNo row chosen by index. GetFlowNo reads the row into a
' tpFlowNo, advances its counter, writes the new counter and timestamp back, then joins up to ten
' item strings. GetNextFlowNo decides whether the counter continues by StepCount or restarts at
' the adjusted start value, by checking whether the last use fell in the same day, month or year
' as now. ProcBackFlowNo can wrap the counter once it outgrows the padded width. GetItemValue
' turns each item code into a constant, date part, padded counter, user field or system setting,
' and the stored counter always runs one ahead of the printed number.
Option Strict Off
Option Explicit On

Imports ADODB

Module ModFlowNo
    ''' <summary>
    ''' Holds one SysFlowNo row in memory. After GetFlowNo, CurrentCount holds the printed value,
    ''' one below what is stored, and StartCount holds the value already raised by ProcGetInitCount.
    ''' </summary>
    Private Structure tpFlowNo
        Dim FlowNoIndex As Integer ''流水号索引
        Dim ConstHead1 As String '' '常量1
        Dim ConstHead2 As String '' '常量2
        Dim ConstHead3 As String '' '常量3
        Dim FlowNoLength As Integer ''流水号长度
        Dim Description As String '' 描述
        Dim IntervalType As Integer ' 间隔类型
        Dim SetDate As Date ' 生成时间
        Dim DateFormatType As Integer ' 日期格式
        Dim LatestDate As Date ' 最后计算日期
        Dim CurrentCount As Integer ' 当前阶段值
        Dim FlowIndex1 As Integer ' 流水号项目1
        Dim FlowIndex2 As Integer ' 流水号项目2
        Dim FlowIndex3 As Integer ' 流水号项目3
        Dim FlowIndex4 As Integer ' 流水号项目4
        Dim FlowIndex5 As Integer ' 流水号项目5
        Dim FlowIndex6 As Integer ' 流水号项目6
        Dim FlowIndex7 As Integer ' 流水号项目7
        Dim FlowIndex8 As Integer ' 流水号项目8
        Dim FlowIndex9 As Integer ' 流水号项目9
        Dim FlowIndex10 As Integer ' 流水号项目10
        Dim StepCount As Integer ' 步长值
        Dim ValidFlag As Integer
        Dim StartCount As Integer
    End Structure

    ''' <summary>
    ''' 获得服务器时间
    ''' </summary>
    Private Function GetSvrDateTime() As Date
        ' Reads the local clock through Now, so every interval check, LatestDate stamp and date
        ' item follows the calling machine's time.
        Return Now
    End Function

    ''' <summary>
    ''' 获取流水号
    ''' </summary>
    ''' <param name="lFlowNoIndex">获取当前编号的流水号</param>
    Public Function GetFlowNo(ByVal oUserData As modUserData.SysUserData, ByRef G_Connection As ADODB.Connection, ByVal lFlowNoIndex As Integer, Optional ByVal strParameter As String = "") As String
        Dim rs As New ADODB.Recordset
        Dim strSql As String
        Dim tpCurrItem As tpFlowNo
        Dim strReturn As String
        Dim lCount As Integer

        On Error GoTo errProc

        ' Only rows with ValidFlag=1 qualify, so a disabled sequence gives the same empty result
        ' as a missing one.
        strSql = "Select * From SysFlowNo Where ValidFlag=1 And FlowNoIndex=" & lFlowNoIndex
        ' The counter is changed through this same recordset, so it needs an updatable lock type;
        ' adLockPessimistic has the provider lock the record once editing starts.
        rs.CursorLocation = CursorLocationEnum.adUseServer
        rs.Open(strSql, G_Connection, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdText)

        ' With no matching row, nothing is written and the caller gets an empty string.
        If rs.EOF = True Then
            rs.Close()
            GetFlowNo = ""
            rs = Nothing
            Exit Function
        End If

        ''流水号起始值
        tpCurrItem.StartCount = ProcGetInitCount(rs)
        ''流水号索引
        tpCurrItem.FlowNoIndex = DBCvt_MyVal(DBCvt_MyTrim(rs.Fields("FlowNoIndex").Value))
        ''常量1
        tpCurrItem.ConstHead1 = DBCvt_MyTrim(rs.Fields("ConstHead1").Value)
        ''常量2
        tpCurrItem.ConstHead2 = DBCvt_MyTrim(rs.Fields("ConstHead2").Value)
        ''常量3
        tpCurrItem.ConstHead3 = DBCvt_MyTrim(rs.Fields("ConstHead3").Value)
        ''流水号长度
        tpCurrItem.FlowNoLength = DBCvt_MyVal(rs.Fields("FlowNoLength").Value)
        ''描述
        tpCurrItem.Description = DBCvt_MyTrim(rs.Fields("Description").Value)
        ''间隔类型
        tpCurrItem.IntervalType = DBCvt_MyVal(rs.Fields("IntervalType").Value)
        ''生成时间
        tpCurrItem.SetDate = DBCvt_MyDate(rs.Fields("SetDate").Value)
        ''日期格式
        tpCurrItem.DateFormatType = DBCvt_MyVal(rs.Fields("DateFormatType").Value)
        ''最后计算日期
        tpCurrItem.LatestDate = DBCvt_MyDate(rs.Fields("LatestDate").Value)
        ''当前阶段值
        tpCurrItem.CurrentCount = DBCvt_MyVal(rs.Fields("CurrentCount").Value)
        ''流水号项目1
        tpCurrItem.FlowIndex1 = DBCvt_MyVal(rs.Fields("FlowIndex1").Value)
        ''流水号项目2
        tpCurrItem.FlowIndex2 = DBCvt_MyVal(rs.Fields("FlowIndex2").Value)
        ''流水号项目3
        tpCurrItem.FlowIndex3 = DBCvt_MyVal(rs.Fields("FlowIndex3").Value)
        ''流水号项目4
        tpCurrItem.FlowIndex4 = DBCvt_MyVal(rs.Fields("FlowIndex4").Value)
        ''流水号项目5
        tpCurrItem.FlowIndex5 = DBCvt_MyVal(rs.Fields("FlowIndex5").Value)
        ''流水号项目6
        tpCurrItem.FlowIndex6 = DBCvt_MyVal(rs.Fields("FlowIndex6").Value)
        ''流水号项目7
        tpCurrItem.FlowIndex7 = DBCvt_MyVal(rs.Fields("FlowIndex7").Value)
        ''流水号项目8
        tpCurrItem.FlowIndex8 = DBCvt_MyVal(rs.Fields("FlowIndex8").Value)
        ''流水号项目9
        tpCurrItem.FlowIndex9 = DBCvt_MyVal(rs.Fields("FlowIndex9").Value)
        ''流水号项目10
        tpCurrItem.FlowIndex10 = DBCvt_MyVal(rs.Fields("FlowIndex10").Value)
        ''步长值
        tpCurrItem.StepCount = DBCvt_MyVal(rs.Fields("StepCount").Value)
        tpCurrItem.ValidFlag = DBCvt_MyVal(rs.Fields("ValidFlag").Value)

        ''取得当前流水号生成值
        lCount = GetNextFlowNo(tpCurrItem.LatestDate, tpCurrItem.IntervalType, tpCurrItem.CurrentCount, tpCurrItem.StepCount, tpCurrItem.StartCount)

        ''是否回溯流水号
        If DBCvt_MyVal(rs.Fields("BackFlag").Value) = 1 Then
            ' Wrapping is applied after the period reset, so a counter that has just been reset is
            ' also tested against the width limit.
            lCount = ProcBackFlowNo(lCount, tpCurrItem.FlowNoLength, tpCurrItem.StepCount)
        End If
        ' The stored value is the next starting point, while the copy drops by one for printing.
        ' With the default start of 2 and a step of 1, the first call stores 2 and prints 1, and
        ' the next call stores 3 and prints 2.
        rs.Fields("CurrentCount").Value = lCount
        tpCurrItem.CurrentCount = lCount - 1
        ' Stamping LatestDate here is what lets the next call tell whether the day, month or year
        ' has changed.
        rs.Fields("LatestDate").Value = GetSvrDateTime()
        rs.Update()
        rs.Close()
        rs = Nothing

        ''初始化
        strReturn = GetItemValue(oUserData, tpCurrItem.FlowIndex1, tpCurrItem, strParameter)
        ''按顺序生成
        strReturn = strReturn & GetItemValue(oUserData, tpCurrItem.FlowIndex2, tpCurrItem, strParameter)
        ' Slots are appended in order from 1 to 10. A slot holding 0 matches case 0 and adds the
        ' user's official code, so a slot meant to add nothing needs a code outside 0 to 12.
        strReturn = strReturn & GetItemValue(oUserData, tpCurrItem.FlowIndex3, tpCurrItem, strParameter)
        strReturn = strReturn & GetItemValue(oUserData, tpCurrItem.FlowIndex4, tpCurrItem, strParameter)
        strReturn = strReturn & GetItemValue(oUserData, tpCurrItem.FlowIndex5, tpCurrItem, strParameter)
        strReturn = strReturn & GetItemValue(oUserData, tpCurrItem.FlowIndex6, tpCurrItem, strParameter)
        strReturn = strReturn & GetItemValue(oUserData, tpCurrItem.FlowIndex7, tpCurrItem, strParameter)
        strReturn = strReturn & GetItemValue(oUserData, tpCurrItem.FlowIndex8, tpCurrItem, strParameter)
        strReturn = strReturn & GetItemValue(oUserData, tpCurrItem.FlowIndex9, tpCurrItem, strParameter)
        strReturn = strReturn & GetItemValue(oUserData, tpCurrItem.FlowIndex10, tpCurrItem, strParameter)

        GetFlowNo = strReturn
        Exit Function
' Errors from any called helper land here as well. Because Update has not run when that happens,
' the pending edit is cancelled and the row keeps its old counter, and the function value stays
' Nothing.
errProc:
        modConnection.G_WriteDebug("GetFlowNo", ErrorToString)
        If Not rs Is Nothing AndAlso rs.State = ObjectStateEnum.adStateOpen Then
            ' Cancelling before Close drops the half-written CurrentCount and LatestDate so they
            ' are not kept.
            If rs.EditMode <> EditModeEnum.adEditNone Then rs.CancelUpdate()
            rs.Close()
        End If
        rs = Nothing
        Exit Function
    End Function

    ''' <summary>
    ''' 根据流水号类型，生成相应字符串
    ''' </summary>
    ''' <param name="tpCurrItem">非空，不检查</param>
    ''' <param name="strParameter">参数形式为：第一个参数，用逗号分隔，第二个参数</param>
    ''' <returns>1,2,3,4..10返回相应的流水号字符串，缺省返回空</returns>
    Private Function GetItemValue(ByVal oUserData As modUserData.SysUserData, ByVal lItemType As Integer, ByVal tpCurrItem As tpFlowNo, ByVal strParameter As String) As String
        Dim strReturn As String
        Dim temp As String
        Dim i As Integer
        Dim strFactor As String

        strReturn = ""
        strFactor = ""
        temp = ""

        ' Codes 0 to 12 are handled, and any other code contributes an empty string.
        Select Case lItemType
            Case 1 '1=常量1
                temp = tpCurrItem.ConstHead1
            Case 2 '2=常量2
                temp = tpCurrItem.ConstHead2
            Case 3 '3=常量3
                temp = tpCurrItem.ConstHead3
            Case 5 '5=获得顺序号(流水号)
                ' FlowNoLength sets the minimum width by zero padding. With a length of 4, a count
                ' of 7 prints as 0007, while 12345 prints in full because Format does not
                ' truncate.
                For i = 1 To tpCurrItem.FlowNoLength
                    strFactor = strFactor & "0"
                Next i
                ''注意此处用到了变量strFactor，不能移动
                temp = Format(tpCurrItem.CurrentCount, strFactor)
            ' Each date item reads the clock separately from the others and from GetNextFlowNo.
            Case 7 '7=获得年份（YY)
                temp = Format(GetSvrDateTime, "yy")
            Case 4 '4=获得月份(MM)
                temp = Format(GetSvrDateTime, "MM")
            Case 12 '12=获得日期(DD)
                temp = Format(GetSvrDateTime, "dd")
            Case 0 '0=人员官方编号
                temp = oUserData.G_strUserFlowCode
            Case 6 '6=获得系统短字符串1
                If Not strParameter = "" Then
                    ' strParameter is split on commas, so "3,7" makes code 6 read setting 3 and
                    ' code 8 read setting 7, after Val turns each item into a number.
                    temp = DBSys_GetSystemSetMemory(Val(FC_SeperateGetItem(strParameter, 1, ",")))
                End If
            Case 8 '8=获得系统短字符串2
                If Not strParameter = "" Then
                    temp = DBSys_GetSystemSetMemory(Val(FC_SeperateGetItem(strParameter, 2, ",")))
                End If
            Case 10 '10=自定义变量1
                If strParameter.Length > 0 Then
                    ' Code 10 inserts the whole parameter string, commas included, and does not
                    ' split it.
                    temp = strParameter
                End If
            Case 9 '9=成员所属单位编号
                temp = oUserData.G_strUserDepNo
            Case 11 '11=成员所属单位标准编号
                temp = oUserData.G_strUserDepStdCode
            Case Else
                temp = ""
        End Select

        GetItemValue = temp
    End Function

    ''' <summary>
    ''' 获得下一个流水号
    ''' </summary>
    Private Function GetNextFlowNo(ByVal dtLatestDate As Date, ByVal lIntervalType As Integer, ByVal lCurrent As Integer, ByVal lStep As Integer, _
                                   ByVal lStartCount As Integer) As Integer
        Dim dt As Date ''当前日期
        Dim tempCount As Integer ''获得下一个流水号
        Dim blnFlag As Boolean

        dt = GetSvrDateTime()

        ''间隔类型
        ''0=日 1=月 2=年 3=固定步长增加
        Select Case lIntervalType
            ' Monthly: the counter continues only when LatestDate has both the same month and the
            ' same year as now, so the same month in another year still restarts.
            Case 1
                If Month(dtLatestDate) = Month(dt) And Year(dtLatestDate) = Year(dt) Then
                    tempCount = lCurrent + lStep
                Else
                    tempCount = lStartCount
                End If
            ' Fixed step: the counter never resets by date.
            Case 3
                tempCount = lCurrent + lStep
            Case 2
                If Year(dtLatestDate) = Year(dt) Then
                    tempCount = lCurrent + lStep
                Else
                    tempCount = lStartCount
                End If
            ' Daily: year, month and day must all match. A LatestDate of yesterday gives
            ' lStartCount.
            Case 0
                blnFlag = (Month(dtLatestDate) = Month(dt) And Year(dtLatestDate) = Year(dt)) '' 月和年判断
                blnFlag = blnFlag And (Day(dtLatestDate) = Day(dt)) 'And 日相等

                If blnFlag Then
                    tempCount = lCurrent + lStep
                Else
                    tempCount = lStartCount
                End If
            Case Else
                ' An unknown interval type always stores 1, which GetFlowNo then prints as 0.
                tempCount = 1
        End Select
        GetNextFlowNo = tempCount
    End Function

    ''' <summary>
    ''' 回溯流水号
    ''' </summary>
    Private Function ProcBackFlowNo(ByVal lCount As Integer, ByVal lFlowLen As Integer, ByVal lStepCount As Integer) As Integer
        ''回溯
        Dim tempCount As Integer

        ' The limit is 10 raised to the padded width. A width of 3 allows stored values up to
        ' 1000, which print as 999 or lower.
        If lCount <= 10 ^ lFlowLen Then
            tempCount = lCount
        Else
            ' A stored value of 1001 with step 2 gives 1002 Mod 2 = 0, which becomes 2 and prints
            ' as 001. A step of 0 raises a division error, which GetFlowNo's handler catches
            ' before anything is written.
            tempCount = (lCount + 1) Mod lStepCount
            If tempCount < 1 Then
                tempCount = lStepCount
            End If
        End If

        ProcBackFlowNo = tempCount
    End Function

    ''' <summary>
    ''' 取得初始值
    ''' </summary>
    Private Function ProcGetInitCount(ByVal rs As ADODB.Recordset) As Integer
        ' The Try keeps a missing or unreadable StartCount column from reaching GetFlowNo's error
        ' handler.
        Try
            Dim lReturn As Integer
            lReturn = DBCvt_MyVal(rs.Fields("StartCount").Value)
            ' A StartCount above 1 returns one more, so 10 gives 11 and prints as 10; a smaller,
            ' missing or unreadable value gives 2.
            If lReturn > 1 Then
                Return lReturn + 1
            End If
        Catch ex As Exception

        End Try

        Return 2
    End Function
End Module
