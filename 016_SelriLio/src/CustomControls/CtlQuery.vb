' Builds a search panel from a stored query definition and turns the values typed into it into an
' SQL condition string. OnInit and OnPreRender call CreateQryCtl, which loads the definition into
' oForm, applies defaults from AddDefValue and adds one input control per field. Render lays those
' controls out in a table and emits a hidden field so the query index survives postback.
' GetQrySQLString then walks Controls and oForm.Fields in step to append one " And ..." clause per
' filled field. Controls must be added in the same order as the fields.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports CalvoBex
Imports CalvoBex.SysConst

Namespace CustomControls
    Public Class CtlQuery
        Inherits CtlBase
        ''' <summary>
        ''' Holds the loaded query definition; its Fields list is indexed in parallel with this
        ''' control's Controls collection.
        ''' </summary>
        Private oForm As New CalvoBex.SysFormList
        ''' <summary>
        ''' Number of input cells per table row; OnInit replaces it with system value 10110 when
        ''' that value is positive.
        ''' </summary>
        Private m_lCols As Integer = 3
        ''' <summary>
        ''' Index of the query definition to show; zero means none, so no input controls are built.
        ''' </summary>
        Private m_lQryIdx As Integer = 0
        ''' <summary>
        ''' Passed to every child as IsQuery; it also makes GetQrySQLString take each operator from
        ''' the child control instead of from the field definition.
        ''' </summary>
        Private m_bCondition As Boolean = True
        ''' <summary>
        ''' Pending defaults as "name,value" pairs joined by ";", consumed by SetDefValue.
        ''' </summary>
        Private m_strDefValue As String = ""
        ''' <summary>
        ''' Client script built up one statement per field, emptied into the QueryClear function
        ''' during Render.
        ''' </summary>
        Private m_strScriptClear As String = ""
        Private m_bStyle As Boolean = False
        Sub New()
            oForm.SetService(Svc)
        End Sub

        ''' <summary>
        ''' On postback the query index is read back from the hidden input that Render wrote, so the
        ''' same dynamic controls can be rebuilt at Init time, when ASP.NET can still hand them
        ''' their posted values.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)
            ' Only a positive value overrides the default of three columns, so zero or non-numeric
            ' system values leave it unchanged.
            If Svc.SB_MyVal(Svc.DB_GetSystemValue(10110)) > 0 Then
                m_lCols = Svc.SB_MyVal(Svc.DB_GetSystemValue(10110))
            End If
            oForm.SetService(Svc)
            If Page.IsPostBack = True Then
                m_lQryIdx = Svc.SB_MyVal(Page.Request("QRY_FormIdx_" & Me.ID))
                If m_lQryIdx > 0 Then CreateQryCtl()
            End If
        End Sub

        Public Property QryIdx() As Integer
            Get
                Return m_lQryIdx
            End Get
            Set(ByVal Value As Integer)
                m_lQryIdx = Value
            End Set
        End Property
        Public Property IsCondition() As Boolean
            Get
                Return m_bCondition
            End Get
            Set(ByVal Value As Boolean)
                m_bCondition = Value
            End Set
        End Property
        Public Property Cols() As Integer
            Get
                Return m_lCols
            End Get
            Set(ByVal Value As Integer)
                m_lCols = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns an empty string on a first request because no values have been posted yet;
        ''' otherwise the result is a run of " And field op value" clauses, or empty when nothing
        ''' was filled.
        ''' </summary>
        Public Function GetQrySQL() As String
            If Page.IsPostBack = False Then Return ""
            Dim strResult As String = ""
            strResult = GetQrySQLString()
            Return strResult
        End Function


        ''' <summary>
        ''' Defaults only take effect if added before CreateQryCtl runs, which is in OnInit on
        ''' postback or in OnPreRender otherwise. For example, calls with ("Name","A") then
        ''' ("Code","7") give "Name,A;Code,7".
        ''' </summary>
        Public Sub AddDefValue(ByVal strFieldName As String, ByVal strValue As String)
            If m_strDefValue.Length = 0 Then
                m_strDefValue = strFieldName & "," & strValue
            Else
                m_strDefValue &= ";" & strFieldName & "," & strValue
            End If
        End Sub


        Public Property IsStyle() As Boolean
            Get
                Return m_bStyle
            End Get
            Set(ByVal Value As Boolean)
                m_bStyle = Value
            End Set
        End Property

        Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
            MyBase.OnPreRender(e)
            CreateQryCtl()
        End Sub

        ''' <summary>
        ''' The hidden input must keep the name QRY_FormIdx_ plus the ID, because OnInit reads
        ''' exactly that key from the request.
        ''' </summary>
        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
            writer.Write("<INPUT type='hidden' id='QRY_FormIdx_" & Me.ID & "' name='QRY_FormIdx_" & Me.ID & "' value='" & m_lQryIdx.ToString & "'>")
            If UseDefaultStyle Then
                writer.Write("<table border='1' borderColor='#c9d8e9' cellPadding='1' cellSpacing='1' width='100%' align='left' bgcolor='#eef7ff'>")
            Else
                writer.Write("<table width='100%'>")
            End If
            Dim lCnt As Integer
            ' Cells wrap every m_lCols controls. With 3 columns and 7 controls, rows open at 0, 3
            ' and 6, close after 2 and 5, and the last row is closed below because 7 Mod 3 is 1.
            For lCnt = 0 To Controls.Count - 1
                If lCnt Mod m_lCols = 0 Then
                    writer.Write("<TR style='HEIGHT: 30px'>")
                    ' A narrow spacer cell opens each row in the default style, so styled rows
                    ' hold one more cell than m_lCols.
                    If UseDefaultStyle Then writer.Write("<TD width=10>&nbsp;</TD>")
                End If
                writer.Write("<TD>")
                Controls(lCnt).RenderControl(writer)
                writer.Write("</TD>")
                If lCnt Mod m_lCols = m_lCols - 1 Then
                    writer.Write("</TR>")
                End If
            Next
            If Controls.Count Mod m_lCols <> 0 Then writer.Write("</TR>")
            writer.Write("</table>")
            ' QueryClear is only written when system value 10104 is positive; the script resets
            ' each input to empty text, or to -1 for constant lists.
            If Svc.SB_MyVal(Svc.DB_GetSystemValue(10104)) > 0 Then
                writer.Write("<Script>function QueryClear(){")
                writer.Write(m_strScriptClear)
                writer.Write("}</Script>")
            End If
        End Sub

        ''' <summary>
        ''' The second condition skips building when oForm already reports the requested index. Any
        ''' runtime error is logged through Sys_WriteDebug, and execution resumes at the next
        ''' statement.
        ''' </summary>
        Private Sub CreateQryCtl()
            On Error GoTo ErrHandle
            If m_lQryIdx > 0 And oForm.FormIndex() <> m_lQryIdx Then
                Dim lCnt As Integer
                Dim CtlTemp As WebControl = Nothing
                oForm.SetService(Svc)
                ' A failed load leaves the control with no inputs, so Render draws an empty table
                ' and GetQrySQLString returns "".
                If oForm.LoadQueryList(m_lQryIdx, False) = False Then Exit Sub
                ' Runs after the load so defaults overwrite DefaultVal on the freshly loaded
                ' fields, and before the loop so they reach the new controls.
                SetDefValue()
                For lCnt = 0 To oForm.FieldCount - 1
                    Select Case oForm.Fields(lCnt).DataType
                        Case SysFieldTypeConstants.SysFieldTypeText
                            Dim TextTemp As New CtlText
                            TextTemp.IsQuery = m_bCondition
                            TextTemp.CaptionIndex = oForm.Fields(lCnt).DBFieldIndex
                            TextTemp.QryOperator = oForm.Fields(lCnt).SQLOperator
                            If Len(oForm.Fields(lCnt).DefaultVal) > 0 Then
                                ' Every default goes through UCase and PV_ConvertSQLVar before
                                ' use; the number, constant, object and date branches then convert
                                ' the result with Convert.ToInt32 or Convert.ToDateTime.
                                TextTemp.Value = Svc.PV_ConvertSQLVar(UCase(oForm.Fields(lCnt).DefaultVal))
                            End If
                            CtlTemp = TextTemp
                        Case SysFieldTypeConstants.SysFieldTypeMST
                            Dim MTTemp As New CtlMT
                            MTTemp.IsQuery = m_bCondition
                            MTTemp.CaptionIndex = oForm.Fields(lCnt).DBFieldIndex
                            MTTemp.MTType = oForm.Fields(lCnt).MstTypeIndex
                            MTTemp.AttSQL = oForm.Fields(lCnt).AttSQL
                            If MTTemp.MTType = SysFieldSubType.SysFieldSubTypeAPP Then
                                ' For the APP subtype, extra SQL from system value 10120 plus the
                                ' session's LGAppType is appended, so each application type reads
                                ' its own setting.
                                MTTemp.AttSQL &= " " & Svc.DB_GetSystemValue(10120 + Svc.SB_MyVal(Page.Session("LGAppType")))
                            End If
                            MTTemp.QryOperator = oForm.Fields(lCnt).SQLOperator
                            If Len(oForm.Fields(lCnt).DefaultVal) > 0 Then
                                MTTemp.Value = Svc.PV_ConvertSQLVar(UCase(oForm.Fields(lCnt).DefaultVal))
                            End If
                            CtlTemp = MTTemp
                        Case SysFieldTypeConstants.SysFieldTypeNumber
                            Dim NumberTemp As New CtlNumber
                            NumberTemp.IsQuery = m_bCondition
                            NumberTemp.CaptionIndex = oForm.Fields(lCnt).DBFieldIndex
                            NumberTemp.QryOperator = oForm.Fields(lCnt).SQLOperator
                            If Len(oForm.Fields(lCnt).DefaultVal) > 0 Then
                                NumberTemp.Value = Convert.ToInt32(Svc.PV_ConvertSQLVar(UCase(oForm.Fields(lCnt).DefaultVal)))
                            End If
                            CtlTemp = NumberTemp
                        Case SysFieldTypeConstants.SysFieldTypeConst
                            Dim ConstTemp As New CtlConst
                            ConstTemp.IsQuery = m_bCondition
                            ConstTemp.CaptionIndex = oForm.Fields(lCnt).DBFieldIndex
                            ConstTemp.ConstType = oForm.Fields(lCnt).MstTypeIndex
                            ConstTemp.QryOperator = oForm.Fields(lCnt).SQLOperator
                            ' IsMustSel is switched off so the list can stay unselected, which
                            ' GetQrySQLString reads as a negative value and skips.
                            ConstTemp.IsMustSel = False
                            If Len(oForm.Fields(lCnt).DefaultVal) > 0 Then
                                ConstTemp.IsDefValue = True
                                ConstTemp.Value = Convert.ToInt32(Svc.PV_ConvertSQLVar(UCase(oForm.Fields(lCnt).DefaultVal)))
                            End If
                            CtlTemp = ConstTemp
                        Case SysFieldTypeConstants.SysFieldTypeDate
                            Dim DateTemp As New CtlDate
                            DateTemp.IsQuery = m_bCondition
                            DateTemp.CaptionIndex = oForm.Fields(lCnt).DBFieldIndex
                            DateTemp.QryOperator = oForm.Fields(lCnt).SQLOperator
                            If oForm.Fields(lCnt).SubTypeIndex = SysFieldSubType.SysFieldSubTypeTime Then DateTemp.IsTime = True
                            If Len(oForm.Fields(lCnt).DefaultVal) > 0 Then
                                DateTemp.Value = Convert.ToDateTime(Svc.PV_ConvertSQLVar(UCase(oForm.Fields(lCnt).DefaultVal)))
                            End If
                            CtlTemp = DateTemp
                        ' Object fields reuse the numeric input; GetQrySQLString treats them apart
                        ' only by also honouring IsKeyIn.
                        Case SysFieldTypeConstants.SysFieldTypeObject
                            Dim ObjectTemp As New CtlNumber
                            ObjectTemp.IsQuery = m_bCondition
                            ObjectTemp.CaptionIndex = oForm.Fields(lCnt).DBFieldIndex
                            ObjectTemp.QryOperator = oForm.Fields(lCnt).SQLOperator
                            If Len(oForm.Fields(lCnt).DefaultVal) > 0 Then
                                ObjectTemp.Value = Convert.ToInt32(Svc.PV_ConvertSQLVar(UCase(oForm.Fields(lCnt).DefaultVal)))
                            End If
                            CtlTemp = ObjectTemp
                    End Select
                    ' The ID comes from ListDetailID, so it stays the same across requests and
                    ' posted values map back to the right control.
                    CtlTemp.ID = "Ctl" & Convert.ToString(oForm.Fields(lCnt).ListDetailID)
                    CtlTemp.Width = Unit.Pixel(250)
                    Controls.Add(CtlTemp)
                    If oForm.Fields(lCnt).DataType = SysFieldTypeConstants.SysFieldTypeConst Then
                        ' Constant lists are reset to -1, matching the "Value >= 0" test that
                        ' GetQrySQLString uses to skip an unselected list.
                        m_strScriptClear &= "document.all('" & CtlTemp.ClientID & "_ctlMain').value=-1;"
                    Else
                        m_strScriptClear &= "document.all('" & CtlTemp.ClientID & "_ctlMain').value='';"
                    End If
                Next
            End If
            Exit Sub
ErrHandle:
            Svc.Sys_WriteDebug("CtlQuery CreateQryCtl", ErrorToString())
            Resume Next
        End Sub

        ''' <summary>
        ''' Assumes Controls(i) was built from oForm.Fields(i); any control added out of that order
        ''' would be cast to the wrong type here.
        ''' </summary>
        Private Function GetQrySQLString() As String
            Dim lCnt As Integer
            Dim strResult As String = ""
            Dim strOperator As String = "="
            For lCnt = 0 To Controls.Count - 1
                Select Case oForm.Fields(lCnt).DataType
                    Case SysConst.SysFieldTypeConstants.SysFieldTypeText
                        Dim strValue As String
                        Dim CtlText As CtlText = Controls(lCnt)
                        If m_bCondition Then
                            strOperator = ConvertQryOperator(CtlText.QryOperator)
                        Else
                            strOperator = ConvertQryOperator(oForm.Fields(lCnt).SQLOperator)
                        End If
                        strValue = CtlText.Value
                        strValue = Svc.SB_FormatSQLString(strValue)
                        ' With operator code 1, a lone "%" is treated as no input.
                        If CtlText.QryOperator = 1 And strValue = "%" Then strValue = ""
                        ' When system value 10111 is positive, operator code 1 also gets a leading
                        ' wildcard, so "abc" becomes "%abc" and later '%abc%'.
                        If Val(Svc.DB_GetSystemValue(10111)) > 0 Then
                            If CtlText.QryOperator = 1 And strValue.Length > 0 And Left(strValue, 1) <> "%" Then strValue = "%" & strValue
                        End If
                        If strValue.Length > 0 Then
                            ' Only Code and Zip subtypes change the value. Code keeps its
                            ' operator, and a 13-character value is cut to 12, e.g.
                            ' "1234567890123" becomes "123456789012". Zip falls through to force
                            ' LIKE with a leading wildcard. All other subtypes jump straight to
                            ' clause building.
                            Select Case oForm.Fields(lCnt).SubTypeIndex
                                Case SysConst.SysFieldSubType.SysFieldSubTypeCode
                                    If Len(strValue) <> 13 Then GoTo SkipNext
                                    strValue = Left(strValue, 12)
                                    GoTo SkipNext
                                Case SysConst.SysFieldSubType.SysFieldSubTypeZip
                                Case Else
                                    GoTo SkipNext
                            End Select
                            strOperator = ConvertQryOperator(SysConst.SysQryOperator.SysQryOperatorLike)
                            If strValue.Length > 0 And Left(strValue, 1) <> "%" Then strValue = "%" & strValue
                        End If
SkipNext:
                        If Len(strValue) > 0 Then
                            strResult &= " And " & oForm.Fields(lCnt).FieldName & strOperator
                            ' A value of "NULL" in any case is compared against an empty string
                            ' literal instead of being quoted as text.
                            If UCase(strValue) <> "NULL" Then
                                ' For both LIKE operators a trailing "%" is added unless one is
                                ' already there, so matching is always open-ended on the right.
                                If strOperator = ConvertQryOperator(SysConst.SysQryOperator.SysQryOperatorLike) Or strOperator = ConvertQryOperator(SysConst.SysQryOperator.SysQryOperatorLikeTab) Then
                                    If Right(strValue, 1) <> "%" Then
                                        strResult &= "'" & strValue & "%'"
                                    Else
                                        strResult &= "'" & strValue & "'"
                                    End If
                                Else
                                    strResult &= "'" & strValue & "'"
                                End If
                            Else
                                strResult &= "''"
                            End If
                        End If
                    Case SysConst.SysFieldTypeConstants.SysFieldTypeMST
                        Dim MTTemp As CtlMT = Controls(lCnt)
                        Dim strValue As String
                        If m_bCondition Then
                            strOperator = ConvertQryOperator(MTTemp.QryOperator)
                        Else
                            strOperator = ConvertQryOperator(oForm.Fields(lCnt).SQLOperator)
                        End If
                        ' Quotes are doubled here by hand, where the text branch uses
                        ' SB_FormatSQLString.
                        strValue = MTTemp.Value.Trim().Replace("'", "''")
                        If Len(strValue) > 0 Then
                            ' Zip fields force LIKE with a leading wildcard, so "123" becomes
                            ' '%123%'.
                            If oForm.Fields(lCnt).SubTypeIndex = SysConst.SysFieldSubType.SysFieldSubTypeZip Then
                                strOperator = ConvertQryOperator(SysConst.SysQryOperator.SysQryOperatorLike)
                                If Left(strValue, 1) <> "%" Then strValue = "%" & strValue
                            End If
                            strResult &= " And " & oForm.Fields(lCnt).FieldName & strOperator
                            If UCase(strValue) <> "NULL" Then
                                If strOperator = ConvertQryOperator(SysConst.SysQryOperator.SysQryOperatorLike) Or strOperator = ConvertQryOperator(SysConst.SysQryOperator.SysQryOperatorLikeTab) Then
                                    If Right(strValue, 1) <> "%" Then
                                        strResult &= "'" & strValue & "%'"
                                    Else
                                        strResult &= "'" & strValue & "'"
                                    End If
                                Else
                                    strResult &= "'" & strValue & "'"
                                End If
                            Else
                                strResult &= "''"
                            End If
                        End If
                    Case SysConst.SysFieldTypeConstants.SysFieldTypeNumber
                        Dim NumberTemp As CtlNumber = Controls(lCnt)
                        If m_bCondition Then
                            strOperator = ConvertQryOperator(NumberTemp.QryOperator)
                        Else
                            strOperator = ConvertQryOperator(oForm.Fields(lCnt).SQLOperator)
                        End If
                        ' Zero counts as empty, so a search for the value 0 itself adds no clause.
                        If NumberTemp.Value <> 0 Then
                            strResult &= " And " & oForm.Fields(lCnt).FieldName & strOperator & NumberTemp.Value
                        End If
                    Case SysConst.SysFieldTypeConstants.SysFieldTypeConst
                        Dim ConstTemp As CtlConst = Controls(lCnt)
                        If m_bCondition Then
                            strOperator = ConvertQryOperator(ConstTemp.QryOperator)
                        Else
                            strOperator = ConvertQryOperator(oForm.Fields(lCnt).SQLOperator)
                        End If
                        ' A negative value means nothing is selected, which is also what the clear
                        ' script sets.
                        If ConstTemp.Value >= 0 Then
                            If oForm.Fields(lCnt).SubTypeIndex <> SysConst.SysFieldSubType.SysFieldSubTypeMult Then
                                ' GL constants ignore the operator: a selected value of 0 gives
                                ' "field<0" and any other value gives "field>0".
                                If oForm.Fields(lCnt).SubTypeIndex = SysConst.SysFieldSubType.SysFieldSubTypeGL Then
                                    If ConstTemp.Value = 0 Then
                                        strResult &= " And " & oForm.Fields(lCnt).FieldName & "<0"
                                    Else
                                        strResult &= " And " & oForm.Fields(lCnt).FieldName & ">0"
                                    End If
                                Else
                                    strResult &= " And " & oForm.Fields(lCnt).FieldName & strOperator & ConstTemp.Value
                                End If
                            End If
                            ' Mult fields are bit masks. The selected value picks bit Power(2,
                            ' value), e.g. 3 tests mask 8; the ExceptMultCon operator requires
                            ' that bit clear, and any other operator requires it set.
                            If oForm.Fields(lCnt).SubTypeIndex = SysConst.SysFieldSubType.SysFieldSubTypeMult Then
                                If ConstTemp.QryOperator = SysQryOperator.SysQryOperatorExceptMultCon Then
                                    strResult &= " And (" & oForm.Fields(lCnt).FieldName & " & Power(2," & ConstTemp.Value & "))=0"
                                Else
                                    strResult &= " And (" & oForm.Fields(lCnt).FieldName & " & Power(2," & ConstTemp.Value & "))!=0"
                                End If
                            End If
                        End If
                    Case SysConst.SysFieldTypeConstants.SysFieldTypeDate
                        Dim DateTemp As CtlDate = Controls(lCnt)
                        If m_bCondition Then
                            strOperator = ConvertQryOperator(DateTemp.QryOperator)
                        Else
                            strOperator = ConvertQryOperator(oForm.Fields(lCnt).SQLOperator)
                        End If
                        ' A date no more than one day after 1900-01-01 is treated as unset, and
                        ' the field adds no clause.
                        If DateDiff(DateInterval.Day, CDate("1900-01-01"), DateTemp.Value) <= 1 Then GoTo SkipDefDate
                        ' This branch reads the control's own operator even when m_bCondition is
                        ' False, though strOperator may have come from the field definition.
                        Select Case DateTemp.QryOperator
                            ' Less on a date-only field compares against 23:59:59 of that day, so
                            ' the whole chosen day is included.
                            Case SysQryOperator.SysQryOperatorLess
                                If oForm.Fields(lCnt).SubTypeIndex <> SysConst.SysFieldSubType.SysFieldSubTypeTime Then
                                    strResult &= " And " & oForm.Fields(lCnt).FieldName & strOperator _
                                        & "'" & Format(DateTemp.Value, "yyyy-MM-dd") & " 23:59:59'"
                                Else
                                    strResult &= " And " & oForm.Fields(lCnt).FieldName & strOperator _
                                        & "'" & Format(DateTemp.Value, "yyyy-MM-dd HH:mm:ss") & "'"
                                End If
                            ' More ignores strOperator and builds a closed range: the whole day
                            ' for dates, or the whole minute from :00 to :59 for time fields.
                            Case SysQryOperator.SysQryOperatorMore
                                If oForm.Fields(lCnt).SubTypeIndex <> SysConst.SysFieldSubType.SysFieldSubTypeTime Then
                                    strResult &= " And " & oForm.Fields(lCnt).FieldName & ">='" & Format(DateTemp.Value, "yyyy-MM-dd") & "'" _
                                    & " And " & oForm.Fields(lCnt).FieldName & "<='" & Format(DateTemp.Value, "yyyy-MM-dd") & " 23:59:59'"
                                Else
                                    strResult &= " And " & oForm.Fields(lCnt).FieldName & ">='" & Format(DateTemp.Value, "yyyy-MM-dd HH:mm:00") & "'" _
                                    & " And " & oForm.Fields(lCnt).FieldName & "<='" & Format(DateTemp.Value, "yyyy-MM-dd HH:mm:59") & "'"
                                End If
                            Case Else
                                If oForm.Fields(lCnt).SubTypeIndex <> SysConst.SysFieldSubType.SysFieldSubTypeTime Then
                                    strResult &= " And " & oForm.Fields(lCnt).FieldName & strOperator _
                                        & "'" & Format(DateTemp.Value, "yyyy-MM-dd") & "'"
                                Else
                                    strResult &= " And " & oForm.Fields(lCnt).FieldName & strOperator _
                                        & "'" & Format(DateTemp.Value, "yyyy-MM-dd HH:mm:ss") & "'"
                                End If
                        End Select
SkipDefDate:
                    Case SysConst.SysFieldTypeConstants.SysFieldTypeObject
                        Dim ObjectTemp As CtlNumber = Controls(lCnt)
                        If m_bCondition Then
                            strOperator = ConvertQryOperator(ObjectTemp.QryOperator)
                        Else
                            strOperator = ConvertQryOperator(oForm.Fields(lCnt).SQLOperator)
                        End If
                        ' IsKeyIn lets an explicitly entered zero still filter, unlike plain
                        ' numbers.
                        If ObjectTemp.Value <> 0 Or ObjectTemp.IsKeyIn = True Then
                            strResult &= " And " & oForm.Fields(lCnt).FieldName & strOperator & ObjectTemp.Value
                        End If
                End Select
            Next
            Return strResult
        End Function
        ''' <summary>
        ''' Applies each queued default by field name; names not found in the loaded definition are
        ''' ignored.
        ''' </summary>
        Private Sub SetDefValue()
            Dim lCnt As Integer, lIdx As Integer, strFieldName As String, strValue As String, strTemp As String
            For lCnt = 1 To Svc.SB_SeperateGetCount(m_strDefValue, ";")
                strTemp = Svc.SB_SeperateGetItem(m_strDefValue, lCnt, ";")
                strFieldName = Svc.SB_SeperateGetItem(strTemp, 1, ",")
                strValue = Svc.SB_SeperateGetItem(strTemp, 2, ",")
                lIdx = CvtFieldNameToIdx(strFieldName)
                If lIdx >= 0 Then oForm.Fields(lIdx).DefaultVal = strValue
            Next
        End Sub
        ''' <summary>
        ''' Matches case-insensitively on the part after the first dot, so "t.Name" matches "name".
        ''' When there is no dot, InStr gives 0 and Right keeps the whole name. The first match
        ''' wins, and -1 means no match.
        ''' </summary>
        Private Function CvtFieldNameToIdx(ByVal strFieldName As String) As Integer
            strFieldName = strFieldName.ToLower
            Dim lCnt As Integer, strTemp As String
            For lCnt = 0 To oForm.FieldCount - 1
                strTemp = oForm.Fields(lCnt).FieldName.ToLower
                If InStr(strTemp, ".") >= 0 Then strTemp = Right(strTemp, strTemp.Length - InStr(strTemp, "."))
                If strTemp = strFieldName Then Return lCnt
            Next
            Return -1
        End Function
    End Class

End Namespace
