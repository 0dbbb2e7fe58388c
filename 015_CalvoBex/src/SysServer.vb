Imports System.Web
Imports System.Web.UI
Imports ADODB
Imports StackExchange.Redis

Public Class SysServer
    Private G_Connection As Connection = Nothing
    Private strErrorMsg As String = ""
    Private oUserData As New SysUserData
    '20. Redis连接
    Private G_LocalRedis As ConnectionMultiplexer = Nothing
    Private G_strConnNet As String = ""


    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property DBConnection As Object
        Set(ByVal value As Object)
            G_Connection = value
        End Set
        Get
            DBConnection = G_Connection
        End Get
    End Property

    Public Property DBStrConnectNet As String
        Set(ByVal value As String)
            G_strConnNet = value
        End Set
        Get
            DBStrConnectNet = G_strConnNet
        End Get
    End Property

    Public Sub New()
        G_Connection = Nothing
        G_Array = Nothing
        G_strConnNet = SysDB_ConnString(100)
    End Sub

    Public Property GlobalArray As SysArray
        Set(ByVal value As SysArray)
            G_Array = value
        End Set
        Get
            DBSys_CheckArray()
            GlobalArray = G_Array
        End Get
    End Property

    '模块参数(LG_GetParaStr 序号)
    Public Enum ModulePara
        MasterCargoType = 106
    End Enum

#Region "Common"
    Public Function SB_MyTrim(ByVal oValue As Object) As String
        SB_MyTrim = DBCvt_MyTrim(oValue)
    End Function

    Public Function SB_MyObj2Str(ByVal oValue As Object) As String
        SB_MyObj2Str = DBCvt_MyTrim(oValue)
    End Function

    Public Function SB_ConvertNumToEnglish(ByVal Num As Double) As String
        SB_ConvertNumToEnglish = FC_ConvertNumToEnglish(Num)
    End Function

    Public Function SB_ConvertNumToChinese(ByVal Value As Double) As String
        SB_ConvertNumToChinese = FC_ConvertNumToChinese(Value)
    End Function

    Public Function SB_ConvertHZToPY(ByVal strHZ As String) As String
        SB_ConvertHZToPY = FC_ConvertHZ2PY(strHZ)
    End Function

    Public Function SB_CvtStrToDateTime(ByVal strDateTime As String, Optional ByVal lType As Integer = 0) As String
        SB_CvtStrToDateTime = DBCvt_StrToDateTime(strDateTime, lType)
    End Function

    Public Function SB_FormatSQLString(ByVal strValue As String) As String
        SB_FormatSQLString = FC_FormatSQLString(strValue)
    End Function

    Public Function SB_AddStringCount(ByVal strOne As String, Optional ByVal lCount As Integer = 1) As String
        SB_AddStringCount = FC_AddStringCount(strOne, lCount)
    End Function

    Public Function SB_GetTwoStringSubstractCount(ByVal strOne As String, ByVal strTwo As String) As Integer
        SB_GetTwoStringSubstractCount = FC_GetTwoStringSubstractCount(strOne, strTwo)
    End Function

    Public Function SB_GetStringFixLength(ByVal strValue As String, ByVal lLen As Integer, Optional ByVal AddSpace As Boolean = False) As String
        SB_GetStringFixLength = FC_StringFixLength(strValue, lLen, AddSpace)
    End Function

    Public Function SB_AddSQLString(ByVal strUnformat As String, ByVal strAdd As String) As String
        SB_AddSQLString = FC_AddSQLString(strUnformat, strAdd)
    End Function

    Public Function SB_GetNextIndex(ByVal TableName As String, ByVal Field As String, Optional ByVal strAttachSQL As String = "", _
                                    Optional ByVal strNonDef As String = "") As String
        Using oDBConnect As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                SB_GetNextIndex = FC_GetNextIndex(oDBConnect, TableName, Field, strAttachSQL, strNonDef)
            Catch ex As Exception
                Throw ex
            Finally
                oDBConnect.Close()
                oDBConnect.Dispose()
            End Try
        End Using
    End Function

    Public Function SB_SeperateGetCount(ByVal strSeperate As String, Optional ByVal strDiv As String = ",") As Integer
        SB_SeperateGetCount = FC_SeperateGetCount(strSeperate, strDiv)
    End Function

    Public Function SB_SeperateGetItem(ByVal strSeperate As String, ByVal lItemIndex As Integer, Optional ByVal strDiv As String = ",") As String
        SB_SeperateGetItem = FC_SeperateGetItem(strSeperate, lItemIndex, strDiv)
    End Function

    Public Function SB_GetNo(ByVal strValue As String) As String
        SB_GetNo = FC_GetNo(strValue)
    End Function

    Public Function SB_MyVal(ByVal vValue As Object) As Double
        SB_MyVal = DBCvt_MyVal(vValue)
    End Function

    Public Function SB_GetTimeNow() As String
        SB_GetTimeNow = Format(Now, "yyyy-MM-dd HH:mm:ss")
    End Function

    Public Function SB_MyFormatCurrency(ByVal dValue As Double) As Double
        SB_MyFormatCurrency = Int((dValue + 0.00500001) * 100) / 100
    End Function

    Public Function SB_Base64Encode(ByVal strValue As String) As String
        SB_Base64Encode = FC_Base64Encode(strValue)
    End Function
    Public Function SB_Base64Decode(ByVal strValue As String) As String
        Try
            If strValue.Length > 0 Then
                SB_Base64Decode = FC_Base64Decode(strValue)
            Else
                SB_Base64Decode = ""
            End If
        Catch ex As Exception
            G_WriteDebug("SB_Base64Decode", strValue & "---" & Err.Description)
            SB_Base64Decode = ""
        End Try
    End Function

    Public Function SB_IsKeyExist(ByVal strTable As String, ByVal strField As String, ByVal strKey As String, _
                                  ByVal strAttSQL As String) As Boolean
        Dim strSQL As String
        Dim oDB As SqlClient.SqlConnection
        Dim rs As DataSet
        Dim ex As Exception

        strSQL = "Select " & strField & " From " & strTable & " Where " & strField & "='" & Replace(strKey, "'", "''") & "'"
        If strAttSQL <> "" Then
            strSQL = SB_AddSQLString(strSQL, strAttSQL)
        End If

        oDB = SubGetConnNet(G_strConnNet)
        Using oDB
            Try
                rs = DBSys_ExecSelectSQLNet(oDB, strSQL, "")

                If DBSys_Eof(rs) Then
                    SB_IsKeyExist = False
                    Exit Function
                End If
                SB_IsKeyExist = True
            Catch ex
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Function

    Public Function DB_MyDate(ByVal vDate As Object) As Date
        DB_MyDate = DBCvt_MyDate(vDate)
    End Function

    Public Function GetShowDate(ByVal dtDate As Date) As String
        GetShowDate = DBCvt_ShowDate(dtDate)
    End Function

#End Region

