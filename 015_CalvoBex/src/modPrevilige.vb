' Works out a user's permissions in three ways: an extra SQL filter stored per permission ID and
' form, read and write bits packed into integer user parameters, and a form operation level chosen
' by testing an object's property values against stored conditions. ConvertAppSetSQL is the shared
' step: it upper-cases stored text and replaces @...@ placeholders with the current user's data
' and today's date. Both FC_GetPrvAttachSQL and GetObjectPrevilige pass their stored text through
' it. ConvertAppSetSQL logs and rethrows its errors, while GetObjectPrevilige turns any error into
' FormDelete.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Module modPrevilige
    ' 功能:获取字段附加的权限语句
    ' 输入参数:
    '           oUserData: 用户数据
    '           G_Connection: 数据库连接
    '           lFormIdx: 表单序列(Form table)
    '           lPreviligeID: 权限ID
    ' 输出参数:
    '           附加的语句
    ' 函数调用：
    '           无
    Public Function FC_GetPrvAttachSQL(ByVal oUserData As modUserData.SysUserData, ByRef G_Connection As SqlClient.SqlConnection, ByVal lFormIdx As Integer, ByVal lPreviligeID As Integer) As String
        Dim strSQL As String
        Dim G_rs As DataSet
        strSQL = "Select * From SysPreviligeQrySQL Where " & "PreviligeID=" & CStr(lPreviligeID) & " And FormListIndex=" & CStr(lFormIdx)
        G_rs = DBSys_ExecSelectSQLNet(G_Connection, (strSQL), "")

        If DBSys_Eof(G_rs) = False Then
            FC_GetPrvAttachSQL = ConvertAppSetSQL(oUserData, DBCvt_MyTrim(G_rs.Tables(0).Rows(0).Item("SQLString")))
        Else
            FC_GetPrvAttachSQL = ""
        End If
    End Function


    ' 功能：获取当前表单指定的权限
    ' 输入参数:
    '           lPreviligeIndex: 权限索引
    '           lBitIndex: 位索引
    ' 输出参数:
    '           返回权限值：
    '               00 = 不具有权限
    '               01 = 可读
    '               02 = 可写
    '               03 = 可读写
    ' 函数调用:
    '           无
    Public Function GetFormPrevilige(ByVal oUserData As modUserData.SysUserData, ByVal lPreviligeIndex As Integer, ByVal lBitIndex As Integer) As Integer
        Dim lPrvAllValue As Integer

        Dim lPrvRead As Integer
        Dim lPrvWrite As Integer

        ' Negative indices skip the lookup and grant 3, which is read and write.
        If lPreviligeIndex < 0 Or lBitIndex < 0 Then
            GetFormPrevilige = 3
            Exit Function
        End If

        ' Each permission index reads its own user parameter, 1100 plus the index, so index 3
        ' reads 1103. Bit index n owns bit 2n for read and bit 2n+1 for write. For example, value
        ' 48 (bits 4 and 5 set) with lBitIndex 2 masks 16 and 32; both are nonzero, so the result
        ' is 1 + 2 = 3. With lBitIndex 1 the masks 4 and 8 are both clear, so the result is 0.
        lPrvAllValue = LGFC_GetParaInt(oUserData, CInt(1100 + lPreviligeIndex))

        ' Only bit indices 0 to 14 are decoded, covering bits 0 to 29; an index of 15 or more
        ' returns -1.
        If lBitIndex < 15 Then
            lPrvRead = CInt(lPrvAllValue And CDbl(2 ^ (CDbl(lBitIndex * 2))))
            lPrvWrite = CInt(lPrvAllValue And CDbl(2 ^ (CDbl(lBitIndex * 2 + 1))))

            GetFormPrevilige = 0
            If lPrvRead Then GetFormPrevilige = 1
            If lPrvWrite Then GetFormPrevilige = 2 + GetFormPrevilige
        Else
            GetFormPrevilige = -1
        End If
    End Function


    ' 功能: 转换权限中SQL语句为系统信息的数值
    ' 输入参数:
    '               oUserData : 用户数据
    '               strSQL : SQL语句
    ' 输出参数:
    '               转换后的SQL语句
    ' 函数调用：
    '               无
    Public Function ConvertAppSetSQL(ByVal oUserData As modUserData.SysUserData, ByVal strSQL As String) As String
        Dim lPos As Integer
        Dim lNum As Integer

        Dim dtCurrDate As Date
        Dim strCurDate As String
        Dim strTemp As String
        Dim strNumber As String

        Dim strDateExpress As String

        On Error GoTo ConvertAppSetSQL_Err

        ConvertAppSetSQL = ""
        If strSQL.Length = 0 Then
            ConvertAppSetSQL = ""
            Exit Function
        End If
        ' The whole text is upper-cased first so placeholders match in any case. Literals in the
        ' stored SQL are upper-cased too, while the values substituted below are inserted as they
        ' are.
        strSQL = VB.UCase(strSQL)
        ''先检查是否有时间函数  DateAdd(Day,1,GetDate())
        '当前时间
        strCurDate = VB.Format(Today, "yyyy-MM-dd")

        ''替换内容
        strTemp = VB.Replace(strSQL, VB.UCase("@CurrDate@"), strCurDate)
        ' Every placeholder ends with @, so one never matches inside a longer one; for example,
        ' @CURRUSER@ is not found within @CURRUSERCOMPANY@. @CurrDocLvl@ and @CurrPrvDoc@ both
        ' give G_lPrvDoc, and @CurrMsgLvl@ and @CurrPrvMsg@ both give G_lPrvMsg.
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrDep@"), oUserData.G_strUserDepNo)
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrUser@"), oUserData.G_strUserNo)
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrUserCompany@"), oUserData.G_strUserCompanyNo)
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrWH@"), oUserData.G_strUserWareHouseNo)
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrDocLvl@"), CStr(oUserData.G_lPrvDoc))
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrMsgLvl@"), CStr(oUserData.G_lPrvMsg))
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrSection@"), oUserData.G_strSectionNo)
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrCity@"), oUserData.G_strSwitchDepNo)
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrClassNo@"), oUserData.G_strClassNo)
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrUserFlowCode@"), oUserData.G_strUserFlowCode)
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrContactNo@"), oUserData.G_strContactNo)
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrTMSSiteNo@"), oUserData.G_strTMSSiteNo)
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrDepCompanyNo@"), oUserData.G_strDepCompanyNo)
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrUserDepStdCode@"), oUserData.G_strUserDepStdCode)
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrUserDepPortNo@"), oUserData.G_strUserDepPortNo)
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrPrvID@"), CStr(oUserData.G_lPreviligeID))
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrPrvDoc@"), CStr(oUserData.G_lPrvDoc))
        strTemp = VB.Replace(strTemp, VB.UCase("@CurrPrvMsg@"), CStr(oUserData.G_lPrvMsg))

        ' Only the first @DATEADD@ is resolved. Its expression runs from that point to the first )
        ' after it, and Replace then swaps every identical copy of that exact text for the
        ' computed date.
        lPos = VB.InStr(1, strTemp, VB.UCase("@DateAdd@"))

        If lPos > 0 Then
            strDateExpress = VB.Right(strTemp, Len(strTemp) - lPos + 1)
            lPos = VB.InStr(1, strDateExpress, ")")
            If lPos > 0 Then
                strDateExpress = VB.Left(strDateExpress, lPos)

                ' The length L of the text returned by DBSys_ConvertConst sets the cut: L+1
                ' leading characters are dropped and the closing ) removed, leaving the day
                ' offset. For a 13-character expression with L of 9, Right keeps 3 characters such
                ' as -7), Left leaves -7, and the result is today minus 7 days in yyyy-MM-dd form.
                lPos = VB.Len(VB.UCase(DBSys_ConvertConst(oUserData.G_lLanguage, False, 10, 7, oUserData.G_lBaseCurrType)))
                strNumber = VB.Right(strDateExpress, Len(strDateExpress) - lPos - 1)
                strNumber = VB.Left(strNumber, Len(strNumber) - 1)

                ' Val reads leading digits and stops at the first other character, so a
                ' non-numeric offset gives 0 and today's date.
                lNum = CInt(Val(strNumber))
                dtCurrDate = DateAdd(Microsoft.VisualBasic.DateInterval.Day, lNum, Today)
                strCurDate = VB.Format(dtCurrDate, "yyyy-MM-dd")

                strTemp = Replace(strTemp, strDateExpress, strCurDate)
            End If
        End If

        ConvertAppSetSQL = strTemp

        Exit Function
