''' <summary>
''' Keeps one user's session values in a SysUserData object and lets callers read or write them by
''' numeric code instead of by field name. String fields are addressed by EM_STR_TYPE codes and
''' integer fields by EM_INT_TYPE codes. The integer accessors also map codes 1100 to 1199 onto the
''' 100-slot privilege array. Each getter and its setter use a Select Case over the same codes, so a
''' new field is only reachable by code once it has a member in the enum, a field in the class and a
''' case in both matching functions. The caller passes the SysUserData instance on every call, and
''' the module itself holds no state.
''' </summary>
Module modUserData
    ''' <summary>
    ''' Codes passed as lIdx to LGFC_GetParaStr and LGFC_SetParaStr. The values are not consecutive:
    ''' 114 to 119 and 122 to 199 are unused. A code with no case is ignored by the setter and reads
    ''' back as an empty string.
    ''' </summary>
    Public Enum EM_STR_TYPE
        STR_DepNo = 100
        STR_UserNo = 101
        STR_UserDepPortNo = 102
        STR_DepCompanyNo = 103
        STR_UserCompanyNo = 104
        STR_UserFlowCode = 105
        STR_ClassNo = 106
        STR_ContactNo = 107
        STR_UserDepStdCode = 108
        STR_LoginTime = 109
        STR_UserWareHouseNo = 110
        STR_SectionNo = 111
        STR_SwitchDepNo = 112
        STR_TMSSiteNo = 113
        STR_DBHWIKeyCode = 120
        STR_DBHWNCCode = 121
        STR_LoginPage = 200
    End Enum

    ''' <summary>
    ''' Codes passed as lIdx to the integer accessors. None of these values falls in 1100 to 1199,
    ''' so a named code can never be mistaken for a privilege-array slot.
    ''' </summary>
    Public Enum EM_INT_TYPE
        INT_Language = 100
        INT_BaseCurr = 101
        INT_ParalelType = 120
        INT_AppType = 200
        INT_PrvID = 1000
        INT_PrvDoc = 1500
        INT_PrvMsg = 1501
        INT_PrvStatusOBL = 1502
        INT_PrvObjType = 1503
        INT_LockType = 1504
    End Enum


