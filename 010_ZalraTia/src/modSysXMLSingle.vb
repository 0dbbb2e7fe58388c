''' <summary>
''' Builds one single-value data item for the print XML. GetXMLOneField joins a caption from
''' GetCaption and a formatted value from GetFieldValue with the local separator, then stores the
''' result as a DataApp element numbered by lIndex. GetFieldValue chooses the formatting by
''' lFieldType. It resolves constants and codes through G_objService lookups, rounds numbers to the
''' format's decimal places, shows dates, or otherwise applies the format text.
''' </summary>
Module modSysXMLSingle
    ' 增加一个单项的数据信息
    Public Function GetXMLOneField(ByRef oXML As Xml.XmlDocument, ByRef oNode As Xml.XmlNode, ByVal lIndex As Integer, ByVal lFieldIdx As Integer, ByVal lFieldType As Integer, ByVal lMstIndex As Integer, ByVal strCaption As String, ByVal vValue As Object, Optional ByRef strFormatText As String = "", Optional ByVal strCapAtt As String = "") As Boolean
        Dim blnRet As Boolean
        blnRet = SaveXMLDataOneDataWithCreate(oXML, oNode, conXMLDataAppItem, GetCaption(lFieldIdx, strCaption, strCapAtt) & conLocalSeperator & _
        GetFieldValue(lFieldIdx, lFieldType, lMstIndex, vValue, strFormatText), lIndex, lFieldIdx)

        Return blnRet
    End Function
    Private Function GetFieldValue(ByVal lFieldIdx As Integer, ByVal lFieldType As Integer, ByVal lMstIndex As Integer, ByVal vValue As Object, ByVal strFormatText As String) As String
        Dim strValue As String
        Dim lDotPos As Long, lPrec As Long
        Dim TEMP As String
        ' The trimmed raw value stays the result whenever a branch has nothing to apply, such as
        ' type 3 with no format text.
        strValue = G_objService.SB_MyTrim(vValue)
        GetFieldValue = ""
        Select Case lFieldType
            Case 0 '0'值
                strValue = G_objService.GlobalArray.ConvertConst(G_objService.LG_GetParaInt(100), True, lMstIndex, G_objService.SB_MyVal(strValue))
            Case 1 '代码
                If lMstIndex = 9 Then
                    Call G_objService.MT_ExactSearch(lMstIndex, strValue, "", TEMP, "")
                    strValue = TEMP
                Else
                    strValue = G_objService.MT_GetFieldContent(lMstIndex, strValue)
                End If
            Case 3 '正常的数值
                If Len(strFormatText) > 0 And Len(strValue) > 0 Then
                    ' Decimal places are the characters after the first dot: a format of #,##0.00
                    ' gives 2, and a format with no dot gives 0.
                    lDotPos = InStr(strFormatText, ".")
                    If lDotPos > 0 Then
                        lPrec = Len(Right(strFormatText, Len(strFormatText) - lDotPos))
                    Else
                        lPrec = 0
                    End If
                    ' FormatNumber works on the original vValue, not on the trimmed string.
                    strValue = FormatNumber(vValue, lPrec)
                End If
            Case 4
                ' A DBNull value becomes an empty string instead of reaching CDate.
                If vValue IsNot DBNull.Value Then strValue = G_objService.GetShowDate(CDate(vValue)) Else strValue = ""
            Case Else
                If Len(strFormatText) > 0 Then
                    ' A 0 in the format marks a numeric pattern, so the text is first converted
                    ' with Val, which turns non-numeric text into 0.
                    If InStr(strFormatText, "0") > 0 Then
                        strValue = Format(Val(strValue), strFormatText)
                    Else
                        strValue = Format(strValue, strFormatText)
                    End If
                End If
        End Select
        GetFieldValue = strValue

    End Function
    Private Function GetCaption(ByVal lFieldIdx As Long, ByVal strCaption As String, ByVal strCapAtt As String) As String
        Dim strCap As String

        strCap = G_objService.DB_GetFieldCaption(lFieldIdx)

        strCap = strCap & strCapAtt

        ' The caption is built as database caption, then strCapAtt, then a hyphen and strCaption;
        ' for example, Weight, kg and Gross give Weightkg-Gross.
        strCap = strCap + "-" + strCaption

        GetCaption = strCap
    End Function
End Module
