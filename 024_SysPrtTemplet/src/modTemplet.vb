' Supplies the text of a print template's system fields and converts lengths between millimetres
' and the template's internal unit. SubGetConstFieldString turns a field code into text at call
' time. It uses the SysServer passed in for user data and the paper object for the page total.
Option Strict On
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst

Module modTemplet
    ''' <summary>
    ''' This is a public field, not a Const, so any code that assigns it changes both conversions
    ''' below.
    ''' </summary>
    Public conMatrixToMM As Single = 2.8346457!
#Region "字段格和式定义"
    Public Function SubGetConstFieldString(ByVal G_objService As SysServer, ByVal iType As Integer, ByVal oPaper As CBasePaper, ByVal lCurrPage As Integer) As String
        Dim strValue As String

        strValue = ""
        Select Case iType
        Case RGConstCurrentDate
            strValue = Format(Now, "yyyy-MM-dd")
        Case RGConstCurrentPage
            strValue = lCurrPage.ToString
        Case RGConstTotalPage
            strValue = oPaper.m_iTotalPage.ToString
        Case RGConstCurrentTime
            strValue = Format(Now, "HH:mm:ss")
        Case RGConstCurrentWeek
            ' DayOfWeek is 0 for Sunday, so Sunday takes position 1 and gives 日. Wednesday (3)
            ' takes position 4 and gives 星期3.
            strValue = "星期" & Mid("日123456", CInt(Now.DayOfWeek) + 1, 1)
        Case RGConstCurrentUserNo
            strValue = G_objService.LG_GetParaStr(101)
        Case RGConstCurrentUserNameC
            strValue = G_objService.MT_GetFieldContent(MaintainTypeConstants.MT_KPERSON, G_objService.LG_GetParaStr(101))
        Case RGConstCurrentUserNameE
            G_objService.MT_ExactSearch(MaintainTypeConstants.MT_KPERSON, G_objService.LG_GetParaStr(101), "", "", strValue)
        Case RGConstCurrentUserTel
        End Select

        SubGetConstFieldString = strValue


    End Function
#End Region

#Region "计算对象长度(单位十分之一毫米)"
    Public Function SubCvtMM2Metrix(ByVal lVal As Single) As Single
        ' Multiplying by conMatrixToMM turns 10 millimetres into about 28.35 units.
        ' SubCvtMetrix2MM divides by the same factor to reverse the conversion.
        SubCvtMM2Metrix = CType(lVal * conMatrixToMM, Single)
    End Function
    Public Function SubCvtMetrix2MM(ByVal lVal As Single) As Single
        SubCvtMetrix2MM = CType(lVal / conMatrixToMM, Single)
    End Function
#End Region

End Module