#Region "DataBase"

    Public Function DB_IsConnect() As Boolean
        DB_IsConnect = DBSys_IsDBConnect(G_Connection)
    End Function

    Public Function DB_BeginTrans() As Integer
        DB_BeginTrans = G_Connection.BeginTrans
    End Function
    Public Sub DB_CommitTrans()
        G_Connection.CommitTrans()
    End Sub
    Public Sub DB_RollbackTrans()
        G_Connection.RollbackTrans()
    End Sub

    Public Function DB_GetInsertID(ByVal strInsertSQL As String, _
                        Optional ByVal bRaiseErr As Boolean = False) As Integer
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                DB_GetInsertID = DBSys_InsertGetID(oDB, strInsertSQL, bRaiseErr)
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Function

    Public Function DB_ExecUpdateSQL(ByVal strUpdateSQL As String, _
                        Optional ByVal bRaiseErr As Boolean = False) As Boolean
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                Dim bReturn As Boolean
                Dim lEnd As Long
                Dim lMSec As Integer
                Dim lStart As Long
                Dim lTimeThan As Integer
                lStart = Now.Ticks

                bReturn = DBSys_ExecUpdateSQL(oDB, strUpdateSQL, bRaiseErr)

                lEnd = Now.Ticks
                lTimeThan = DBCvt_MyVal(DBSys_GetSystemSetMemory(10032))
                lMSec = (lEnd - lStart) / 10000
                If (lTimeThan > 0) And (lMSec > lTimeThan) Then
                    G_WriteDebug("lMSec", lMSec)
                    G_WriteDebug("lTimeThan", lTimeThan)
                    G_WriteDebug("时间超长_DB_ExecUpdateSQL", "UserNo:" & oUserData.G_strUserNo & "--" & strUpdateSQL)
                End If

                DB_ExecUpdateSQL = bReturn
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Function

    Public Function DB_ExecSelectSQL(ByVal strUpdateSQL As String, _
                        Optional ByVal bRaiseErr As Boolean = False) As Recordset

        Dim lEnd As Long
        Dim lMSec As Integer
        Dim lStart As Long
        Dim lTimeThan As Integer

        lStart = Now.Ticks
        DB_ExecSelectSQL = DBSys_ExecSelectSQL(G_Connection, strUpdateSQL, oUserData.G_strUserNo)
        lEnd = Now.Ticks
        lTimeThan = DBCvt_MyVal(DBSys_GetSystemSetMemory(10032))
        lMSec = (lEnd - lStart) / 10000
        If (lTimeThan > 0) And (lMSec > lTimeThan) Then
            G_WriteDebug("时间超长_DB_ExecSelectSQL", "UserNo:" & oUserData.G_strUserNo & "--" & strUpdateSQL)
        End If

    End Function

    Public Function DB_ExecSelectSQLSet(ByVal strUpdateSQL As String,
                        Optional ByVal bRaiseErr As Boolean = False) As DataSet

        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                Dim lEnd As Long
                Dim lMSec As Integer
                Dim lStart As Long
                Dim lTimeThan As Integer

                lStart = Now.Ticks
                DB_ExecSelectSQLSet = DBSys_ExecSelectSQLNet(oDB, strUpdateSQL, oUserData.G_strUserNo)
                lEnd = Now.Ticks
                lTimeThan = DBCvt_MyVal(DBSys_GetSystemSetMemory(10032))
                lMSec = (lEnd - lStart) / 10000
                If (lTimeThan > 0) And (lMSec > lTimeThan) Then
                    G_WriteDebug("时间超长_DB_ExecSelectSQLSet", "UserNo:" & oUserData.G_strUserNo & "--" & strUpdateSQL)
                End If
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using

    End Function

    Public Function DB_ExecSelectSQLTable(ByVal strUpdateSQL As String,
                        Optional ByVal bRaiseErr As Boolean = False) As DataTable

        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                Dim lEnd As Long
                Dim lMSec As Integer
                Dim lStart As Long
                Dim lTimeThan As Integer

                lStart = Now.Ticks
                DB_ExecSelectSQLTable = DBSys_ExecSelectSQLTable(oDB, strUpdateSQL, oUserData.G_strUserNo)
                lEnd = Now.Ticks
                lTimeThan = DBCvt_MyVal(DBSys_GetSystemSetMemory(10032))
                lMSec = (lEnd - lStart) / 10000
                If (lTimeThan > 0) And (lMSec > lTimeThan) Then
                    G_WriteDebug("时间超长_DB_ExecSelectSQLTable", "UserNo:" & oUserData.G_strUserNo & "--" & strUpdateSQL)
                End If
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using

    End Function

    Public Function DB_GetRecordSet(ByRef rs As Recordset, Optional ByVal Source As Object = Nothing, _
                    Optional ByVal CursorType As CursorTypeEnum = -1, _
                    Optional ByVal LockType As LockTypeEnum = -1, _
                    Optional ByVal Options As Int32 = -1) As Boolean

        On Error GoTo L0
        Dim lStart As Long
        Dim lMSec As Long
        Dim lEnd As Long
        Dim lTimeThan As Integer

        lStart = Now.Ticks
        rs.CursorLocation = CursorLocationEnum.adUseClient
        rs.Open(Source, G_Connection, CursorType, LockType, Options)
        lEnd = Now.Ticks
        lTimeThan = DBCvt_MyVal(Me.DB_GetSystemValue(10032))
        lMSec = (lEnd - lStart) / 10000
        If (lTimeThan > 0) And (lMSec > lTimeThan) Then
            G_WriteDebug("时间超长_DB_GetRecordSet", "UserNo:" & oUserData.G_strUserNo & "--" & Source)
        End If
        DB_GetRecordSet = True
        Exit Function
L0:
        DB_GetRecordSet = False
    End Function

    Public Function DB_GetRecordSet(ByRef rs As Recordset, ByVal strSQL As String, _
                                    Optional ByVal CursorType As CursorTypeEnum = -1, _
                                    Optional ByVal LockType As LockTypeEnum = -1, _
                                    Optional ByVal Options As Int32 = -1) As Boolean
        On Error GoTo L0
        Dim lStart As Long
        Dim lMSec As Long
        Dim lEnd As Long
        Dim lTimeThan As Integer

        lStart = Now.Ticks
        rs.CursorLocation = CursorLocationEnum.adUseClient
        rs.Open(strSQL, G_Connection, CursorType, LockType, Options)
        lEnd = Now.Ticks
        lTimeThan = DBCvt_MyVal(Me.DB_GetSystemValue(10032))
        lMSec = (lEnd - lStart) / 10000
        If (lTimeThan > 0) And (lMSec > lTimeThan) Then
            G_WriteDebug("时间超长_DB_GetRecordSet", "UserNo:" & oUserData.G_strUserNo & "--" & strSQL)
        End If
        DB_GetRecordSet = True
        Exit Function
L0:
        DB_GetRecordSet = False
    End Function

    Public Function DB_GetSystemValue(ByVal lSysType As Integer) As String
        DB_GetSystemValue = DBSys_GetSystemSetMemory(lSysType)
    End Function

    <Obsolete("此方法已经过时，请不要使用", True)>
    Public Function DB_GetSysSetSQL(ByVal lSysSetIdx As Integer, ByVal strParas As String) As String
        DB_GetSysSetSQL = GetSysSetSQL(lSysSetIdx, strParas)
    End Function

    Public Function DB_GetFieldCaption(ByVal lCapIdx As Integer) As String
        DB_GetFieldCaption = DBSys_GetFieldCaption(oUserData.G_lLanguage, lCapIdx)
    End Function
    Public Function DB_GetFieldCapDesc(ByVal lCapIdx As Integer) As String
        DB_GetFieldCapDesc = DBSys_GetFieldCapDesc(oUserData.G_lLanguage, lCapIdx)
    End Function

    Public Function DB_ConstConvert(ByVal bList As Boolean, ByVal lConvertType As Integer, ByVal lConstValue As Integer) As String
        DB_ConstConvert = DBSys_ConvertConst(oUserData.G_lLanguage, bList, lConvertType, lConstValue, oUserData.G_lBaseCurrType)
    End Function

    Public Function DB_ConstGetAll(ByVal bList As Boolean, ByVal lConstValue As Integer) As String
        Try
            DBSys_CheckArray()
            DB_ConstGetAll = G_Array.GetAllConst(bList, lConstValue)
        Catch ex As Exception
            G_WriteDebug("DB_ConstGetAll", ErrorToString)
            DB_ConstGetAll = ""
        End Try
    End Function

#End Region

