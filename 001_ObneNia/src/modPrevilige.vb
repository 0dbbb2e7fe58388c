''' <summary>
''' Defines privilege codes for the invoice forms, list button flags and operation permission bits.
''' It also provides helpers that clear bits from a button mask, test the role string in login
''' parameter 101, and re-enable locked controls. Except for BtnDefault, the button and operation
''' values are single bits meant to be combined with Or and tested with And.
''' </summary>
Module modPrevilige

#Region "权限数据定义区"

    '***************************************************************************************************
    '*定义各个模块的权限大小类型
    '***************************************************************************************************
    '两出三入模块
    Public Enum PrvFormIndex As Integer
        PrvFormSvcInvoList = 1011401                '发票登记列表
        PrvFormSvcInvoRec = 1011402                 '发票
        PrvFormSvcInvoStatus = 1011407              '发票状态遍更历史列表
    End Enum

    Public Enum PrvFormListButton As Integer
        BTNNone = 1
        BTNNew = 2
        BTNEdit = 4
        BTNView = 8
        BTNDel = 16
        BTNSearch = 32
        BTNPrint = 64
        BTNPrtDir = 128
        BTNRefresh = 256
        BTNExcel = 512
        BTNSearchEx = 32768

        ''' <summary>
        ''' Has the same value as BTNDel, so a mask cannot tell the two apart.
        ''' </summary>
        BTNQryReset = 16

        ''' <summary>
        ''' Combines the print-direct and Excel bits into 640.
        ''' </summary>
        BtnDefault = 128 Or 512
    End Enum

    '权限标志位，其他从粤1024开始，系统权限
    Public Enum PrvSvcOperate As Integer
        OPAccConvert = 1
        OPAccCheck = 2
        OPAccReceive = 4
        OPAccOver = 8
        OPAccCancel = 16
        OPAccReverse = 32

        OPAppPrevilige = 64      '可以赋权限
        OPAppFlowNo = 128       '设置缺省手输流水号标志
        OPAppFinance = 256       '财务专管
        OPAppSystem = 512      '系统管理员

        OPOBLConvert = 1024    '生成子单,暂时没用
        OPOBLClose = 2048     '提货,暂时没用
        OPOBLOver = 4096       '状态遍更,暂时没有遍更历史

        OPOBLSuo = 8192        '订仓
        OPHBLClose = 262144     '草稿关闭
        OPHBLOver = 524288       '状态遍更

        OPDocCommit = 33554432            '文件提交
        OPDocReturn = 67108864             '退卷
        OPDocOver = 134217728               '遍更
        OPDocGrant = 268435456              '归档
        OPFeeMakeAcc = 1073741824           '生成凭证
        OPAppFinanceOtherBranch = 65536 '可以查看其它分公司的财务数据
        OPMTOtherBranch = 536870912 '可以查看其它分公司的MT数据
        OPMTOtherSales = 16777216 '可以查看其他业务员的MT数据
    End Enum

#End Region

    Public Function PrvButtonExcept(ByVal lInit As Integer, ByVal lExcept As Integer) As Integer
        ' XOR with -1 flips every bit of lExcept, and And then clears those bits from lInit; for
        ' example, 640 with 512 excepted gives 128.
        PrvButtonExcept = lInit And ((-1) Xor lExcept)
    End Function

    Public Function G_IsSysAdmin(ByVal G_objService As CalvoBex.SysServer) As Boolean
        '是否系统管理员
        If LCase(G_objService.LG_GetParaStr(101)) = "admin" Then
            G_IsSysAdmin = True
        Else
            G_IsSysAdmin = False
        End If
    End Function
    Public Function G_IsSysSaleManage(ByVal G_objService As CalvoBex.SysServer) As Boolean
        '是否甩货销售经理
        If LCase(G_objService.LG_GetParaStr(101)) = "salesmgr" Then
            G_IsSysSaleManage = True
        Else
            G_IsSysSaleManage = False
        End If
    End Function

    ''' <summary>
    ''' Chooses by runtime type name. The custom input controls get Locked set to False through
    ''' late-bound CallByName, and HTML input buttons are re-enabled. List views and all other types
    ''' are left unchanged.
    ''' </summary>
    Public Sub UnLockControl(ByRef oCtl As System.Web.UI.Control)
        Dim strTemp As String
        Dim oButton As System.Web.UI.HtmlControls.HtmlInputButton
        strTemp = oCtl.GetType.Name
        Select Case strTemp
            Case "CtlMT", "CtlConst", "CtlText", "CtlNumber", "CtlDate"
                CallByName(oCtl, "Locked", CallType.Set, False)

            Case "CtlListView"

            Case "HtmlInputButton"
                oButton = oCtl
                oButton.Disabled = False
        End Select
    End Sub
End Module
