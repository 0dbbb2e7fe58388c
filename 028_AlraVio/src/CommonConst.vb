' Turns SysConst enum members into plain Integer constants under short names, plus PAY_THIRDPARTY
' as a bare number.
Imports CalvoBex.SysConst
'报文用常量: 维护表类型、付款方式、运输方式常量组 (modXiaMen, ModHBLSvcNBNEW 调用)
Module CommonConst
    Public Const MT_CONTAINERTYPE As Integer = MaintainTypeConstants.rgContainerType
    Public Const MT_CARRIER As Integer = MaintainTypeConstants.rgLiner
    Public Const MT_PORT As Integer = MaintainTypeConstants.rgPort
    Public Const MT_VESSEL As Integer = MaintainTypeConstants.rgVessle
    Public Const PAY_PREPAID As Integer = PayModeTypeConstants.PrePaid
    Public Const PAY_COLLECT As Integer = PayModeTypeConstants.CollectAtPort
    '015 PayModeTypeConstants 无第三方付款成员
    Public Const PAY_THIRDPARTY As Integer = 4
    ''' <summary>
    ''' Both names hold AllConstants.TransModeType, so code using either one gets the same number.
    ''' </summary>
    Public Const OBTransModeType_Begin As Integer = AllConstants.TransModeType
    Public Const BaseConst_TransModeType As Integer = AllConstants.TransModeType
End Module
