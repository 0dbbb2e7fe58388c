Imports WelraVio
Imports CalvoBex

Partial Public Class MTMaintain
    Inherits SysPageBase

    ''' <summary>
    ''' oMT is the one business object that every routine here shares: SaveToObj and DoNew write it,
    ''' ShowFrObj and ConvertCaption read it, DoSave persists it, and PrvCheck passes it to the
    ''' object privilege check.
    ''' </summary>
    Public oMT As New AWSvcMain.MTMaintain
    ''' <summary>
    ''' lMaintainType is stamped onto oMT by Page_Load, so LoadFromDB reads its table. It is returned as the MTType query
    ''' value after a first save, and it is added to 1400 to form the privilege number.
    ''' </summary>
    Public lMaintainType As SysConst.MaintainTypeConstants
    ''' <summary>
    ''' lDing starts at 0, and DoNew sets it to 1.
    ''' </summary>
    Public lDing As Integer = 0

    Public Sub New()
        ' Page_Load is attached by hand here, so it must not also declare Handles Me.Load, or it
        ' would run twice per request.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMT.SetService(G_objService)
        Dim strKey As String = G_objService.SB_MyTrim(Request("MainKey"))
        lMaintainType = CType(CInt(G_objService.SB_MyVal(Request("MTType"))), SysConst.MaintainTypeConstants)
        '字典类型决定 LoadFromDB 读哪张表
        oMT.MaintainType = lMaintainType
        If Not IsPostBack Then
            If strKey.Length > 0 Then
                If oMT.LoadFromDB(strKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oMT.ErrorMessage
            Else
                oMT.ValidFlag = 1
                ShowFrObj()
            End If
            ConvertCaption()
            PrvCheck()
        End If
    End Sub

    Private Sub InitializeComponent()

    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        ' The save result is not checked here; failures surface only through m_strErrorMsg.
        DoSave()
    End Sub


    '点击Save
    Private Function DoSave() As Boolean
        Dim lOldObjStatus As SysConst.SysObjStatusConstants
        lOldObjStatus = G_GetFormObjStatus(Me.ViewState("VS_ObjStatus"))

        ' A non-empty trimmed MainKey marks an edit of an existing entry, while an empty one marks
        ' a new entry.
        Dim strKey As String = G_objService.SB_MyTrim(Request("MainKey"))
        If strKey.Length > 0 Then
            ' The stored record is reloaded first so the form values overwrite a fully populated
            ' object. If the load fails, nothing is saved, and the message carries the key.
            If oMT.LoadFromDB(strKey) = True Then
                Call SaveToObj()
                If oMT.SaveToDB = True Then
                    '				保存成功
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & CStr(strKey)
            End If
        Else
            ' The form has no field for the dictionary type, so for a new entry it must be set on
            ' oMT after SaveToObj and before SaveToDB.
            Call SaveToObj()
            oMT.MaintainType = lMaintainType
            G_objService.Sys_WriteDebug("lMaintainType", lMaintainType)
            ' On success, PageAfterSaveInit receives the saved MainNo, the type as an "&MTType="
            ' fragment and flag 1, while DoNew passes empty values and 0.
            If oMT.SaveToDB = True Then
                '					保存成功
                PageAfterSaveInit(oMT.MainNo, "&MTType=" & lMaintainType, 1)
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
            End If
        End If
    End Function
    Private Function DoNew() As Boolean
        ' View state and the object are both reset to New with an empty key, so the controls that
        ' ShowFrObj fills show a blank code.
        ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.[New]
        ViewState("VS_IDKey") = ""
        oMT.ObjStatus = SysConst.SysObjStatusConstants.[New]
        oMT.MainNo = ""
        '				把OBJ的属性放置到控件上

        Call ShowFrObj()
        '						新建
        lDing = 1

        PageAfterSaveInit("", "", 0)
    End Function

    ''' <summary>
    ''' ShowFrObj mirrors SaveToObj field for field, and the two lists must change together. A field
    ''' present in only one of them is dropped on the round trip between form and object.
    ''' </summary>
    Private Sub ShowFrObj()

        Me.txtMainNo.Value = oMT.MainNo
        Me.ctValidFlag.Value = oMT.ValidFlag
        Me.txtStandarCode.Value = oMT.StandarCode
        Me.txtSubNo.Value = oMT.SubNo
        Me.txtMainName.Value = oMT.MainName
        Me.txtSubName.Value = oMT.SubName

        Me.txtNote.Value = oMT.Note
    End Sub

    ''' <summary>
    ''' Control values are copied as they stand, and any validation is left to the service object's
    ''' SaveToDB.
    ''' </summary>
    Private Sub SaveToObj()
        oMT.MainNo = Me.txtMainNo.Value
        oMT.ValidFlag = Me.ctValidFlag.Value
        oMT.StandarCode = Me.txtStandarCode.Value
        oMT.SubNo = Me.txtSubNo.Value
        oMT.MainName = Me.txtMainName.Value
        oMT.SubName = Me.txtSubName.Value
        oMT.Note = Me.txtNote.Value

    End Sub

    ''' <summary>
    ''' Each dictionary type sets only the base caption index of the main code field, and the other
    ''' captions are offsets from it. A type with no matching case leaves txtMainNo's existing index
    ''' in place, and the offsets are taken from that.
    ''' </summary>
    Private Sub ConvertCaption()

        Select Case oMT.MaintainType
            Case SysConst.MaintainTypeConstants.Goods	        	'货物类（品名，包装，铅封）
                Me.txtMainNo.CaptionIndex = 5000
            Case SysConst.MaintainTypeConstants.Location
                Me.txtMainNo.CaptionIndex = 5100
            Case SysConst.MaintainTypeConstants.FinanceItem
                Me.txtMainNo.CaptionIndex = 5200
            Case SysConst.MaintainTypeConstants.TruckType
                Me.txtMainNo.CaptionIndex = 5300
            Case SysConst.MaintainTypeConstants.Currency	          '币种类型
                Me.txtMainNo.CaptionIndex = 6200
            Case SysConst.MaintainTypeConstants.Account	            '			客户类型
                Me.txtMainNo.CaptionIndex = 5400

            Case SysConst.MaintainTypeConstants.ATAType	        '			追加费用分摊类型1普通，2自定义
                Me.txtMainNo.CaptionIndex = 6300
            Case SysConst.MaintainTypeConstants.TranWay	            '			运输方式
                Me.txtMainNo.CaptionIndex = 5500
            Case SysConst.MaintainTypeConstants.Customer	        '			客户委托类型
                Me.txtMainNo.CaptionIndex = 5600
            Case SysConst.MaintainTypeConstants.Logistics	            '			物流类型
                Me.txtMainNo.CaptionIndex = 5700
            Case SysConst.MaintainTypeConstants.FinIncomType
                Me.txtMainNo.CaptionIndex = 5800
            Case SysConst.MaintainTypeConstants.StaffDegree	    '			员工学历
                Me.txtMainNo.CaptionIndex = 5900
            Case SysConst.MaintainTypeConstants.RouteCity	        '             路线城市
                Me.txtMainNo.CaptionIndex = 6400

            Case SysConst.MaintainTypeConstants.ActionCode	    '			操作代码类型
                Me.txtMainNo.CaptionIndex = 6000
            Case SysConst.MaintainTypeConstants.RecvAccount	    '			应收科目分组代码
                Me.txtMainNo.CaptionIndex = 6100
            Case SysConst.MaintainTypeConstants.BankStyle	    '			银行存取款类型
                Me.txtMainNo.CaptionIndex = 6500
            Case SysConst.MaintainTypeConstants.UserGroupStaff
                Me.txtMainNo.CaptionIndex = 6800    '用户小组管理
            Case SysConst.MaintainTypeConstants.UserGroupQry
                Me.txtMainNo.CaptionIndex = 6900    '数据字典小组分组
            Case SysConst.MaintainTypeConstants.UserGroupFrequency
                Me.txtMainNo.CaptionIndex = 7000    '分组周期分组
            Case SysConst.MaintainTypeConstants.UserGroupBatch
                Me.txtMainNo.CaptionIndex = 7100   '自动生成批号分组
            Case SysConst.MaintainTypeConstants.UserGroupYearAct
                Me.txtMainNo.CaptionIndex = 7200    '本年度计划明细率
            Case SysConst.MaintainTypeConstants.UserGroupMonthAct
                Me.txtMainNo.CaptionIndex = 7300    '本月计划明细率
            Case SysConst.MaintainTypeConstants.UserGroupPromise
                Me.txtMainNo.CaptionIndex = 7400    '数据字典允价部门
            Case SysConst.MaintainTypeConstants.UserGroupReqNote
                Me.txtMainNo.CaptionIndex = 7500    '数据字典用款部门

            Case SysConst.MaintainTypeConstants.FinCoefficient
                Me.txtMainNo.CaptionIndex = 7700    '数据字典核算系数
            Case SysConst.MaintainTypeConstants.FinCurrency
                Me.txtMainNo.CaptionIndex = 7800    '本位币字典
            Case SysConst.MaintainTypeConstants.JobCharged
                Me.txtMainNo.CaptionIndex = 7900
            Case SysConst.MaintainTypeConstants.AttributeReCon
                Me.txtMainNo.CaptionIndex = 7600

            Case SysConst.MaintainTypeConstants.ContainerSizeType
                Me.txtMainNo.CaptionIndex = 6700    '箱子分类
            Case SysConst.MaintainTypeConstants.ContainerType
                Me.txtMainNo.CaptionIndex = 17100
            Case SysConst.MaintainTypeConstants.ContainerFullStatus
                Me.txtMainNo.CaptionIndex = 17200
            Case SysConst.MaintainTypeConstants.ItemClass
                Me.txtMainNo.CaptionIndex = 100500
            Case SysConst.MaintainTypeConstants.ReportType
                Me.txtMainNo.CaptionIndex = 100600
            Case SysConst.MaintainTypeConstants.ReportLevel
                Me.txtMainNo.CaptionIndex = 100700

            Case SysConst.MaintainTypeConstants.Staff

                Me.txtMainNo.CaptionIndex = 510511      '员工状态
        End Select

        ' For the Location base of 5100, the main name gets 5101, the sub name 5102, the sub code
        ' 5103, the valid flag 5104 and the note 5106; offset 5 is not used here.
        Me.txtMainName.CaptionIndex = Me.txtMainNo.CaptionIndex + 1
        Me.txtSubName.CaptionIndex = Me.txtMainNo.CaptionIndex + 2
        Me.txtSubNo.CaptionIndex = Me.txtMainNo.CaptionIndex + 3
        Me.ctValidFlag.CaptionIndex = Me.txtMainNo.CaptionIndex + 4
        Me.txtNote.CaptionIndex = Me.txtMainNo.CaptionIndex + 6

        ' The standard code caption stays at 5010 for every type and does not follow the base.
        Me.txtStandarCode.CaptionIndex = 5010
    End Sub

    Private Sub PrvCheck()
        ' The privilege number is 1400 plus the type value, so a type valued 3 checks 1403. It is
        ' checked first against the object and then against the form.
        Call Me.PageChkPrvObject(1400 + lMaintainType, oMT)
        Call Me.PageChkPrvForm(1400 + lMaintainType)
        '21种维护产品号是1401 - 1414 + 174

        '如果不可修改代码
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(251)) <= 0 And oMT.ObjStatus = 0 Then
            '		如果不可修改代码
            If oMT.MaintainType <> 8 Then
                '	如果还在新建状态
                Call Me.PageLockCtrl(Me.txtMainNo)
            End If
        End If


    End Sub
End Class
