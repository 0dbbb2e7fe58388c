''' <summary>
''' Constants the pages name without a qualifier: login parameter indexes for LG_GetParaStr (100 the
''' department, 101 the signed-in employee, 110 the current warehouse), form/tab indexes, list
''' button bits and the few codes single pages compare with.
''' </summary>
Public Enum LoginPara
    ''' <summary>
    ''' Index 101 appears again below as para.loginP, LGParaStr.EmployeeNo, PARA_STR_USERCODE, the
    ''' WMS staff number, ePdStaffNo and ChangeEmployee_EmployeeID. Changing one alone would make
    ''' pages read different parameters.
    ''' </summary>
    UserNo = 101
End Enum
Public Enum para
    loginP = 101
End Enum
Public Enum LGParaStr
    EmployeeNo = 101
End Enum
Public Enum ESysParaStrConstants
    PARA_STR_USERCODE = 101
End Enum
Public Enum CtConstWMSPara
    GC_WMS_PARA_NO_PERSON_STAFFNO = 101
    ''' <summary>
    ''' Index 110 is also ePass.ePdCurrWarehouse.
    ''' </summary>
    GC_WMS_PARA_NO_STARTUP_WAREHOUSE = 110
End Enum
Public Enum ePass
    ''' <summary>
    ''' Index 100 is also ChangeEmployee_DepartMentNo.
    ''' </summary>
    ePdDeptNo = 100
    ePdStaffNo = 101
    ePdCurrWarehouse = 110
End Enum
Public Class SvcCBParaBase
    Public Enum eSvcSysParaBase
        ChangeEmployee_DepartMentNo = 100
        ChangeEmployee_EmployeeID = 101
    End Enum
End Class

Public Module modPageConst
    Public Const CRMVisitRecForm As Integer = 4003              'CRM拜访记录页签
    Public Const CRMVisitRecSaveCaption As Integer = 7004008    '保存
    Public Const CRMVisitRecSaveCaptionHint As Integer = 7004009
    ''' <summary>
    ''' Taken from the CalvoBex constant so it always equals that library's value.
    ''' </summary>
    Public Const MaintainType_WareHouse As Integer = CalvoBex.SysConst.MaintainTypeConstants.SysMTClass_MTWareHouse
    Public Const G_SYS_DefMenuID_MTInvoiceMainList As Integer = PrvFormIndex.PrvFormSvcInvoList   '发票登记列表
End Module

'只读报表列表的按钮: 查看,查询,打印,刷新,导出
Public Class EM_AWFrame
    Public Enum UpdateFnType
        ''' <summary>
        ''' The value 936 is shared with both MO_BusiClass members.
        ''' </summary>
        Wri_Rep = 936
    End Enum
End Class
Public Enum MO_BusiClass
    C_DOC_SuppilerBusinessDetail = 936
    ''' <summary>
    ''' Both members are 936 and compare equal. Converting 936 back to a name may yield either one.
    ''' </summary>
    C_DOC_宏源收支明细 = 936
End Enum
Public Class SysTableType
    Public Enum LockToSys
        ''' <summary>
        ''' The same member name has the value 1503 here and 49 in BaseTableType, so always qualify
        ''' it by its enclosing enum.
        ''' </summary>
        MTObjectType = 1503
    End Enum
    Public Enum SysFieldType
        FiNewObjectFlag = 251
    End Enum
    Public Enum BaseTableType
        MTObjectType = 49
    End Enum
End Class
Public Enum PrvViewConstants
    PREV_VIEW_CONTROL = 120     '表单权限
End Enum
Public Class SysMessage
    Public Enum SystemItemCtlData
        ICD_CustomerNo = CalvoBex.SysConst.SysSystemValueType.MMSInDefaultCustomer
    End Enum
End Class
Public Enum EnumCheckNoteInnerType
    Manual = 2
End Enum
'运输订单登记(同 TMSOrderRec)
Public Enum enmBLInnerType
    其他费 = 182
End Enum
Public Enum WholeOrPartOrderFlag
    WholeOrder = 1101
End Enum
Public Enum enmAirSeaType
    无 = 40
End Enum
Public Enum StdSheetNo
    enmsOrderBill = 1300
End Enum

Public Enum FormPageIndex
    WMS_InMain_Edit = 10020
End Enum
Public Enum MT_FieldType
    MTFieldTableName = 0
    MTFieldKeyID = 1
End Enum
Public Enum SysCustomButtonConstants
    ''' <summary>
    ''' Follows PrvFormListButton.BTNNew rather than holding its own number.
    ''' </summary>
    SysCustomButtons_New = PrvFormListButton.BTNNew
End Enum
Public Enum enumPrvBranchCRM
    PrvEditCRM = 0
End Enum
Public Enum eChkPrvConstants
    PrvViewDetail = 0
End Enum
Public Class MainObjectType
    Public Class BaseDataType
        Public Enum MTObjectType
            mtCargoOwner = 1407     '客户资料
        End Enum
    End Class
End Class
'入库明细状态
Public Enum InItemStatus
    ''' <summary>
    ''' Empty is 0, the value an uninitialised InItemStatus variable holds.
    ''' </summary>
    Empty = 0
    PICKAllocated = 1
End Enum
Public Enum eEDIType
    enmEDIInPre = 1     '入库预报,其他为出库
End Enum
Public Enum eEDIStatus
    enmEDIImported = 1
End Enum
Public Enum eObjStatus
    ''' <summary>
    ''' The ready status is defined as the saved object status.
    ''' </summary>
    eReadyStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusSaved
End Enum
