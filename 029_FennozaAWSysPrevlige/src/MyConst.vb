Public Class MyConst
    Public Enum MsgMainType
        MsgNormal = 0 '正常消息，一般广播和通知类
        MsgOperate = 1 '操作消息
        MsgSend = 2 '发送消息
        MsgSchedule = 3 '事项消息
    End Enum
    ''' <summary>
    ''' Values are explicit numbers. 4 to 9 are unassigned, so a new member must not reuse 0 to 3 or
    ''' 10 to 11.
    ''' </summary>
    Public Enum MsgSendType
        MsgSendInner = 0 '消息内部机制
        MsgSendEmail = 1 ' 电邮，后续实现
        MsgSendSMS = 2 ' 短息，后续实现
        MsgSendFax = 3 ' 传真，后续实现
        MsgSendWXNomal = 10
        MsgSendWXTemplet = 11
    End Enum
End Class
