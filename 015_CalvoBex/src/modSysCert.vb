' Certificate and registration checks, all passed to the external registration component through
' GetSysPara. HW_GetSysPara turns every refusal or exception into "". The two check functions
' accept only a result equal to "TRUE", ignoring case, so when the component is absent or refuses,
' the check fails.
Option Explicit On
Option Strict Off

Imports System.Data.SqlClient

''' <summary>
''' 注册/证书验证: 全部交给注册组件 GardeLia.dll (modCrypt.GetSysPara)。
''' 组件不存在或不认可时一律拒绝, 本程序不生成也不放行任何注册码。
''' </summary>
Module modSysCert

    ''' <summary>
    ''' 硬件/注册参数 (500000001 注册, 500000002/500000003 期限, 511100001/987654321 证书 ...)
    ''' 组件返回 1 时给出其结果, 否则返回 ""
    ''' </summary>
    Public Function HW_GetSysPara(ByVal G_Connection As SqlConnection, ByVal lType As Integer, ByVal lSubType As Integer, _
                                  ByVal strPara As String, ByVal strSubPara As String) As String
        Try
            ' A 256-character buffer for the component to write its answer into; the padding is
            ' trimmed on success.
            Dim strRet As String = Space(256)
            If GetSysPara(lType, strPara, strSubPara, strRet) = 1 Then
                Return Trim(strRet)
            End If
            ' Any return code other than 1 is treated as a refusal and gives "".
            G_WriteDebug("HW_GetSysPara", "Type=" & lType.ToString & " 注册组件拒绝!")
        Catch ex As Exception
            G_WriteDebug("HW_GetSysPara", "Type=" & lType.ToString & " 请检查文件GardeLia.dll是否存在!" & ex.Message)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 服务器证书检查: 证书文本(系统设定10015)须经注册组件确认属于当前客户(系统设定10000)
    ''' </summary>
    Public Function SysCerCheckSvrValid(ByVal G_Connection As SqlConnection, ByVal lType As Integer, ByVal strCustomerNo As String, _
                                        ByVal lSubType As Integer, ByVal strHWCode As String, ByVal strCheckType As String, _
                                        ByVal strCertText As String) As Boolean
        ' An empty customer number or certificate text fails at once, without calling the
        ' component.
        If strCustomerNo.Length = 0 Or strCertText.Length = 0 Then
            G_WriteDebug("SysCerCheckSvrValid", "没有证书!")
            Return False
        End If
        Return HW_GetSysPara(G_Connection, 987654321, lType, strCustomerNo, strCertText).ToUpper = "TRUE"
    End Function

    ''' <summary>
    ''' 数据库服务器是否已注册(由注册组件确认), strResult 返回说明
    ''' </summary>
    Public Function SysDBCheckIsSvrRegist(ByVal lType As Integer, ByVal G_Connection As SqlConnection, ByRef strResult As String) As Boolean
        ' The customer number and certificate text come from the cached system settings 10000 and
        ' 10015.
        If HW_GetSysPara(G_Connection, 511100001, lType, DBSys_GetSystemSetMemory(10000), DBSys_GetSystemSetMemory(10015)).ToUpper = "TRUE" Then
            strResult = "TRUE"
            Return True
        End If
        strResult = "服务器尚未注册!"
        Return False
    End Function

End Module
