''' <summary>
''' B2CFunMain names the SysConst.SysB2CStatus steps without their enum: the same values as constants.
''' </summary>
Module modB2CStatus
    ''' <summary>
    ''' Each value is fixed at compile time from the enum member, so if SysConst.SysB2CStatus
    ''' changes, this module must be rebuilt for the constants to follow it.
    ''' </summary>
    Public Const conB2CStatusNew As Integer = SysConst.SysB2CStatus.conB2CStatusNew
    Public Const conB2CStatusConfirm As Integer = SysConst.SysB2CStatus.conB2CStatusConfirm
    Public Const conB2CStatusCert As Integer = SysConst.SysB2CStatus.conB2CStatusCert
    Public Const conB2CStatusWT As Integer = SysConst.SysB2CStatus.conB2CStatusWT
    Public Const conB2CStatusOut As Integer = SysConst.SysB2CStatus.conB2CStatusOut
    Public Const conB2CStatusSign As Integer = SysConst.SysB2CStatus.conB2CStatusSign
    Public Const conB2CStatusReturn As Integer = SysConst.SysB2CStatus.conB2CStatusReturn
    Public Const conB2CStatusDestroy As Integer = SysConst.SysB2CStatus.conB2CStatusDestroy
End Module