#Region "User Data Type"

    ''' <summary>
    ''' Plain holder of public fields. Strings start empty and integers start at 0, except
    ''' G_lPreviligeID and G_lPrvObjType, which start at -1. G_strUserNoUnLogin, the RUN hardware
    ''' codes, G_strPCName, G_strRunIP and the two challenge fields have no accessor code, so they
    ''' can only be read or written directly.
    ''' </summary>
    Public Class SysUserData
        '=== Login ===
        Public G_lLanguage As Integer = 0
        Public G_strUserNo As String = ""
        Public G_strUserNoUnLogin As String = ""
        Public G_strUserDepNo As String = ""
        Public G_strSwitchDepNo As String = ""
        Public G_strSectionNo As String = ""
        Public G_strUserDepPortNo As String = ""
        Public G_strUserDepStdCode As String = ""
        Public G_lBaseCurrType As Integer = 0
        Public G_strDepCompanyNo As String = ""
        Public G_strUserCompanyNo As String = ""
        Public G_strUserWareHouseNo As String = ""
        Public G_strUserFlowCode As String = ""
        Public G_strClassNo As String = ""
        Public G_strTMSSiteNo As String = ""
        Public G_strContactNo As String = ""
        Public G_strDBHWIKeyCode As String = ""
        Public G_strDBHWNCCode As String = ""
        Public G_strRUNHWIKeyCode As String = ""
        Public G_strRUNHWNCCode As String = ""
        Public G_strPCName As String = ""
        Public G_strRunIP As String = ""
        Public G_strChallenge As String = ""
        Public G_strChallengeResult As String = ""
        Public G_lParalelType As Integer = 0
        Public G_strLoginTime As String = ""

        '=== Request Privilege ===
        Public G_lPreviligeID As Integer = -1
        ''' <summary>
        ''' Declaring the upper bound 99 gives 100 elements, indices 0 to 99, which matches codes
        ''' 1100 to 1199 in the integer accessors. For example, code 1105 reaches element 5. Unset
        ''' elements read as 0.
        ''' </summary>
        Public G_lArrPrvValue(99) As Integer
        Public G_lPrvDoc As Integer = 0
        Public G_lPrvMsg As Integer = 0
        Public G_lPrvStatusOBL As Integer = 0
        Public G_lPrvObjType As Integer = -1
        Public G_lLockType As Integer = 0
        Public G_strLoginPage As String = ""
        Public G_lAppType As Integer = 0
    End Class

#End Region

#Region "Common Access"
    ''' <summary>
    ''' Returns the string field that matches lIdx. Any code without a case returns the empty string
    ''' from strKQ, so a caller cannot tell an unknown code from a field that is blank.
    ''' </summary>
    Function LGFC_GetParaStr(ByVal oUserData As SysUserData, ByVal lIdx As Integer) As String
        Dim strKQ As String = ""
        Select Case lIdx
            Case EM_STR_TYPE.STR_DepNo : strKQ = oUserData.G_strUserDepNo
            Case EM_STR_TYPE.STR_UserNo : strKQ = oUserData.G_strUserNo
            Case EM_STR_TYPE.STR_UserDepPortNo : strKQ = oUserData.G_strUserDepPortNo
            Case EM_STR_TYPE.STR_DepCompanyNo : strKQ = oUserData.G_strDepCompanyNo
            Case EM_STR_TYPE.STR_UserCompanyNo : strKQ = oUserData.G_strUserCompanyNo
            Case EM_STR_TYPE.STR_UserFlowCode : strKQ = oUserData.G_strUserFlowCode
            Case EM_STR_TYPE.STR_ClassNo : strKQ = oUserData.G_strClassNo
            Case EM_STR_TYPE.STR_ContactNo : strKQ = oUserData.G_strContactNo
            Case EM_STR_TYPE.STR_UserDepStdCode : strKQ = oUserData.G_strUserDepStdCode
            Case EM_STR_TYPE.STR_LoginTime : strKQ = oUserData.G_strLoginTime
            Case EM_STR_TYPE.STR_UserWareHouseNo : strKQ = oUserData.G_strUserWareHouseNo
            Case EM_STR_TYPE.STR_SectionNo : strKQ = oUserData.G_strSectionNo
            Case EM_STR_TYPE.STR_SwitchDepNo : strKQ = oUserData.G_strSwitchDepNo
            Case EM_STR_TYPE.STR_TMSSiteNo : strKQ = oUserData.G_strTMSSiteNo
            Case EM_STR_TYPE.STR_DBHWIKeyCode : strKQ = oUserData.G_strDBHWIKeyCode
            Case EM_STR_TYPE.STR_DBHWNCCode : strKQ = oUserData.G_strDBHWNCCode
            ' The login page is the only code with a fallback. An empty stored value yields
            ' "SysLogin.aspx", so storing "" through the setter restores that default.
            Case EM_STR_TYPE.STR_LoginPage
                If oUserData.G_strLoginPage.Length > 0 Then
                    strKQ = oUserData.G_strLoginPage
                Else
                    strKQ = "SysLogin.aspx"
                End If
        End Select
        Return strKQ
    End Function

    ''' <summary>
    ''' Writes strPara into the field that matches lIdx. It returns True for every code, including
    ''' unknown ones, which change nothing, so the result cannot be used to detect a bad code.
    ''' </summary>
    Function LGFC_SetParaStr(ByVal oUserData As SysUserData, ByVal lIdx As Integer, ByVal strPara As String) As Boolean
        Select Case lIdx
            Case EM_STR_TYPE.STR_DepNo : oUserData.G_strUserDepNo = strPara
            Case EM_STR_TYPE.STR_UserNo : oUserData.G_strUserNo = strPara
            Case EM_STR_TYPE.STR_UserDepPortNo : oUserData.G_strUserDepPortNo = strPara
            Case EM_STR_TYPE.STR_DepCompanyNo : oUserData.G_strDepCompanyNo = strPara
            Case EM_STR_TYPE.STR_UserCompanyNo : oUserData.G_strUserCompanyNo = strPara
            Case EM_STR_TYPE.STR_UserFlowCode : oUserData.G_strUserFlowCode = strPara
            Case EM_STR_TYPE.STR_ClassNo : oUserData.G_strClassNo = strPara
            Case EM_STR_TYPE.STR_ContactNo : oUserData.G_strContactNo = strPara
            Case EM_STR_TYPE.STR_UserDepStdCode : oUserData.G_strUserDepStdCode = strPara
            Case EM_STR_TYPE.STR_LoginTime : oUserData.G_strLoginTime = strPara
            Case EM_STR_TYPE.STR_UserWareHouseNo : oUserData.G_strUserWareHouseNo = strPara
            Case EM_STR_TYPE.STR_SectionNo : oUserData.G_strSectionNo = strPara
            Case EM_STR_TYPE.STR_SwitchDepNo : oUserData.G_strSwitchDepNo = strPara
            Case EM_STR_TYPE.STR_TMSSiteNo : oUserData.G_strTMSSiteNo = strPara
            Case EM_STR_TYPE.STR_DBHWIKeyCode : oUserData.G_strDBHWIKeyCode = strPara
            Case EM_STR_TYPE.STR_DBHWNCCode : oUserData.G_strDBHWNCCode = strPara
            Case EM_STR_TYPE.STR_LoginPage
                oUserData.G_strLoginPage = strPara
        End Select
        Return True
    End Function


    ''' <summary>
    ''' The privilege range is checked before the Select Case, so codes 1100 to 1199 index the array
    ''' directly: 1100 gives element 0 and 1199 gives element 99. Code 1200 fails the range test,
    ''' matches no case and returns 0. Because an unknown code also returns 0, a stored zero and a
    ''' missing code look the same to the caller.
    ''' </summary>
    Function LGFC_GetParaInt(ByVal oUserData As SysUserData, ByVal lIdx As Integer) As Integer
        Dim lKQ As Integer = 0
        If lIdx >= 1100 And lIdx < 1200 Then
            lKQ = oUserData.G_lArrPrvValue(lIdx - 1100)
        Else
            Select Case lIdx
                Case EM_INT_TYPE.INT_Language : lKQ = oUserData.G_lLanguage
                Case EM_INT_TYPE.INT_BaseCurr : lKQ = oUserData.G_lBaseCurrType
                Case EM_INT_TYPE.INT_ParalelType : lKQ = oUserData.G_lParalelType
                Case EM_INT_TYPE.INT_AppType : lKQ = oUserData.G_lAppType

                Case EM_INT_TYPE.INT_PrvID : lKQ = oUserData.G_lPreviligeID
                Case EM_INT_TYPE.INT_PrvDoc : lKQ = oUserData.G_lPrvDoc
                Case EM_INT_TYPE.INT_PrvMsg : lKQ = oUserData.G_lPrvMsg
                Case EM_INT_TYPE.INT_PrvStatusOBL : lKQ = oUserData.G_lPrvStatusOBL
                Case EM_INT_TYPE.INT_PrvObjType : lKQ = oUserData.G_lPrvObjType
                Case EM_INT_TYPE.INT_LockType : lKQ = oUserData.G_lLockType
            End Select
        End If
        Return lKQ
    End Function

    ''' <summary>
    ''' Uses the same mapping as LGFC_GetParaInt, so a value written under a code is read back under
    ''' that code. For example, setting 1102 to 7 and then getting 1102 returns 7 from element 2. It
    ''' returns True whether or not the code matched.
    ''' </summary>
    Function LGFC_SetParaInt(ByVal oUserData As SysUserData, ByVal lIdx As Integer, ByVal lPara As Integer) As Boolean
        If lIdx >= 1100 And lIdx < 1200 Then
            oUserData.G_lArrPrvValue(lIdx - 1100) = lPara
        Else
            Select Case lIdx
                Case EM_INT_TYPE.INT_Language : oUserData.G_lLanguage = lPara
                Case EM_INT_TYPE.INT_BaseCurr : oUserData.G_lBaseCurrType = lPara
                Case EM_INT_TYPE.INT_ParalelType : oUserData.G_lParalelType = lPara
                Case EM_INT_TYPE.INT_AppType : oUserData.G_lAppType = lPara

                Case EM_INT_TYPE.INT_PrvID : oUserData.G_lPreviligeID = lPara
                Case EM_INT_TYPE.INT_PrvDoc : oUserData.G_lPrvDoc = lPara
                Case EM_INT_TYPE.INT_PrvMsg : oUserData.G_lPrvMsg = lPara
                Case EM_INT_TYPE.INT_PrvStatusOBL : oUserData.G_lPrvStatusOBL = lPara
                Case EM_INT_TYPE.INT_PrvObjType : oUserData.G_lPrvObjType = lPara
                Case EM_INT_TYPE.INT_LockType : oUserData.G_lLockType = lPara
            End Select
        End If
        Return True
    End Function


#End Region

End Module
