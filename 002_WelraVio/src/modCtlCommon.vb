' Shared constants and helpers for the web list, query and form controls. The constants cover
' layout sizes, access-key attribute fragments, query-operator and data-type codes, grid handler
' names and script placeholders. InitQryCbo fills a query drop-down whose item values are
' SysConst.AllQueryOp codes. GetCboValue reads such a code back, and ConvertQryOperator turns it
' into SQL operator text. ConvertListViewPara and SubCvtBtnJSPara fill the @...@ placeholders in
' client script before it is emitted. Captions are resolved through the SysServer passed in, and
' several helpers assume the page derives from SysPageBase.
Imports CalvoBex
Imports CalvoBex.SysConst

Module modCtlCommon

    ''' <summary>
    ''' These are module fields, not constants, so one value is shared by every page and request in
    ''' the process; changing one changes the layout for all of them.
    ''' </summary>
    Public G_lCapWidth As Integer = 70
    Public G_lCtlHei As Integer = 20
    Public G_lQryWidth As Integer = 35

    Public Const ConNewLine As String = ControlChars.CrLf
    ''' <summary>
    ''' Both newline constants are CrLf.
    ''' </summary>
    Public Const conNewLineDebug As String = ControlChars.CrLf

    Public Const G_conQryCtlWid As Integer = 250
    Public Const conLVBtnDefHei As Integer = 20
    Public Const conLVBtnDefWid As Integer = 0
    Public Const conLVBtnMenuDefWid As Integer = 70
    ''' <summary>
    ''' Members after BTN_NO count up implicitly, so BTN_New is 1 and BTN_Excel is 9. BTN_SearchEx
    ''' and BTN_QryReset are pinned to 15 and 16, which leaves 10 to 14 unassigned here.
    ''' </summary>
    Public Enum LVStdBtn
        BTN_NO = 0
        BTN_New
        BTN_Edit
        BTN_View
        BTN_Del
        BTN_Search
        BTN_Print
        BTN_DirPrt
        BTN_Refresh
        BTN_Excel
        BTN_SearchEx = 15
        BTN_QryReset = 16
    End Enum

    ''' <summary>
    ''' Each constant is a ready-made HTML attribute fragment; the doubled quotes give a literal
    ''' quote, so this one reads ACCESSKEY="N".
    ''' </summary>
    Public Const conAccessKeyNew As String = "ACCESSKEY=""N"""
    Public Const conAccessKeyCopy As String = "ACCESSKEY=""C"""
    Public Const conAccessKeySave As String = "ACCESSKEY=""S"""
    Public Const conAccessKeyBack As String = "ACCESSKEY=""B"""
    Public Const conAccessKeyRefresh As String = "ACCESSKEY=""R"""
    Public Const conAccessKeyEdit As String = "ACCESSKEY=""U"""
    Public Const conAccessKeyView As String = "ACCESSKEY=""W"""
    Public Const conAccessKeyDelete As String = "ACCESSKEY=""L"""
    Public Const conAccessKeyQuery As String = "ACCESSKEY=""Q"""
    Public Const conAccessKeyPrint As String = "ACCESSKEY=""P"""
    Public Const conAccessKeyExcel As String = "ACCESSKEY=""E"""

    Public Const conSQLOP_AND As String = " AND "
    Public Const conSQLOP_OR As String = " OR "
    ''' <summary>
    ''' Operator codes 0 to 7; InitQryCbo and ConvertQryOperator switch on SysConst.AllQueryOp, not
    ''' on these constants.
    ''' </summary>
    Public Const conSQLEqual As Integer = 0         '='
    Public Const conSQLLike As Integer = 1
    Public Const conSQLGreater As Integer = 2
    Public Const conSQLGreaterOrEqual As Integer = 3
    Public Const conSQLLess As Integer = 4
    Public Const conSQLLessOrEqual As Integer = 5
    Public Const conSQLNotEqual As Integer = 6      '!=
    Public Const conSQLNotLike As Integer = 7


    ''' <summary>
    ''' Data-type codes that InitQryCbo uses to choose which operators a query field offers.
    ''' </summary>
    Public Const conDataTypeConst As Integer = 0
    Public Const conDataTypeMaintain As Integer = 1
    Public Const conDataTypeText As Integer = 2
    Public Const conDataTypeNumber As Integer = 3
    Public Const conDataTypeDate As Integer = 4
    Public Const conDataTypeID As Integer = 5

    Public Const conGridStdName As String = "obj"
    Public Const conGridStdNameJQ As String = "listviewgrid"
    Public Const conGridBtnNew As String = "DoOpNew"
    Public Const conGridBtnEdit As String = "DoOpEdit"
    ''' <summary>
    ''' View uses the same client handler name as Edit.
    ''' </summary>
    Public Const conGridBtnView As String = "DoOpEdit"
    Public Const conGridBtnDel As String = "DoOpDel"
    Public Const conGridBtnPrint As String = "DoOpPrint"
    Public Const conGridBtnPrtDirect As String = "DoOpPrtDir"

    Public Const conCssLVBtnNormal As String = "LVBtnNormal"
    Public Const conCssLVBtnBold As String = "LVBtnBold"

    Public Const conQryIdxViewState As String = "G_CtlQryIdx"

    Public Const ConLGUSBKEY As String = "USBKEY"

    Public Const conCtlCapAlign As System.Windows.Forms.HorizontalAlignment = System.Windows.Forms.HorizontalAlignment.Left

    Public Const conColIdxLen1 As Integer = 20
    Public Const conColIdxLen2 As Integer = 25
    Public Const conColIdxLen3 As Integer = 32
    Public Const conColIdxLen4 As Integer = 38
    Public Const conColIdxLen5 As Integer = 44

    Public Const conScriptBtnID As String = "@BtnID@"
    Public Const conScriptTempletIndex As String = "@PrtIdx@"
    Public Const conScriptTempletAttSQL As String = "@PrtSQL@"

    Public Const conScriptKeyID As String = "@KeyID@"
    Public Const conScriptFatherID As String = "@FatherID@"

    Public Const conScriptPara1 As String = "@Para1@"
    Public Const conScriptPara2 As String = "@Para2@"
    Public Const conScriptPara3 As String = "@Para3@"
    Public Const conScriptPara4 As String = "@Para4@"
    Public Const conScriptPara5 As String = "@Para5@"
    Public Const conScriptPara6 As String = "@Para6@"
    Public Const conScriptPara7 As String = "@Para7@"
    Public Const conScriptPara8 As String = "@Para8@"
    Public Const conScriptPara9 As String = "@Para9@"
    Public Const conScriptPara10 As String = "@Para10@"

    Public Const conBtnEasyUIClass As String = "easyui-linkbutton"
    Public Const conBtnMnuEasyUIClass As String = "easyui-splitbutton"

    ''' <summary>
    ''' A negative index returns an empty string even when a caption was supplied. With
    ''' bCapPrivirity True, a non-empty strCaption wins and the lookup happens only when it is
    ''' empty; with False, the looked-up caption always replaces it. Any exception from the lookup
    ''' yields an empty string.
    ''' </summary>
    Public Function SetCtlCaption(ByRef G_oSvc As CalvoBex.SysServer, ByVal strCaption As String, ByVal lCapIdx As Integer, Optional ByVal bCapPrivirity As Boolean = True) As String
        If lCapIdx < 0 Then Return ""
        Try
            If bCapPrivirity Then
                If Len(strCaption) = 0 Then
                    strCaption = G_oSvc.DB_GetFieldCaption(lCapIdx)
                End If
            Else
                strCaption = G_oSvc.DB_GetFieldCaption(lCapIdx)
            End If
            Return strCaption
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Unlike SetCtlCaption, an index of -1 is still passed to DB_GetFieldCaption, and exceptions
    ''' are not caught. strCaption must not be Nothing, because its Length is read directly.
    ''' </summary>
    Public Function SubMakeCaption(ByRef G_oSvc As CalvoBex.SysServer, ByVal strCaption As String, ByVal lCapIdx As Integer) As String
        If strCaption.Length = 0 Then
            If lCapIdx >= -1 Then
                strCaption = G_oSvc.DB_GetFieldCaption(lCapIdx)
            End If
        End If
        Return strCaption
    End Function

    ''' <summary>
    ''' Every list starts with Equal. Number, ID, Date and Const add &gt;, &gt;=, &lt;, &lt;= and
    ''' !=. Maintain adds Like, != and Not Like. Text adds Like, &gt;, &gt;=, &lt;, &lt;=, Not Like
    ''' and !=. Any other type code gets only Equal. The displayed text comes from
    ''' CO_ConvertToString, while each Value is the numeric AllQueryOp code as a string, which is
    ''' what GetCboValue later converts back.
    ''' </summary>
    Public Sub InitQryCbo(ByRef G_oSvc As CalvoBex.SysServer, ByVal lType As Integer, ByRef cboQry As System.Web.UI.WebControls.DropDownList)
        cboQry.Items.Clear()

        cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_EQUAL))
        ' Value is set on the item just added, found as the last index.
        cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_EQUAL)

        Select Case lType
            Case conDataTypeNumber, conDataTypeID, conDataTypeDate, conDataTypeConst
                cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_GREATER))
                cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_GREATER)
                cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_GREATER_OR_EQUAL))
                cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_GREATER_OR_EQUAL)
                cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_LESS))
                cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_LESS)
                cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_LESS_OR_EQUAL))
                cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_LESS_OR_EQUAL)
                cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_NOT_EQUAL))
                cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_NOT_EQUAL)
            Case conDataTypeMaintain

                cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_LIKE))
                cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_LIKE)
                cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_NOT_EQUAL))
                cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_NOT_EQUAL)
                cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_NOT_LIKE))
                cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_NOT_LIKE)
            Case conDataTypeText
                cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_LIKE))
                cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_LIKE)
                cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_GREATER))
                cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_GREATER)
                cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_GREATER_OR_EQUAL))
                cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_GREATER_OR_EQUAL)
                cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_LESS))
                cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_LESS)
                cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_LESS_OR_EQUAL))
                cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_LESS_OR_EQUAL)
                cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_NOT_LIKE))
                cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_NOT_LIKE)
                cboQry.Items.Add(G_oSvc.CO_ConvertToString(SysConst.AllConstants.ALALLCONSTANTS_QueryOp, SysConst.AllQueryOp.SQL_NOT_EQUAL))
                cboQry.Items(cboQry.Items.Count - 1).Value = System.Convert.ToString(SysConst.AllQueryOp.SQL_NOT_EQUAL)
        End Select
    End Sub
    ''' <summary>
    ''' SQL_EQUAL and any unrecognised code both fall through to " = ". The results carry
    ''' surrounding spaces so they can be concatenated directly between a column and a value.
    ''' </summary>
    Public Function ConvertQryOperator(ByVal lOperator As Integer) As String
        Dim strOp As String = " = "

        Select Case lOperator
            Case SysConst.AllQueryOp.SQL_NOT_EQUAL
                strOp = " != "
            Case SysConst.AllQueryOp.SQL_LIKE
                strOp = " Like "
            Case SysConst.AllQueryOp.SQL_GREATER
                strOp = " > "
            Case SysConst.AllQueryOp.SQL_GREATER_OR_EQUAL
                strOp = " >= "
            Case SysConst.AllQueryOp.SQL_LESS
                strOp = " < "
            Case SysConst.AllQueryOp.SQL_LESS_OR_EQUAL
                strOp = " <= "
            Case SysConst.AllQueryOp.SQL_NOT_LIKE
                strOp = " Not Like "
        End Select
        Return strOp
    End Function

    Public Function ConvertListViewPara(ByRef G_oSvc As CalvoBex.SysServer, ByVal strScript As String, ByVal m_ArrPara() As Object, ByVal oPage As System.Web.UI.Page) As String
        Try
            If Not m_ArrPara(0) Is Nothing Then strScript = strScript.Replace(conScriptPara1, m_ArrPara(0).ToString())
            If Not m_ArrPara(1) Is Nothing Then strScript = strScript.Replace(conScriptPara2, m_ArrPara(1).ToString())
            If Not m_ArrPara(2) Is Nothing Then strScript = strScript.Replace(conScriptPara3, m_ArrPara(2).ToString())
            If Not m_ArrPara(3) Is Nothing Then strScript = strScript.Replace(conScriptPara4, m_ArrPara(3).ToString())
            If Not m_ArrPara(4) Is Nothing Then strScript = strScript.Replace(conScriptPara5, m_ArrPara(4).ToString())
            If Not m_ArrPara(5) Is Nothing Then strScript = strScript.Replace(conScriptPara6, m_ArrPara(5).ToString())
            If Not m_ArrPara(6) Is Nothing Then strScript = strScript.Replace(conScriptPara7, m_ArrPara(6).ToString())
            If Not m_ArrPara(7) Is Nothing Then strScript = strScript.Replace(conScriptPara8, m_ArrPara(7).ToString())
            If Not m_ArrPara(8) Is Nothing Then strScript = strScript.Replace(conScriptPara9, m_ArrPara(8).ToString())
            If Not m_ArrPara(9) Is Nothing Then strScript = strScript.Replace(conScriptPara10, m_ArrPara(9).ToString())

            ' Implicit narrowing cast: a page not derived from SysPageBase throws here, and the
            ' exception is logged by the Catch.
            Dim oFormPage As SysPageBase = oPage
            strScript = strScript.Replace(conScriptKeyID, oFormPage.m_lKeyID.ToString)
            strScript = strScript.Replace(conScriptFatherID, oFormPage.m_lFatherID.ToString)
        Catch ex As Exception
            G_oSvc.Sys_WriteDebug("ConvertListViewPara", ex.Message)
        End Try
        Return strScript
    End Function
    ''' <summary>
    ''' A negative value returns False without touching the selection. Otherwise items are compared
    ''' as strings against the decimal text, so 3 selects the first item whose Value is "3". When
    ''' nothing matches, the previous selection stays as it was.
    ''' </summary>
    Public Function SetCboValue(ByRef cbo As System.Web.UI.WebControls.DropDownList, ByVal lValue As Integer) As Boolean
        Dim bRet As Boolean = False
        If lValue < 0 Then
            Return False
        End If

        Dim strValue As String
        strValue = System.Convert.ToString(lValue)
        Dim i As Integer
        For i = 0 To cbo.Items.Count - 1

            If cbo.Items(i).Value = strValue Then
                cbo.SelectedIndex = i
                bRet = True
                Exit For
            End If
        Next

        If Not bRet Then
            bRet = False
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' The item's Value string is converted implicitly to Integer, so a non-numeric value throws.
    ''' The -1 returned when nothing is selected matches the negative values that SetCboValue
    ''' rejects.
    ''' </summary>
    Public Function GetCboValue(ByRef cbo As System.Web.UI.WebControls.DropDownList) As Integer
        Dim RetVal As Integer
        If cbo.SelectedIndex >= 0 Then
            RetVal = cbo.Items(cbo.SelectedIndex).Value
        Else
            RetVal = -1
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Attributes go onto the writer, so this must run before the element's begin tag is rendered.
    ''' Type 0 gets onchange, types 1, 2, 4 and 5 get onkeypress, and type 3 or any other code gets
    ''' nothing.
    ''' </summary>
    Sub GetFormChangeScript(ByVal writer As System.Web.UI.HtmlTextWriter, ByVal lCtlType As Integer)
        Dim RetVal As String = ""
        Select Case lCtlType
            Case 0
                writer.AddAttribute("onchange", "OnFormChg()")
            Case 1
                writer.AddAttribute("onkeypress", "OnFormChg()")
            Case 2
                writer.AddAttribute("onkeypress", "OnFormChg()")
            Case 3
            Case 4
                writer.AddAttribute("onkeypress", "OnFormChg()")
            Case 5
                writer.AddAttribute("onkeypress", "OnFormChg()")
        End Select
    End Sub

    ''' <summary>
    ''' Same mapping applied to the control's Attributes collection for rendering later, except that
    ''' type 1 uses onkeyup instead of onkeypress.
    ''' </summary>
    Sub GetFormChangeScriptNew(ByVal oCtl As System.Web.UI.WebControls.WebControl, ByVal lCtlType As Integer)
        Dim RetVal As String = ""
        Select Case lCtlType
            Case 0
                oCtl.Attributes.Add("onchange", "OnFormChg()")
            Case 1
                oCtl.Attributes.Add("onkeyup", "OnFormChg()")
            Case 2
                oCtl.Attributes.Add("onkeypress", "OnFormChg()")
            Case 3
            Case 4
                oCtl.Attributes.Add("onkeypress", "OnFormChg()")
            Case 5
                oCtl.Attributes.Add("onkeypress", "OnFormChg()")
        End Select
    End Sub

    ''' <summary>
    ''' With a single grid, strJsFun "DoOpEdit", lFormIdx 2 and an empty strPara, the result is
    ''' DoOpEdit(obj,2,0,GetRowCurr()). With multiple grids the grid variable and the row call get
    ''' the index appended, giving DoOpEdit(obj2,2,0,GetRowCurr(obj2)). strPara is inserted
    ''' unquoted, so it must already be a valid script expression.
    ''' </summary>
    Public Function ConvertGridJSFuntion(ByVal m_bMultiGrid As Boolean, ByVal strPara As String, ByVal lFormIdx As Integer, ByVal strJsFun As String, Optional ByVal lJsFunType As Integer = 0) As String
        Dim strIdx As String = System.Convert.ToString(lFormIdx)
        If Not m_bMultiGrid Then
            If Len(strPara) > 0 Then
                Return strJsFun & "(obj," & strIdx & "," & strPara & ",GetRowCurr())"
            Else
                Return strJsFun & "(obj," & strIdx & ",0,GetRowCurr())"
            End If
        Else
            If Len(strPara) > 0 Then
                Return strJsFun & "(obj" & strIdx & "," & strIdx & "," & strPara & ",GetRowCurr(obj" & strIdx & "))"
            Else
                Return strJsFun & "(obj" & strIdx & "," & strIdx & ",0,GetRowCurr(obj" & strIdx & "))"
            End If
        End If
    End Function

    ''' <summary>
    ''' Only direct children of oForm are examined, not nested controls. A child is matched by its
    ''' ToString result equalling the full type name. For SQL_VLIST_PTS controls, a space and a
    ''' system value are appended to AttSQL. That value's index is SYSVALUES_VLIST plus the login
    ''' language parameter. Each call appends again.
    ''' </summary>
    Public Sub SetMTControlAttSQL(ByRef G_oSvc As CalvoBex.SysServer, ByRef oForm As System.Web.UI.Control)
        If oForm Is Nothing Then Return
        Dim i As Integer
        For i = 0 To oForm.Controls.Count - 1
            If oForm.Controls(i).ToString = "WelraVio.CustomControls.CtlMT" Then
                Dim oCtl As CustomControls.CtlMT = oForm.Controls(i)
                If oCtl.MTType = SysConst.AllDataType.SQL_VLIST_PTS Then
                    oCtl.AttSQL = oCtl.AttSQL & " " & G_oSvc.DB_GetSystemValue(SysConst.AllSysValues.SYSVALUES_VLIST + G_oSvc.LG_GetParaInt(AllLoginCnst.ALLOGINCNST_Language))
                End If
            End If
        Next
    End Sub

    Public Function SubCvtBtnJSPara(ByRef G_oSvc As CalvoBex.SysServer, ByVal strJSScript As String, ByVal lBtnID As Integer) As String
        Dim strRet As String = ""
        Dim strData As String = Replace(strJSScript, modCtlCommon.conScriptBtnID, lBtnID.ToString)
        Try

            Dim arrStr() As String = System.Text.RegularExpressions.Regex.Split(strData, "\@DBCap\(", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim lPos As Integer = -1
            Dim strPart As String = ""
            Dim i As Integer
            For i = 0 To arrStr.Length - 1
                Dim lFeildCapIdx As Integer
                lPos = InStr(1, arrStr(i), ")@")
                If lPos > 0 Then
                    strPart = Left(arrStr(i), lPos - 1)
                    lFeildCapIdx = G_oSvc.SB_MyVal(strPart)
                    strPart = Right(arrStr(i), arrStr(i).Length - lPos - 1)
                    ' An index of 0 or 1, or text that SB_MyVal cannot parse as a larger number,
                    ' removes the tag without inserting a caption.
                    If lFeildCapIdx > 1 Then
                        strPart = G_oSvc.DB_GetFieldCaption(lFeildCapIdx) & strPart
                    End If
                Else
                    strPart = arrStr(i)
                End If
                strRet = strRet & strPart
            Next
        Catch ex As Exception
            ' On failure the original script is returned, including its unreplaced @BtnID@.
            strRet = strJSScript
            G_oSvc.Sys_WriteDebug("ListView-SubCvtBtnJSPara", "BtnID=" & lBtnID & "   " & strJSScript)
        End Try
        Return strRet
    End Function


End Module