#Region "Check"
    Public Function CK_CheckAirMasterBL(ByVal strKey As String) As Boolean
        CK_CheckAirMasterBL = FC_CheckAirMasterBL(strKey)
    End Function
    Public Function CK_CheckContainerCode(ByVal strContainerCode As String) As Boolean
        CK_CheckContainerCode = FC_CheckContainerCode(strContainerCode)
    End Function

    Public Function CK_GetFormInputChk(ByVal lSysIdx As Integer) As String
        Dim i As Integer
        Dim strMsg As String
        Dim strFieldName As String
        Dim strFieldCpt As String
        Dim strGet As String

        strGet = ""
        strFieldCpt = DB_GetSystemValue(lSysIdx)
        strMsg = ""
        For i = 1 To FC_SeperateGetCount(strFieldCpt, ",")
            strFieldName = FC_SeperateGetItem(strFieldCpt, i, ",")
            Select Case LCase(Left(strFieldName, 2))
                Case "nm"

                    strGet = strGet & "if (document.all('" & strFieldName & "_ctlMain').value.length==0 | document.all('" & strFieldName & "_ctlMain').value=='0') {strMsgCtl=strMsgCtl+document.all('" & strFieldName & "').innerText+' " & DBSys_GetFieldCaption(oUserData.G_lLanguage, 6000333) & "';this.document.all('" & strFieldName & "').style.color='red';}else this.document.all('" & strFieldName & "').style.color='';" & vbCrLf
                Case "ch"
                    strGet = strGet & "if (_getv(document.all('" & strFieldName & "')).length==0){strMsgCtl=strMsgCtl+document.all('" & strFieldName & "').innerText+' " & DBSys_GetFieldCaption(oUserData.G_lLanguage, 6000333) & "';;this.document.all('" & strFieldName & "').style.color='red';}else this.document.all('" & strFieldName & "').style.color='';" & vbCrLf
                Case "mt"
                    strGet = strGet & "if (document.all('" & strFieldName & "_ctlMain').value.length==0 || document.all('" & strFieldName & "_ctlMain').value.indexOf('/')<=0) {strMsgCtl=strMsgCtl+document.all('" & strFieldName & "').innerText+' " & DBSys_GetFieldCaption(oUserData.G_lLanguage, 6000334) & "';this.document.all('" & strFieldName & "').style.color='red';}else this.document.all('" & strFieldName & "').style.color='';" & vbCrLf
                Case "ct"
                    strGet = strGet & "if (document.all('" & strFieldName & "_ctlMain').value<0) {strMsgCtl=strMsgCtl+document.all('" & strFieldName & "').firstChild.innerText+' " & DBSys_GetFieldCaption(oUserData.G_lLanguage, 6000334) & "';this.document.all('" & strFieldName & "').style.color='red';}else this.document.all('" & strFieldName & "').style.color='';" & vbCrLf
                Case Else
                    strGet = strGet & "if (document.all('" & strFieldName & "_ctlMain').value.length==0) {strMsgCtl=strMsgCtl+document.all('" & strFieldName & "').innerText+' " & DBSys_GetFieldCaption(oUserData.G_lLanguage, 6000334) & "';this.document.all('" & strFieldName & "').style.color='red';}else this.document.all('" & strFieldName & "').style.color='';" & vbCrLf
            End Select
        Next

        CK_GetFormInputChk = strGet

    End Function

#End Region

#Region "Service"
    Public Function SV_GetAirFeeWeightCount(ByVal dWeight As Double, ByVal dVolumn As Double) As Double
        SV_GetAirFeeWeightCount = FC_GetAirFeeWeightCount(dWeight, dVolumn)
    End Function
    Public Function SV_GetSeaFeeWeightCount(ByVal dWeight As Double, ByVal dVolumn As Double) As Double
        SV_GetSeaFeeWeightCount = FC_GetSeaFeeWeightCount(dWeight, dVolumn)
    End Function

    Public Function SV_GetHBLShareBitValue(ByVal lHBillID As Integer) As Integer
        SV_GetHBLShareBitValue = FC_GetHBLShareBitValue(G_Connection, lHBillID)
    End Function

    Public Function SV_IsHBLShare(ByVal lIDsType As SysConst.SvcIDOrderBillConstants, ByVal lHBLBitValue As Integer) As Boolean
        '功    能:根据子单号的委托方是否订舱类别是否等于父单号的订舱类别
        If (lHBLBitValue And lIDsType) <> 0 Then
            SV_IsHBLShare = False
        Else
            SV_IsHBLShare = True
        End If

    End Function

    Public Function SV_GetDefTsExchRate(lCurrType As Integer, Optional strAttSQL As String = "") As Decimal
        Dim bdOne As Decimal

        If lCurrType = 0 Then
            Return 1
        End If
        Try
            bdOne = Me.GetDefTsExchRateSub(lCurrType, " And DepartmentNo='" & Replace(Me.LG_GetParaStr(100), "'", "''") & "'" & strAttSQL)
            If bdOne > 0 Then
                '不是本位币而且汇率设置正确，返回
                Return bdOne
            End If
            SV_GetDefTsExchRate = Me.GetDefTsExchRateSub(lCurrType, " And BaseCurrText='" & Me.DB_ConstConvert(True, 41, Me.LG_GetParaInt(101)) & "'" & strAttSQL)
        Catch ex As Exception
            SV_GetDefTsExchRate = 0
        End Try
    End Function

    Public Function SV_GetDefTsExchRate(lFromCurrType As Integer, lToCurrType As Integer, strAttSQL As String) As Decimal
        '将数量义币值兑换为目标币值
        Dim bdExchRateSrc As Decimal
        Dim bdExchRateDst As Decimal
        Dim bdOne As Decimal

        '相同币值直接返回
        If lFromCurrType = lToCurrType Then
            Return 1
        End If
        bdOne = 1
        Try
            If lToCurrType = 0 Then
                '转换为人民币(本位币全部认为是人民币)
                bdOne = Me.GetDefTsExchRateSub(lFromCurrType, strAttSQL)
            ElseIf lFromCurrType = 0 Then
                bdOne = 1 / Me.GetDefTsExchRateSub(lToCurrType, strAttSQL)
            Else
                bdExchRateSrc = Me.GetDefTsExchRateSub(lFromCurrType, strAttSQL)
                bdExchRateDst = Me.GetDefTsExchRateSub(lToCurrType, strAttSQL)
                bdOne = bdExchRateSrc / bdExchRateDst
            End If
        Catch ex As Exception
            bdOne = 1
            G_WriteDebug("GetDefTsExchRate", "Error=" & ex.Message & " FromCurr=" & lFromCurrType & " ToCurr=" & lToCurrType & " AttSQL=" & strAttSQL)
        End Try
        SV_GetDefTsExchRate = bdOne
    End Function

    Public Function SV_GetDefTsExchRate(ByVal lFromCurrType As Integer, ByVal lToCurrType As Integer, ByVal dtExchDate As Date) As Decimal
        Dim strAttSql As String
        strAttSql = " And ExchDate<='" & Format(dtExchDate, "yyyy-MM-dd") & " 23:59:59'"
        SV_GetDefTsExchRate = Me.SV_GetDefTsExchRate(lFromCurrType, lToCurrType, strAttSql)
    End Function

    Private Function GetDefTsExchRateSub(ByVal lCurrType As Integer, strAttSQL As String) As Decimal
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                Dim rs As DataSet
                Dim strSQL As String
                strSQL = "Select Top 1 ExchRate From TsExchRate Where CurrTo=" & lCurrType.ToString & strAttSQL & " Order By ExchDate Desc"

                rs = DBSys_ExecSelectSQLNet(oDB, strSQL, "")
                If Not DBSys_Eof(rs) Then
                    GetDefTsExchRateSub = SB_MyVal(rs.Tables(0).Rows(0)("ExchRate"))
                    Exit Function
                End If
                GetDefTsExchRateSub = 1
            Catch ex As Exception
                GetDefTsExchRateSub = 1
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Function

    Public Function SV_GetAirRateClass(ByVal lOrderBillID As Integer, ByVal dFeeWeight As Double, ByRef dUnirPrice As Double) As String
        SV_GetAirRateClass = FC_GetAirRateClass(G_Connection, lOrderBillID, dFeeWeight, dUnirPrice)
    End Function

    Public Function SV_GetHBillTotal(ByVal lTabType As SysConst.SvcTabShareTypeConstants, ByVal lBillKey As Integer) As String
        SV_GetHBillTotal = FC_GetHBillTotalSQL(oUserData.G_lLanguage, G_Connection, lTabType, lBillKey)
    End Function

    Public Function SV_UpdateOrderBillProfit(lOrderBillID As Integer) As Boolean
        If lOrderBillID < 1 Then
            Return False
        End If
        Try
            Return FC_UpdateOrderBillProfit(G_Connection, lOrderBillID)
        Catch ex As Exception
            G_WriteDebug("SV_UpdateOrderBillProfit", "OBLID=" & lOrderBillID.ToString & "---" & ex.ToString)
        End Try
    End Function

    Public Function SV_GetSubOrderBillID(ByVal lTableType As SysConst.SvcTabShareTypeConstants, ByVal lMasterKey As Integer, ByVal lIDIndex As SysConst.SvcIDOrderBillConstants) As Integer
        SV_GetSubOrderBillID = FC_GetSubOrderBillID(oUserData.G_lLanguage, G_Connection, lTableType, lMasterKey, lIDIndex)
    End Function

