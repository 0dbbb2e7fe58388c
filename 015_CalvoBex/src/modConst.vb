' Defines key-name strings, fixed numbers and application-wide flags shared across the program.
Option Explicit On
Option Strict Off
Imports System.DateTime
Imports System.Data.SqlClient

Module modConst
    '注意!!:域名中禁止使用大写字符,否则Session无效
#Region "常量"
    ''' <summary>
    ''' Each constant's string value, not its name, is the key actually used, and several differ
    ''' from their names. For example ConLGHWIKeyCode is "LGHWCode" and ConLGrvDocValue is
    ''' "LGPrvDocValue", and some keys lack the LG prefix.
    ''' </summary>
    Public Const ConLGUserNo As String = "LGUserNo"                     '用户编号
    Public Const ConLGUserDepNo As String = "LGUserDepNo"              '部门编号
    Public Const ConLGSwitchDepNo As String = "LGSwitchDepNo"           '切换部门编号
    Public Const ConLGUserSectionNo As String = "LGUserSectionNo"       '用户单位编号
    Public Const ConLGUserPortNo As String = "LGUserPortNo"            '端口编号
    Public Const ConLGUserDepStdCode As String = "LGUserDepStdCode"    '本位币币别标准码
    Public Const ConLGUserDepBaseCurr As String = "LGUserDepBaseCurr"    '本位币币别编号
    Public Const ConLGUserClassNo As String = "LGUserClassNo"            '用户级别
    Public Const ConLGUserFlowCode As String = "LGUserFlowCode"    '用户流水码
    Public Const ConLGUserCompanyNo As String = "LGUserCompanyNo"    '用户公司编号
    Public Const ConLGDepCompanyNo As String = "LGDepCompanyNo"   '部门公司编号
    Public Const ConLGUserContactNo As String = "LGUserContactNo"   '用户客户代码
    Public Const ConLGUserTMSSiteNo As String = "LGUserTMSSiteNo" '用户网点代码
    Public Const ConLGLoginTime As String = "LGLoginTime" '登入时间
    Public Const ConLGUserWareHouseNo As String = "LGUserWareHouseNo" '仓库编号
    Public Const ConLGHWIKeyCode As String = "LGHWCode"               '机器码
    Public Const ConLGParalelType As String = "LGParalelType"      '语系加密码 
    Public Const ConLGUSBKEY As String = "USBKEY"                       '登录账号用户名的校验标志
    ''' <summary>
    ''' ConLGCharSet and ConLGLanguage carry the same description but are separate keys, "SSCharSet"
    ''' and "LGLanguage", so a value stored under one is not found under the other.
    ''' </summary>
    Public Const ConLGCharSet As String = "SSCharSet"               '语系 0:简体中文 1:繁体中文 
    Public Const ConLGCodeVal As String = "SSCodeVal"               '代码位数 
    Public Const ConLGLanguage As String = "LGLanguage"             '语系 0:简体中文 1:繁体中文
    Public Const ConLGPreviligeID As String = "LGPreviligeID"       '用户权限值
    Public Const ConLGrvDocValue As String = "LGPrvDocValue"        '单据权限字符
    Public Const ConLGPrvMsgValue As String = "LGPrvMsgValue"       '消息权限字符
    Public Const ConLGPrvStatusOBL As String = "LGPrvStatusOBL"     '单据状态OBL定义
    Public Const ConLGPrvObjType As String = "LGPrvObjType"         '对象权限类型
    Public Const ConLGPrvValueHead As String = "LGPrvValueHead"     '对象权限字头
    Public Const ConLGPrvLockType As String = "LGPrvLockType"       '记录锁定类型
    Public Const ConLGLoginPage As String = "LGLoginPage"           '登录页面地址
    Public Const ConLGAppType As String = "LGAppType"           '登录程序类型

    Public Const ConAppRunning As String = "G_Running"              '记录已经登录的USER  SYSSET  
    ''' <summary>
    ''' A carriage return plus line feed pair.
    ''' </summary>
    Public Const ConNewLine As String = vbCrLf

    ''' <summary>
    ''' These are Const and fixed at compile time, unlike m_bSingleMode and m_bSingleLogin below,
    ''' which are Public fields any code can change at run time.
    ''' </summary>
    Public Const conPrvCount As Integer = 100
    Public Const conSingleUser As Boolean = True
    Public Const conUIDTestName As String = "TTCS"
    Public Const conUIDTestCount As Integer = 10  '仅测试10个
#End Region

    '============与系统息息相关的宏定义============================
    Public G_Array As SysArray = Nothing


#Region "系统级别的数值"
    ''' <summary>
    ''' Both flags start True and, as module fields, hold a single value shared by all callers in
    ''' the application domain.
    ''' </summary>
    Public m_bSingleMode As Boolean = True
    Public m_bSingleLogin As Boolean = True
#End Region

End Module
