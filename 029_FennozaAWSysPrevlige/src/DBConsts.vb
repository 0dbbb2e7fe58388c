Namespace Global.DB.Consts

    ''' <summary>
    ''' 功能（表单）编号：记录输入检查点号与页签的表单号（BC 条码各表单在 45870 起一段：规则 45870，码类型 45872）。
    ''' </summary>
    Public Enum enumFunctionIDConst
        BCOrderRec = 45874              '条码订单记录
        BCOrderList = 45875             '条码订单列表
    End Enum

End Namespace