#End Region

#Region "FlowNo"
    Public Function FL_GenerateFlowNo(ByVal lFlowNoIndex As Integer, Optional ByVal strParameter As String = "") As String
        Dim strFlowNo As String = ""
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                strFlowNo = GetFlowNo(oUserData, G_Connection, lFlowNoIndex, strParameter)
                If strFlowNo.Length = 0 Then
                    System.Threading.Thread.Sleep(100)
                    strFlowNo = GetFlowNo(oUserData, G_Connection, lFlowNoIndex, strParameter)
                End If
                If strFlowNo.Length = 0 Then
                    System.Threading.Thread.Sleep(500)
                    strFlowNo = GetFlowNo(oUserData, G_Connection, lFlowNoIndex, strParameter)
                End If
                FL_GenerateFlowNo = strFlowNo
            Catch ex As Exception
                FL_GenerateFlowNo = strFlowNo
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Function

#End Region

#Region "Convert "
    Public Function CO_ConvertToString(ByVal ConstantsType As SysConst.AllConstants, ByVal lValue As Integer) As String
        CO_ConvertToString = DBSys_ConvertConst(oUserData.G_lLanguage, False, CInt(ConstantsType), lValue, oUserData.G_lBaseCurrType)
    End Function
#End Region

#Region "Login"
    Public Function LG_Login(ByVal strUid As String, ByVal strPwd As String, ByVal lLoginType As Integer, _
                             ByRef oForm As Page, ByVal strCertCode As String) As Boolean
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                LG_Login = LGFC_Login(oUserData, oDB, strUid, strPwd, lLoginType, strErrorMsg, oForm, strCertCode)
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using

    End Function

    Public Function LG_GetAutoLoginPara(ByVal lMainKey As Integer, ByVal lLoginType As Integer, _
                        ByVal strUID As String, ByVal strPwd As String, ByVal bThisPageOnly As Boolean, strPageName As String) As String
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                LG_GetAutoLoginPara = GetAutoLoginPara(oDB, lMainKey, lLoginType, strUID, strPwd, bThisPageOnly, strPageName)
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Function

    Public Function LG_WriteToLog(ByVal strLog As String, Optional ByVal lLogLevelType As Integer = 0) As Boolean
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                LG_WriteToLog = LGFC_WriteToLog(oUserData.G_strUserNo, oDB, strLog, lLogLevelType, -1, -1)
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Function
    Public Function LG_WriteToLog(ByVal strLog As String, ByVal lMainKeyID As Integer, ByVal lSubKeyID As Integer, ByVal lLogLevelType As Integer) As Boolean
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                LG_WriteToLog = LGFC_WriteToLog(oUserData.G_strUserNo, oDB, strLog, lLogLevelType, lMainKeyID, lSubKeyID)
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Function

    Public Function LG_GetParaStr(ByVal lIdx As Integer) As String
        LG_GetParaStr = LGFC_GetParaStr(oUserData, lIdx)
    End Function

    Public Function LG_SetParaStr(ByVal lIdx As Integer, ByVal strPara As String) As Boolean
        LG_SetParaStr = LGFC_SetParaStr(oUserData, lIdx, strPara)
    End Function

    Public Function LG_GetParaInt(ByVal lIdx As Integer) As Integer
        LG_GetParaInt = LGFC_GetParaInt(oUserData, lIdx)
    End Function
    Public Function LG_SetParaInt(ByVal lIdx As Integer, ByVal lPara As Integer) As Boolean
        LG_SetParaInt = LGFC_SetParaInt(oUserData, lIdx, lPara)
    End Function

#End Region

#Region "Maintain"

    Public Function MT_ExactSearch(ByVal lMaintainType As SysConst.MaintainTypeConstants, ByVal strNo As String, ByRef strSubNo As String, ByRef strMainName As String, ByRef strSubName As String) As Boolean
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                If SB_MyVal(DBSys_GetSystemSetMemory(10025)) = 0 Then '0:数据库读取 1：Redis方案
                    MT_ExactSearch = MTSvc_ExactSearch(oDB, lMaintainType, strNo, strSubNo, strMainName, strSubName)
                Else
                    Dim strRes As String
                    Dim i As Integer
                    Dim strArray() As String
                    Dim strNo1, strNo2, strNo3 As String
                    strRes = Redis_CvtNo2Code(CInt(lMaintainType), strNo)
                    If strRes.Length > 0 Then
                        strNo1 = MTSvc_GetMaintainFieldName(lMaintainType, 3, 0)
                        strNo2 = MTSvc_GetMaintainFieldName(lMaintainType, 4, 0)
                        strNo3 = MTSvc_GetMaintainFieldName(lMaintainType, 2, 0)
                        strArray = strRes.Split("@"c)
                        For i = 0 To strArray.Length - 1
                            If strNo1.Length > 0 And strArray(i) = strNo1 Then
                                strMainName = strArray(i + 1)
                            End If
                            If strNo2.Length > 0 And strArray(i) = strNo2 Then
                                strSubName = strArray(i + 1)
                            End If
                            If strNo3.Length > 0 And strArray(i) = strNo3 Then
                                strSubNo = strArray(i + 1)
                            End If
                        Next
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Function
    Public Function MT_GetFieldContent(ByVal lMaintainType As SysConst.MaintainTypeConstants, ByVal strNo As String) As String
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                If SB_MyVal(DBSys_GetSystemSetMemory(10025)) = 0 Then '0:数据库读取 1：Redis方案
                    MT_GetFieldContent = MTSvc_GetFieldContent(oDB, lMaintainType, strNo)
                Else
                    Dim strR, strRes As String
                    Dim i As Integer
                    Dim strArray() As String
                    Dim strNo2, strNo3 As String
                    strR = ""
                    strRes = Redis_CvtNo2Code(CInt(lMaintainType), strNo)
                    If strRes.Length > 0 Then
                        strNo2 = MTSvc_GetMaintainFieldName(lMaintainType, 3, 0)
                        strNo3 = MTSvc_GetMaintainFieldName(lMaintainType, 4, 0)
                        strArray = strRes.Split("@"c)
                        For i = 0 To strArray.Length - 1
                            If lMaintainType = SysConst.MaintainTypeConstants.rgPort Then
                                If strNo3.Length > 0 And strArray(i) = strNo3 Then
                                    strR = strArray(i + 1)
                                End If
                            Else
                                If strNo2.Length > 0 And strArray(i) = strNo2 Then
                                    strR = strArray(i + 1)
                                End If
                            End If

                        Next
                        Return strR
                    Else
                        Return ""
                    End If
                End If
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Function
    Public Function MT_GetMaintainFieldName(ByVal lMTType As SysConst.MaintainTypeConstants, _
            ByVal lFieldType As Integer) As String
        MT_GetMaintainFieldName = MTSvc_GetMaintainFieldName(lMTType, lFieldType, oUserData.G_lLanguage)
    End Function
    Public Function MT_GetMaintainSelSQL(ByVal lMTType As SysConst.MaintainTypeConstants) As String
        Dim lLang As Integer
        lLang = oUserData.G_lLanguage
        If SB_MyVal(DBSys_GetSystemSetMemory(10023)) = 1 Then
            lLang = 0
        End If
        MT_GetMaintainSelSQL = MTSvc_GetMaintainSelSQL(lLang, lMTType)
    End Function

    Public Function MT_GetChildKey(ByVal lMTType As SysConst.MaintainTypeConstants, ByVal strFatherNo As String, _
                ByVal strAttachSQL As String) As String
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                MT_GetChildKey = FC_GetChildCode(oDB, lMTType, strFatherNo, strAttachSQL)
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Function

