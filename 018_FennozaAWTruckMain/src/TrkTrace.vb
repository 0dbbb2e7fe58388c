Public Class TrkTrace
    Inherits AWTruckBase.TrkTrace

    ''' <summary>
    ''' Copies only the listed fields. IDs, statuses, ShowDate and GPSFromType stay as they are on
    ''' oDest.
    ''' </summary>
    Public Sub MakeCopy(ByVal oSource As TrkTrace, ByVal oDest As TrkTrace)
        oDest.TraceFromType = oSource.TraceFromType
        oDest.TraceNote = oSource.TraceNote
        oDest.TrcLongitude = oSource.TrcLongitude
        oDest.TrcLatitude = oSource.TrcLatitude
        oDest.TraceAddress = oSource.TraceAddress
        oDest.MakingDate = oSource.MakingDate
        oDest.MakingPersonNo = oSource.MakingPersonNo
        oDest.MakingWX = oSource.MakingWX
        oDest.TraceVisType = oSource.TraceVisType
    End Sub

    '制作轨迹   MakeTrace(要制作轨迹的OrderBillID, CarBillID, 制作人微信号, 当前订单状态, 当前车单状态, 操作人员类型,  坐标信息, 到站,
    '                    TraceNote, 经度, 纬度, 信息的运单状态, 可见范围[操作人员、运单、车单, 总经理,分公司管理], 轨迹数据来源)
    '                     1)	制作人员：微信号
    '										2)	制作时间：当前时间
    '										3)	地点坐标：输入时由MakeTrace函数传入
    '										4)	操作人员类型：可选值：货主、收货人、物流员、司机，默认为货主
    '1）	TraceFromType固定为0 表示测试链接跳转，正式为1 表示用户动作
    '2)	TraceNote: “XXX”等待调度安排发车; “XXX“从XXX发车;“XXX”到达XXX;“XXX”打开签收界面
    '3)	GisX  Gis经度
    '4)	GisY 纬度
    '5)	TraceAddress  阿里云地址信息
    '6)	MakingDate  当前时间
    '7)	MakingPersonNo  制作人微信号
    '8)	MakingWX  制作人微信号
    '9)	TraceVisType  操作人员类型
    '10)	BillStatus  运单状态
    '11)	TraceType  轨迹数据来源

    'lMyOrderBillID: 订单ID
    'lMyTrkCarBillID: 车单ID(默认传入-1)
    'strMyMakingWX: 制作人微信(默认传入-1)
    'lMyCurrOBLStatus: 传入订单状态
    'lMyCurrCBLStatus: 传入车单状态
    'lMyTraceFromType:  操作人员类型 (0-发车发受理员/提货员, 1:认证司机,2:货主 ; 3:收货人)
    '                   有传入时不等于-1,没有就是-1
    'strMyTraceAddress: 到站名称
    'strMyTraceNote: 轨迹备注
    'lMyTrcLongitude, lMyTrcLatitude: 经度,纬度
    'dtMyShowDate: 轨迹状态
    'lMyGPSFromType: 轨迹数据来源
    Public Function MakeTrace(ByVal lMyOrderBillID As Integer, _
                              ByVal lMyTrkCarBillID As Integer, _
                              ByVal strMyMakingWX As String, _
                              ByVal lMyCurrOBLStatus As Integer, _
                              ByVal lMyCurrCBLStatus As Integer, _
                              ByVal lMyTraceFromType As Integer, _
                              ByVal strMyTraceAddress As String, _
                              ByVal strMyTraceNote As String, _
                              ByVal lMyTrcLongitude As Decimal, _
                              ByVal lMyTrcLatitude As Decimal, _
                              ByVal dtMyShowDate As Date, lMyTraceVisType As Integer, _
                              ByVal lMyGPSFromType As Integer) As Boolean
        ' Clearing first keeps values from a previously loaded or saved trace out of the new
        ' record.
        ClearData()
        Me.OrderBillID = lMyOrderBillID
        Me.TrkCarBillID = lMyTrkCarBillID
        Me.MakingWX = strMyMakingWX
        Me.CurrOBLStatus = lMyCurrOBLStatus
        Me.CurrCBLStatus = lMyCurrCBLStatus
        Me.TraceFromType = lMyTraceFromType
        Me.TraceAddress = strMyTraceAddress
        Me.TraceNote = strMyTraceNote
        Me.TrcLongitude = lMyTrcLongitude
        Me.TrcLatitude = lMyTrcLatitude
        Me.ShowDate = dtMyShowDate
        Me.TraceVisType = lMyTraceVisType
        Me.GPSFromType = lMyGPSFromType

        ' The making date and the making person are always set here and cannot be supplied by the
        ' caller. The person number is read from system parameter 101.
        Me.MakingDate = Now
        Me.MakingPersonNo = G_objService.LG_GetParaStr(101)
        ' The result is whatever the base SaveToDB returns.
        Return Me.SaveToDB()
    End Function
End Class