ConvertAppSetSQL_Err:
        ' The error is logged and then rethrown, so callers receive the exception and never see
        ' the empty return value set below.
        Dim exConvert As Exception = Err.GetException()
        Call G_WriteDebug("ConvertAppSetSQL", exConvert.Message)

        ConvertAppSetSQL = ""
        Throw exConvert
    End Function

    ' 功能:获取对象对应的表单权限
    Public Function GetObjectPrevilige(ByVal oUserData As modUserData.SysUserData, ByRef G_Connection As SqlClient.SqlConnection, ByRef obj As Object, ByVal lFormIndex As Integer) As SysConst.PrvFormOperatorConstants
        Dim bFlag As Boolean
        Dim G_rs As DataSet
        Dim strSQL As String

        Dim strTemp As String
        Dim strItemSet As String
        Dim strValue As String '暂存值

        Dim lItemCount As Integer
        Dim lSQLOP As SysConst.SysSQLOperatorConstants
        Dim i As Integer
        Dim ViewFind As SysConst.PrvFormOperatorConstants

        On Error GoTo GetObjectPrevilige_Err

        strSQL = "Select * from SysPrvStatusSet Where " & "PreviligeID=" & CStr(oUserData.G_lPreviligeID) & " And FormListIndex=" & CStr(lFormIndex)
        G_rs = DBSys_ExecSelectSQLNet(G_Connection, (strSQL), "")

        ViewFind = SysConst.PrvFormOperatorConstants.FormDelete

        If DBSys_Eof(G_rs) = False Then
            strItemSet = DBCvt_MyTrim(G_rs.Tables(0).Rows(0).Item("PrvAllItems"))
            ''共有多少条业务逻辑
            lItemCount = FC_SeperateGetCount(strItemSet, ",") / 3

            For i = 1 To lItemCount
                strTemp = FC_SeperateGetItem(strItemSet, (i - 1) * 3 + 1, ",")
                lSQLOP = CInt(Val(FC_SeperateGetItem(strItemSet, (i - 1) * 3 + 2, ",")))

                ' Codes of 100 or more are reduced by 100, so 101 and 1 select the same operator.
                If lSQLOP >= 100 Then
                    lSQLOP = lSQLOP - 100
                End If
                ' The value is upper-cased, passed through ConvertAppSetSQL to fill placeholders,
                ' and then lower-cased, so both sides are compared in lower case.
                strValue = VB.UCase(FC_SeperateGetItem(strItemSet, (i - 1) * 3 + 3, ","))

                '转换字符到实际值
                strValue = ConvertAppSetSQL(oUserData, strValue)
                strValue = strValue.ToLower()
                '取得对象中对应的名称
                Dim objValue As Object = CallByName(obj, strTemp, CallType.Get)

                '进行比较,只要有一个符合条件,跳出
                bFlag = False

                ' The property named by the first item is read by late binding. Values whose
                ' runtime type name contains string are compared as text, and all others as
                ' numbers through Val.
                If InStr(objValue.GetType().ToString.ToLower(), "string") > 0 Then
                    Select Case lSQLOP
                        Case SysConst.SysSQLOperatorConstants.SQLEqual
                            If objValue.ToString.ToLower() = strValue Then
                                bFlag = True
                            End If
                        Case SysConst.SysSQLOperatorConstants.SQLGreater
                            If objValue.ToString.ToLower() > strValue Then
                                bFlag = True
                            End If
                        Case SysConst.SysSQLOperatorConstants.SQLGreaterOrEqual
                            If objValue.ToString.ToLower() >= strValue Then
                                bFlag = True
                            End If
                        Case SysConst.SysSQLOperatorConstants.SQLLess
                            If objValue.ToString.ToLower() < strValue Then
                                bFlag = True
                            End If
                        Case SysConst.SysSQLOperatorConstants.SQLLessOrEqual
                            If objValue.ToString.ToLower() <= strValue Then
                                bFlag = True
                            End If
                        Case SysConst.SysSQLOperatorConstants.SQLLike
                            ' In text mode SQLLike is a prefix test: the value ab matches abc but
                            ' not cab.
                            If Left(objValue.ToString.ToLower(), strValue.Length) = strValue Then
                                bFlag = True
                            End If
                        Case SysConst.SysSQLOperatorConstants.SQLNotEqual
                            If objValue.ToString.ToLower() <> strValue Then
                                bFlag = True
                            End If
                    End Select
                Else


                    Select Case lSQLOP

                        Case SysConst.SysSQLOperatorConstants.SQLEqual
                            If Val(objValue) = Val(strValue) Then
                                bFlag = True
                            End If

                        Case SysConst.SysSQLOperatorConstants.SQLGreater
                            If Val(objValue) > Val(strValue) Then
                                bFlag = True
                            End If

                        Case SysConst.SysSQLOperatorConstants.SQLGreaterOrEqual
                            If Val(objValue) >= Val(strValue) Then
                                bFlag = True
                            End If

                        Case SysConst.SysSQLOperatorConstants.SQLLess
                            If Val(objValue) < Val(strValue) Then
                                bFlag = True
                            End If

                        Case SysConst.SysSQLOperatorConstants.SQLLessOrEqual
                            If Val(objValue) <= Val(strValue) Then
                                bFlag = True
                            End If

                        ' In numeric mode SQLLike has no test, so such a condition never matches.
                        Case SysConst.SysSQLOperatorConstants.SQLLike


                        Case SysConst.SysSQLOperatorConstants.SQLNotEqual
                            If Val(objValue) <> Val(strValue) Then
                                bFlag = True
                            End If
                    End Select

                End If

                If bFlag Then
                    ''设置当前的权限
                    ViewFind = DBCvt_MyVal(G_rs.Tables(0).Rows(0).Item("PrvFormOpType"))
                    Exit For
                End If
            Next
        Else
            ViewFind = SysConst.PrvFormOperatorConstants.FormDelete
        End If

        GetObjectPrevilige = ViewFind


        Exit Function
GetObjectPrevilige_Err:
        GetObjectPrevilige = SysConst.PrvFormOperatorConstants.FormDelete

    End Function

End Module