#End Region

#Region "System"
    Public Function Sys_ConnString(ByVal lType As Integer) As String
        Sys_ConnString = SysDB_ConnString(lType)
    End Function

    Public Function Sys_CofigString(ByVal strKey As String) As String
        Sys_CofigString = SysDB_ConfigString(strKey)
    End Function

    Public Sub Sys_WriteDebug(ByVal strCaption As String, ByVal strDebug As String)
        G_WriteDebug(strCaption, strDebug)
    End Sub

    Public Function Sys_GetSysPara(ByVal lType As Integer, _
                                   ByVal lSubType As Integer, _
                                   ByVal strPara As String, _
                                   Optional ByVal strSubPara As String = "") As String
        Sys_GetSysPara = ""
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                Select Case lType
                    Case 500000001, 500000002, 500000003, _
                            500000010, 500000011, 500000020, 500000021, 511100001, _
                            987654321, 128645312, _
                            100541000, 100541001
                        Sys_GetSysPara = HW_GetSysPara(oDB, lType, lSubType, strPara, strSubPara)
                    Case 100
                        Dim rsOne As DataSet
                        Dim i As Integer
                        Dim lPrvValue As Integer
                        Dim strSetPara As String, strSQL As String
                        strSetPara = ""
                        If DBCvt_MyVal(DBSys_GetSystemSetMemory(10200)) > 0 Then
                            strSetPara = strSetPara & strPara & ".SetParaInt(3,1);"
                            strSetPara = strSetPara & strPara & ".SetParaInt(2,1);"
                        Else
                            strSetPara = strSetPara & strPara & ".SetParaInt(3,0);"
                            strSetPara = strSetPara & strPara & ".SetParaInt(2,0);"
                        End If

                        If DBCvt_MyVal(DBSys_GetSystemSetMemory(10199)) = 100 Then
                            strSetPara = strSetPara & strPara & ".SetParaInt(998877888,100);"
                        End If
                        strSetPara = strSetPara & strPara & ".SetParaStr(1,'" & LG_GetParaStr(101) & "');"
                        If DBCvt_MyVal(DBSys_GetSystemSetMemory(10204)) > 0 Then
                            strSetPara = strSetPara & strPara & ".SetParaInt(5,1);"
                        Else
                            strSetPara = strSetPara & strPara & ".SetParaInt(5,0);"
                        End If

                        lPrvValue = PV_GetPreviligeValue(19) And 2 ^ 17
                        If lPrvValue > 0 Then
                            strSetPara = strSetPara & strPara & ".SetParaStr(3,'" & LG_GetParaStr(100) & "&PrvOhterDep=1');"
                        Else
                            strSetPara = strSetPara & strPara & ".SetParaStr(3,'" & LG_GetParaStr(100) & "');"
                        End If

                        If oUserData.G_strUserNo.Length > 0 Then
                            If (PV_GetPreviligeValue(19) And 2 ^ 15) > 0 Then
                                strSetPara = strSetPara & strPara & ".SetParaInt(4,0);"
                            Else
                                strSetPara = strSetPara & strPara & ".SetParaInt(4,1);"
                            End If
                        Else
                            strSetPara = strSetPara & strPara & ".SetParaInt(4,0);"
                        End If
                        i = GetAWReportValue()
                        If i = 3 Then
                            strSetPara = strSetPara & strPara & ".SetParaInt(4,1);"
                        End If
                        strSetPara = strSetPara & strPara & ".SetParaStr(0,'" & strSubPara & "');"

                        strSetPara = strSetPara & strPara & ".SetParaStr(2,'" & strSubPara & "');"

                        strSQL = "Select EmployeeNameC,EmployeeNameE,Tel from MTEmployee Where EmployeeNo='" & Replace(LG_GetParaStr(101), "'", "''") & "'"
                        rsOne = DBSys_ExecSelectSQLNet(oDB, strSQL, "")
                        If Not DBSys_Eof(rsOne) Then
                            strSetPara = strSetPara & strPara & ".SetParaStr(6,'" & DBCvt_MyTrim(rsOne.Tables(0).Rows(0)("EmployeeNameC")) & "');"
                            strSetPara = strSetPara & strPara & ".SetParaStr(7,'" & DBCvt_MyTrim(rsOne.Tables(0).Rows(0)("EmployeeNameE")) & "');"
                            strSetPara = strSetPara & strPara & ".SetParaStr(8,'" & DBCvt_MyTrim(rsOne.Tables(0).Rows(0)("Tel")) & "');"
                        End If
                        If DBCvt_MyVal(DBSys_GetSystemSetMemory(10206)) > 0 Then
                            strSetPara = strSetPara & strPara & ".SetParaInt(8,1);"
                        Else
                            strSetPara = strSetPara & strPara & ".SetParaInt(8,0);"
                        End If
                        If DBCvt_MyVal(DBSys_GetSystemSetMemory(10207)) > 0 Then
                            strSetPara = strSetPara & strPara & ".SetParaInt(9,1);"
                        Else
                            strSetPara = strSetPara & strPara & ".SetParaInt(9,0);"
                        End If

                        If DBSys_GetSystemSetMemory(10201).Length > 0 Then
                            strSetPara = strSetPara & DBSys_GetSystemSetMemory(10201) & vbCrLf
                        End If

                        Sys_GetSysPara = strSetPara
                    Case 101
                        Dim strSetPara As String
                        strSetPara = ""
                        If DBCvt_MyVal(DBSys_GetSystemSetMemory(10200)) > 0 Then
                            strSetPara = strSetPara & "call " & strPara & ".SetParaInt(3,1)" & vbCrLf
                            strSetPara = strSetPara & "call " & strPara & ".SetParaInt(2,1)" & vbCrLf
                        Else
                            strSetPara = strSetPara & "call " & strPara & ".SetParaInt(3,0)" & vbCrLf
                            strSetPara = strSetPara & "call " & strPara & ".SetParaInt(2,0)" & vbCrLf
                        End If
                        If Val(DBSys_GetSystemSetMemory(10201)) > 0 Then
                            strSetPara = strSetPara & "call " & strPara & ".SetParaInt(4,0)" & vbCrLf
                        End If
                        strSetPara = strSetPara & "call " & strPara & ".SetParaStr(1,""" & LG_GetParaStr(101) & """)" & vbCrLf
                        strSetPara = strSetPara & "call " & strPara & ".SetParaStr(0,""" & strSubPara & """)" & vbCrLf

                        strSetPara = strSetPara & "call " & strPara & ".SetParaStr(2,""" & strSubPara & """)" & vbCrLf

                        Sys_GetSysPara = strSetPara
                    Case 8888   'Encrypt
                        Sys_GetSysPara = Sys_Encrypt(strPara, "KEY_ONE_")
                    Case 8889   'Decrypt
                        Sys_GetSysPara = Sys_Decrypt(strPara, "KEY_ONE_")
                    Case 8890   'Encrypt
                        Sys_GetSysPara = Sys_Encrypt(strPara, "KEY_TWO_")
                    Case 8891   'Decrypt
                        Sys_GetSysPara = Sys_Decrypt(strPara, "KEY_TWO_")
                    Case 8892   'Encrypt
                        Sys_GetSysPara = Sys_OAEncrypt(strPara)
                    Case 8893   'Decrypt
                        Sys_GetSysPara = Sys_OADecrypt(strPara)
                    Case 8894   'Encrypt
                        Sys_GetSysPara = Sys_Encrypt(strPara, strSubPara)
                    Case 8895   'Decrypt
                        Sys_GetSysPara = Sys_Decrypt(strPara, strSubPara)
                    Case 187849872
                        Sys_GetSysPara = Sys_PrintEncrypt()
                End Select

            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Function


#Region "私有函数"
    Private Function GetAWReportValue() As Integer
        GetAWReportValue = 0
        Try
            Dim strAWReportCode As String
            strAWReportCode = SB_Base64Decode(DBSys_GetSystemSetMemory(10199))
            If strAWReportCode.Length > 0 Then
                GetAWReportValue = (Val(Right(strAWReportCode, 2)) - 8) / 10
            End If
        Catch ex As Exception
        End Try
    End Function
#End Region

    Public Function Sys_SetSysPara(ByVal lType As Integer, _
                                   ByVal lSubType As Integer, _
                                   ByVal strPara As String, _
                                   ByVal strSubPara As String) As String
        Sys_SetSysPara = ""
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                Select Case lType
                    Case 100
                        SysCerCheckSvrValid(oDB, 0, DBSys_GetSystemSetMemory(10000), 0, "", "TEST", DBSys_GetSystemSetMemory(10015))
                    Case 101
                        SysDBCheckIsSvrRegist(0, oDB, Sys_SetSysPara)
                End Select
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
        Sys_SetSysPara = ""
    End Function
#End Region

#Region "Email"

    Public Function Sys_EMailSendMail(ByVal strHost As String, _
                                        ByVal strUID As String, _
                                        ByVal strPWD As String, _
                                        ByVal strFrom As String, _
                                        ByVal strTo As String, _
                                        ByVal strBCC As String, _
                                        ByVal strCC As String, _
                                        ByVal strSubject As String, _
                                        ByVal strBody As String, _
                                        Optional ByVal strHTMLBody As String = "", _
                                        Optional ByVal strCharSet As String = "GB2312", _
                                        Optional ByVal strAttFile1 As String = "", _
                                        Optional ByVal strAttFile2 As String = "", _
                                        Optional ByVal strAttFile3 As String = "") As Boolean
        Sys_EMailSendMail = FC_EMailSendMail(strHost, strUID, strPWD, _
                                         strFrom, strTo, strBCC, strCC, strSubject, strBody, _
                                         strHTMLBody, strCharSet, strAttFile1, strAttFile2, strAttFile3)
    End Function

#End Region

#Region "Message"
    '内部消息
    Public Function Sys_MSGSendInner(ByVal lMsgType As Integer, _
                ByVal strToPerson As String, ByVal strSubstract As String, _
                ByVal strContent As String, ByVal lLevelCount As Integer, _
                ByVal dtValidToDate As Date, ByVal strMsgNote As String, _
                ByVal strHTMLLink As String, ByVal bValidFlag As Boolean, _
                ByVal bAutoDelFlag As Boolean, _
                Optional ByVal lStatus As Integer = 0) As Boolean
        Dim i As Integer, iMsgID As Integer
        Dim strMsgSQL As String
        Dim strSQL As String, strToP As String
        Dim oDB As SqlClient.SqlConnection
        strMsgSQL = GetInsertSQLMsgMessage(oUserData, lMsgType, strSubstract, _
                       strContent, lLevelCount, dtValidToDate, strMsgNote, strHTMLLink, _
                       bValidFlag, bAutoDelFlag, lStatus, "", -1, -1, -1, -1, -1, -1, -1)

        oDB = SubGetConnNet(G_strConnNet)
        Using oDB
            Try
                iMsgID = DBSys_InsertGetID(oDB, strMsgSQL, False)
                If iMsgID > 0 Then
                    For i = 1 To SB_SeperateGetCount(strToPerson, ";")
                        strToP = SB_SeperateGetItem(strToPerson, i, ";")
                        If strToP.Length > 0 Then
                            strSQL = GetInsertSQLMsgToPerson(iMsgID, strToP, bAutoDelFlag)
                            DBSys_ExecUpdateSQL(oDB, strSQL, False)
                        End If
                    Next
                    Sys_MSGSendInner = True
                Else
                    Sys_MSGSendInner = False
                End If
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using

    End Function

    Public Function Sys_MSGSendInner(ByVal lMsgType As Integer, _
            ByVal strToPerson As String, ByVal strSubstract As String, _
            ByVal strContent As String, ByVal lLevelCount As Integer, _
            ByVal dtValidToDate As Date, ByVal strMsgNote As String, _
            ByVal strHTMLLink As String, ByVal bValidFlag As Boolean, _
            ByVal bAutoDelFlag As Boolean, ByVal lStatus As Integer, ByVal strDepartmentNo As String, _
            Optional ByVal lMainID As Integer = -1, _
            Optional ByVal lSubID As Integer = -1, _
            Optional ByVal lOut1ID As Integer = -1, _
            Optional ByVal lOut2ID As Integer = -1, _
            Optional ByVal lOut3ID As Integer = -1, _
            Optional ByVal lOut4ID As Integer = -1, _
            Optional ByVal lOut5ID As Integer = -1) As Boolean
        If strDepartmentNo.Length = 0 Then
            strDepartmentNo = LG_GetParaStr(101)
        End If
        Dim i As Integer, iMsgID As Integer
        Dim strMsgSQL As String
        Dim strSQL As String, strToP As String
        Dim oDB As SqlClient.SqlConnection
        strMsgSQL = GetInsertSQLMsgMessage(oUserData, lMsgType, strSubstract, _
                       strContent, lLevelCount, dtValidToDate, strMsgNote, strHTMLLink, _
                       bValidFlag, bAutoDelFlag, lStatus, strDepartmentNo, lMainID, lSubID, lOut1ID, lOut2ID, lOut3ID, lOut4ID, lOut5ID)

        oDB = SubGetConnNet(G_strConnNet)
        Using oDB
            Try
                iMsgID = DBSys_InsertGetID(oDB, strMsgSQL, False)
                If iMsgID > 0 Then
                    For i = 1 To SB_SeperateGetCount(strToPerson, ";")
                        strToP = SB_SeperateGetItem(strToPerson, i, ";")
                        If strToP.Length > 0 Then
                            strSQL = GetInsertSQLMsgToPerson(iMsgID, strToP, bAutoDelFlag)
                            DBSys_ExecUpdateSQL(oDB, strSQL, False)
                        End If
                    Next
                    Sys_MSGSendInner = True
                Else
                    Sys_MSGSendInner = False
                End If
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using

    End Function

    '短信发送
    Public Function Sys_MSGSendSMS(ByVal strMsgSMS As String, ByVal strToMobile As String) As Boolean

    End Function

#End Region

#Region "Privilige"
    Public Function PV_GetFormOPPrv(ByVal lFormIdx As Integer) As SysConst.PrvFormOperatorConstants
        Dim pvOP As SysConst.PrvFormOperatorConstants = SysConst.PrvFormOperatorConstants.FormDelete
        Dim strSQL As String
        strSQL = "select PvValIndex,PvBitIndex from SysFormList where FormListIndex=" & lFormIdx
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                Dim rs As DataSet
                rs = DBSys_ExecSelectSQLNet(oDB, strSQL, "")
                If Not DBSys_Eof(rs) Then
                    pvOP = GetFormPrevilige(oUserData, DBCvt_MyVal(rs.Tables(0).Rows(0)("PvValIndex")), DBCvt_MyVal(rs.Tables(0).Rows(0)("PvBitIndex")))
                End If
                PV_GetFormOPPrv = pvOP
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Function

    Public Function PV_ConvertSQLVar(ByVal strSQL As String) As String
        PV_ConvertSQLVar = ConvertAppSetSQL(oUserData, UCase(strSQL))
    End Function

    Public Function PV_GetObjectPrv(ByRef obj As Object, ByVal lFormIdx As Integer) As SysConst.PrvFormOperatorConstants
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                PV_GetObjectPrv = GetObjectPrevilige(oUserData, oDB, obj, lFormIdx)
            Catch ex As Exception
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Function

    Public Function PV_GetFormAttSQL(ByVal lFormIdx As Integer) As String
        If DBCvt_MyVal(DBSys_GetSystemSetMemory(10025)) = 0 Then '0:数据库读取 1：Redis方案
            Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
                Try
                    PV_GetFormAttSQL = FC_GetPrvAttachSQL(oUserData, oDB, lFormIdx, oUserData.G_lPreviligeID)
                Catch ex As Exception
                    Throw ex
                Finally
                    oDB.Close()
                    oDB.Dispose()
                End Try
            End Using
        Else
            PV_GetFormAttSQL = ConvertAppSetSQL(oUserData, Redis_CvtCode2No("SysPreviligeQrySQL", lFormIdx & "_" & oUserData.G_lPreviligeID))
        End If

    End Function
    Public Function PV_GetPreviligeValue(ByVal lPreviligeIndex As Integer) As Integer
        PV_GetPreviligeValue = LGFC_GetParaInt(oUserData, 1100 + lPreviligeIndex)
    End Function

#End Region

#Region "Web"
    Public Function Web_CheckConnect(ByRef oForm As Page, Optional ByRef lErrorType As Integer = 0) As Boolean
        Web_CheckConnect = WebSS_CheckConnect(oUserData, oForm, strErrorMsg, lErrorType)
    End Function
    Public Sub Web_CheckApp(ByVal lType As Integer, _
        ByRef oApp As HttpApplicationState, ByVal strSessionID As String)
        WebSS_CheckApp(lType, oApp, strSessionID)
    End Sub
#End Region

#Region "Redis"
    '18. Redis数据管理
    '181.Redis Database基本管理
    'Redis Database是以Key-Value方式管理数据,我们在理解方便起见,把"表名(Table),字段名(Field),值(Value)",其中"表名_字段名"组成所谓的Key.我们把Value称为Data

    Public Function Redis_CvtCode2No(ByVal strTable As String, ByVal strKey As String) As String
        Try
            Dim oRedis As ConnectionMultiplexer
            oRedis = SubRedisGetConn()
            If Not oRedis Is Nothing Then
                SubRedisChkData(oRedis)
                Redis_CvtCode2No = SubCvtCode2No(oRedis, strTable, strKey.ToUpper)
            Else
                Redis_CvtCode2No = ""
            End If
        Catch ex As Exception
            G_WriteDebug("Redis_CvtCode2No", ex.Message)
            Redis_CvtCode2No = ""
        End Try
    End Function

    Public Function Redis_CvtCode2No(ByVal lMTType As SysConst.MaintainTypeConstants, ByVal strField As String, ByVal strKey As String) As String
        Try
            Dim oRedis As ConnectionMultiplexer
            oRedis = SubRedisGetConn()
            If Not oRedis Is Nothing Then
                SubRedisChkData(oRedis)
                Dim strField1 As String
                strField1 = MT_GetMaintainFieldName(lMTType, 0) & "_" & strField
                Redis_CvtCode2No = SubCvtCode2No(oRedis, strField1, strKey.ToUpper)
            Else
                Redis_CvtCode2No = ""
            End If
        Catch ex As Exception
            G_WriteDebug("Redis_CvtCode2No", ex.Message)
            Redis_CvtCode2No = ""
        End Try
    End Function

    Public Function Redis_CvtNo2Code(ByVal strTable As String, ByVal strKey As String) As String
        Try
            Dim oRedis As ConnectionMultiplexer
            oRedis = SubRedisGetConn()
            If Not oRedis Is Nothing Then
                SubRedisChkData(oRedis)
                Redis_CvtNo2Code = SubCvtNo2Code(oRedis, strTable, strKey.ToUpper)
            Else
                Redis_CvtNo2Code = ""
            End If
        Catch ex As Exception
            G_WriteDebug("Redis_CvtCode2No", ex.Message)
            Redis_CvtNo2Code = ""
        End Try
    End Function
    Public Function Redis_CvtNo2Code(ByVal lMTType As Integer, ByVal strKey As String) As String
        Try
            Dim oRedis As ConnectionMultiplexer
            oRedis = SubRedisGetConn()
            If Not oRedis Is Nothing Then
                SubRedisChkData(oRedis)
                Dim strField1 As String
                strField1 = MT_GetMaintainFieldName(CType(lMTType, SysConst.MaintainTypeConstants), 0)
                Redis_CvtNo2Code = SubCvtNo2Code(oRedis, strField1, strKey.ToUpper)
            Else
                Redis_CvtNo2Code = ""
            End If
        Catch ex As Exception
            G_WriteDebug("Redis_CvtNo2Code", ex.Message)
            Redis_CvtNo2Code = ""
        End Try
    End Function

    Public Function Redis_NoExist(ByVal strTable As String, ByVal strKey As String) As Boolean
        Try
            Dim oRedis As ConnectionMultiplexer
            oRedis = SubRedisGetConn()
            If Not oRedis Is Nothing Then
                SubRedisChkData(oRedis)
                Redis_NoExist = SubNoExist(oRedis, strTable, strKey.ToUpper)
            Else
                Redis_NoExist = False
            End If
        Catch ex As Exception
            G_WriteDebug("Redis_NoExist", ex.Message)
            Redis_NoExist = False
        End Try
    End Function
    Public Function Redis_InitTable(ByVal lType As Integer, ByVal strTable As String) As Boolean
        Return Redis_InitTable(lType, strTable, "")
    End Function
    Public Function Redis_InitTable(ByVal lType As Integer, ByVal strTable As String, ByVal strAttSQL As String) As Boolean
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                Dim oRedis As ConnectionMultiplexer
                oRedis = SubRedisGetConn()
                If Not oRedis Is Nothing Then
                    Dim iDatabase As Integer
                    Dim objdb As IDatabase
                    iDatabase = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
                    objdb = oRedis.GetDatabase(iDatabase)
                    objdb.StringSet("Sys_TimeUpdate", SB_GetTimeNow)
                    SubInitOneTable(oRedis, oDB, strTable, strAttSQL)
                    If lType = 1 Then
                        Dim items As System.Net.EndPoint()
                        Dim objServer As IServer
                        items = oRedis.GetEndPoints()
                        objServer = oRedis.GetServer(items(0))
                        objServer.SaveAsync(SaveType.BackgroundSave)
                    End If
                End If
            Catch ex As Exception
                G_WriteDebug("Redis_Init", ex.Message)
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Function
    Public Sub Redis_Init(ByVal lType As Integer)
        Using oDB As SqlClient.SqlConnection = SubGetConnNet(G_strConnNet)
            Try
                Dim oRedis As ConnectionMultiplexer

                oRedis = SubRedisGetConn()
                If Not oRedis Is Nothing Then
                    Dim iDatabase As Integer
                    Dim objdb As IDatabase
                    iDatabase = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
                    objdb = oRedis.GetDatabase(iDatabase)
                    objdb.StringSet("Sys_TimeInit", SB_GetTimeNow)
                    objdb.StringSet("Sys_TimeUpdate", SB_GetTimeNow)
                    SubInitAllTable(oRedis, oDB)
                    If lType = 1 Then
                        Dim items As System.Net.EndPoint()
                        Dim objServer As IServer
                        items = oRedis.GetEndPoints()
                        objServer = oRedis.GetServer(items(0))
                        objServer.SaveAsync(SaveType.BackgroundSave)
                    End If
                End If
            Catch ex As Exception
                G_WriteDebug("Redis_Init", ex.Message)
                Throw ex
            Finally
                oDB.Close()
                oDB.Dispose()
            End Try
        End Using
    End Sub


    Public Sub Redis_Clear()
        Try
            Dim oRedis As ConnectionMultiplexer
            oRedis = SubRedisGetConn()
            If Not oRedis Is Nothing Then
                SubClearAll(oRedis)
            End If
        Catch ex As Exception
            G_WriteDebug("Redis_Clear", ex.Message)
        End Try
    End Sub
    Public Sub Redis_ClearTable(ByVal strTable As String)
        Try
            Dim oRedis As ConnectionMultiplexer
            oRedis = SubRedisGetConn()
            If Not oRedis Is Nothing Then
                SubTableClear(oRedis, strTable)
            End If
        Catch ex As Exception
            G_WriteDebug("Redis_ClearTable", ex.Message)
        End Try
    End Sub
    'Redis操作Table中的Data(字符串)
    '183. 设置Data(使用Key-Value方式)

    Public Function Redis_DataStringSet(ByVal strKey As String, ByVal strValue As String, _
            Optional dtExpiry As TimeSpan? = Nothing, Optional whentype As StackExchange.Redis.When = StackExchange.Redis.When.Always, _
            Optional flags As CommandFlags = CommandFlags.None) As Boolean
        Try
            Dim oRedis As ConnectionMultiplexer
            oRedis = SubRedisGetConn()
            If Not oRedis Is Nothing Then
                Dim iDatabase As Integer
                Dim objdb As IDatabase
                iDatabase = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
                objdb = oRedis.GetDatabase(iDatabase)
                Redis_DataStringSet = objdb.StringSet(strKey, strValue, dtExpiry, whentype, flags)
            End If
        Catch ex As Exception
            G_WriteDebug("Redis_SetDataString", ex.Message)
            Redis_DataStringSet = False
        End Try
    End Function


    Public Function Redis_DataStringGet(ByVal strKey As String, _
            Optional flags As CommandFlags = CommandFlags.None) As String
        Try
            Dim iDatabase As Integer
            Dim objdb As IDatabase
            Dim oRedis As ConnectionMultiplexer
            Dim objv As RedisValue
            oRedis = SubRedisGetConn()
            iDatabase = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
            objdb = oRedis.GetDatabase(iDatabase)
            objv = objdb.StringGet(strKey, flags)
            If Not objv.IsNullOrEmpty Then
                Redis_DataStringGet = objv.ToString
            Else
                Redis_DataStringGet = ""
            End If
        Catch ex As Exception
            G_WriteDebug("Redis_DataStringGet", ex.Message)
            Redis_DataStringGet = ""
        End Try
    End Function

    'Redis操作Table中的Data(哈希表)
    '185. 设置Data(使用Redis数据结构:Hash)

    Public Sub Redis_DataHashSet(ByVal strKey As String, ByVal strField As String, ByVal strValue As String, _
            Optional whentype As StackExchange.Redis.When = StackExchange.Redis.When.Always, _
            Optional flags As CommandFlags = CommandFlags.None)
        Try
            Dim oRedis As ConnectionMultiplexer
            oRedis = SubRedisGetConn()
            '4. 设置Table中的Data(Type:Hash)
            If Not oRedis Is Nothing Then
                Dim iDatabase As Integer
                Dim objdb As IDatabase
                iDatabase = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
                objdb = oRedis.GetDatabase(iDatabase)
                objdb.HashSet(strKey, strField, strValue, whentype, flags)
            End If
        Catch ex As Exception
            G_WriteDebug("Redis_DataHashSet", ex.Message)
        End Try
    End Sub


    Public Function Redis_DataHashGet(ByVal strKey As String, ByVal strField As String, _
            Optional flags As CommandFlags = CommandFlags.None) As String
        Try
            Dim iDatabase As Integer
            Dim objdb As IDatabase
            Dim oRedis As ConnectionMultiplexer
            Dim objv As RedisValue
            oRedis = SubRedisGetConn()
            iDatabase = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
            objdb = oRedis.GetDatabase(iDatabase)
            objv = objdb.HashGet(strKey, strField, flags)
            If Not objv.IsNullOrEmpty Then
                Redis_DataHashGet = objv.ToString
            Else
                Redis_DataHashGet = ""
            End If
        Catch ex As Exception
            G_WriteDebug("Redis_DataHashGet", ex.Message)
            Redis_DataHashGet = ""
        End Try
    End Function

    Public Function Redis_GetRedis(ByRef oDB As IDatabase) As ConnectionMultiplexer
        Try
            Dim iDatabase As Integer
            Dim oRedis As ConnectionMultiplexer
            oRedis = SubRedisGetConn()
            iDatabase = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
            oDB = oRedis.GetDatabase(iDatabase)
            Redis_GetRedis = oRedis
        Catch ex As Exception
            G_WriteDebug("Redis_GetRedis", ex.Message)
            Redis_GetRedis = Nothing
        End Try
    End Function

    '182.Redis如何Search(搜索) Database里面的数据

    Public Function Redis_Search(ByVal strMatchKey As String) As IEnumerable(Of RedisKey)
        Try
            Dim oRedis As ConnectionMultiplexer
            '获得服务器对象
            '通过该方法得到的服务器对象可以操作集合、列表、哈希等数据。
            oRedis = SubRedisGetConn()
            Redis_Search = SubTableSearch(oRedis, strMatchKey)
        Catch ex As Exception
            G_WriteDebug("Redis_Search", ex.Message)
            Redis_Search = Nothing
        End Try
    End Function
    '16. 设置Redis(使用单例模式)

    Private Function SubRedisGetConn() As ConnectionMultiplexer
        Try
            Dim oRedis As ConnectionMultiplexer = Nothing
            '单例模式下取连接
            If Not HttpContext.Current Is Nothing Then
                oRedis = HttpContext.Current.Cache("Redis")
            Else
                oRedis = G_LocalRedis
            End If
            '没有Redis时，保存至本地，连接Redis Server,把Redis Value保存起来.这里使用单例模式把Redis保存起来,防止频繁建立连接.
            If oRedis Is Nothing OrElse Not oRedis.IsConnected Then
                Dim strConnect As String
                strConnect = Sys_CofigString("ConnStringRedis")
                If strConnect.Length = 0 Then
                    G_WriteDebug("Redis", "请设置DB.Config的Redis连接字符串(ConnStringRedis)!")
                End If
                oRedis = ConnectionMultiplexer.Connect(strConnect)

                If Not HttpContext.Current Is Nothing Then
                    HttpContext.Current.Cache("Redis") = oRedis
                Else
                    G_LocalRedis = oRedis
                End If
            End If
            SubRedisGetConn = oRedis

        Catch ex As Exception
            G_WriteDebug("Redis-SubGetRedisConn", ex.Message)
            SubRedisGetConn = Nothing
        End Try
    End Function

    Private Sub SubRedisChkData(ByVal oRedis As ConnectionMultiplexer)
        Try
            Dim iDatabase As Integer
            Dim objdb As IDatabase
            iDatabase = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
            objdb = oRedis.GetDatabase(iDatabase)
            If objdb.StringGet("Sys_TimeInit", CommandFlags.None).IsNullOrEmpty Then
                Redis_Init(0)
            End If
        Catch ex As Exception
            G_WriteDebug("SubRedisChkData", ex.Message)
        End Try
    End Sub
#End Region

#Region "Safe"
    Public Function Safe_ChkParaPage(ByVal strValue As String) As String
        Dim strPage As String
        strPage = DBSys_GetSystemSetMemory(10306)
        If strPage.Length > 0 Then
            Dim i As Integer
            Dim strArray() As String
            strArray = strPage.Split(","c)
            For i = 0 To strArray.Length - 1
                strValue = Replace(strValue, strArray(i), "")
            Next
        End If
        Safe_ChkParaPage = strValue
    End Function
    Public Function Safe_ChkParaSQL(ByVal strValue As String) As Boolean
        Dim strPage As String
        strValue = strValue.ToLower
        strPage = DBSys_GetSystemSetMemory(10305)
        If strPage.Length > 0 Then
            Dim i As Integer
            Dim strArray() As String
            strArray = strPage.Split(","c)
            For i = 0 To strArray.Length - 1
                If InStr(strValue, strArray(i)) > 0 Then
                    Return False
                End If
            Next
        End If
        Return True
    End Function
    Public Function Safe_ChkParaJS(ByVal strURL As String) As Boolean
        Dim strPage As String
        strPage = DBSys_GetSystemSetMemory(10306)
        If strPage.Length > 0 Then
            Dim i As Integer
            Dim strArray() As String
            strArray = strPage.Split(","c)
            For i = 0 To strArray.Length - 1
                If InStr(strURL, strArray(i)) > 0 Then
                    Return False
                End If
            Next
        End If
        Return True
    End Function
#End Region

End Class
