' Builds a set of query input controls from a query definition loaded through
' CalvoBex.SysFormList, then turns the values entered in them into a SQL condition fragment. The
' query index comes from QryIdx, view state or the FormIndex request value, and CreateQryCtl adds
' one typed child control per field, with an ID built from the field's ListDetailID. On postback,
' GetQrySQL walks the child controls in field order and builds one condition per field. It then
' balances each field's bracket counts, merges bracket-only rows into their neighbours and joins
' everything with AND/OR into a string of the form " AND (...)". Render emits each child control
' in its own table row and cell.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace CustomControls
''' <summary>
''' Acting as a naming container keeps the generated child IDs unique within this control when
''' several are placed on one page.
''' </summary>
Public Class CtlQueryEx
    Inherits System.Web.UI.WebControls.WebControl
    Implements INamingContainer

    ''' <summary>
    ''' Stays Nothing until OnInit fetches the page service, so the constructor's SetService call
    ''' receives Nothing.
    ''' </summary>
    Private G_oSvc As CalvoBex.SysServer = Nothing
    ''' <summary>
    ''' Holds the loaded query definition; GetQrySQLString relies on its Fields list having the same
    ''' order as Me.Controls, because index lIdx is used for both.
    ''' </summary>
    Private oForm As New CalvoBex.SysFormList

    '傳入的值
    Private m_lQryIdx As Integer = 0
    ''' <summary>
    ''' Passed to each control's IsQuery. When True, each condition uses the operator held by its
    ''' control; when False, it uses the field definition's SQLOperator.
    ''' </summary>
    Private m_bCondition As Boolean = True
    Private m_lHeight As Integer = 500

    ''' <summary>
    ''' The service is not known yet at construction time, so OnInit repeats SetService with the
    ''' page's service.
    ''' </summary>
    Sub New()
        Call oForm.SetService(G_oSvc)
    End Sub

    ''' <summary>
    ''' The service is fetched before anything else because every later step calls G_oSvc. On
    ''' postback the index falls back first to view state and then to the FormIndex request value,
    ''' and the controls are built here so they exist before posted values are applied.
    ''' </summary>
    Protected Overrides Sub OnInit(e As EventArgs)
MyBase.OnInit(e)

        Call modSysCommon.G_GetPageSvc(Page, G_oSvc)
        Call oForm.SetService(G_oSvc)

        If Page.IsPostBack = True Then

            If m_lQryIdx <= 0 Then m_lQryIdx = G_oSvc.SB_MyVal(Me.ViewState("G_CtlQryIdx"))
            If m_lQryIdx <= 0 Then m_lQryIdx = G_oSvc.SB_MyVal(Page.Request("FormIndex"))

            Call CreateQryCtl()

        End If

    End Sub

    ''' <summary>
    ''' Runs again after base state is restored so the stored G_CtlQryIdx can be picked up;
    ''' CreateQryCtl returns at once if the controls were already built for the same index.
    ''' </summary>
    Protected Overrides Sub LoadViewState(savedState As Object)

        MyBase.LoadViewState(savedState)

        If m_lQryIdx <= 0 Then m_lQryIdx = G_oSvc.SB_MyVal(Me.ViewState("G_CtlQryIdx"))

        Call CreateQryCtl()

    End Sub

    ''' <summary>
    ''' Takes effect at the next CreateQryCtl run (OnInit on postback, LoadViewState or
    ''' OnPreRender), so the host must set it before then.
    ''' </summary>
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

    ''' <summary>
    ''' Returns "" on a first request, because no values have been posted yet. On postback it
    ''' returns either "" or a fragment beginning with " AND (", ready to append to an existing
    ''' WHERE clause.
    ''' </summary>
    Public Function GetQrySQL() As String

        If Page.IsPostBack = False Then Return ""

        Dim strRtnSQL As String = ""
        strRtnSQL = GetQrySQLString()

        Return strRtnSQL

    End Function

    ''' <summary>
    ''' On a first request OnInit skips building, so this is where the controls are created for
    ''' initial display.
    ''' </summary>
    Protected Overrides Sub OnPreRender(e As EventArgs)
MyBase.OnPreRender(e)

        Call CreateQryCtl()

    End Sub

    ''' <summary>
    ''' Writes only the children, each wrapped as &lt;TR&gt;&lt;TD&gt;...&lt;/TD&gt;&lt;/TR&gt;,
    ''' with no outer tag, so the host markup has to supply the surrounding TABLE.
    ''' </summary>
    Protected Overrides Sub Render(writer As HtmlTextWriter)
        Dim i As Integer
        For i = 0 To Me.Controls.Count - 1

            writer.Write("<TR><TD>")
            Controls(i).RenderControl(writer)
            writer.Write("</TD></TR>")

        Next
    End Sub

    Private Sub CreateQryCtl()

        Dim oCtl As WebControl = Nothing
        Dim oCtlText As CustomControls.CtlText
        Dim oCtlMT As CustomControls.CtlMT
        Dim oCtlNum As CustomControls.CtlNumber
        Dim oCtlConst As CustomControls.CtlConst
        Dim oCtlDate As CustomControls.CtlDate
        Dim lIdx As Integer

        ' Any error is logged through Sys_WriteDebug, and Resume Next continues with the statement
        ' after the one that failed, so a bad default value does not stop the remaining fields.
        On Error GoTo EndLine

        If m_lQryIdx <= 0 Then Exit Sub
        ' Prevents adding a second set of controls when this method is reached again during the
        ' same request for an already loaded index.
        If oForm.FormIndex = m_lQryIdx Then Exit Sub
        oForm.SetService(G_oSvc)

        If oForm.LoadQueryList(m_lQryIdx, False) = False Then Exit Sub

        ' Saved so that a later postback can rebuild the same controls.
        Me.ViewState("G_CtlQryIdx") = m_lQryIdx

        For lIdx = 0 To oForm.FieldCount - 1
            ' Each data type maps to a control class, and Currency reuses CtlNumber. Default
            ' values are uppercased and passed through PV_ConvertSQLVar, then converted to Int32,
            ' Decimal or DateTime as each control needs; a failed conversion goes to the error
            ' handler.
            Select Case oForm.Fields(lIdx).DataType

                Case CalvoBex.SysConst.SysFieldTypeConstants.SYSConst_FieldDataType_Text

                    oCtlText = New CtlText
                    oCtlText.IsQuery = m_bCondition
                    oCtlText.CaptionIndex = oForm.Fields(lIdx).DBFieldIndex
                    oCtlText.QryOperator = oForm.Fields(lIdx).SQLOperator
                    If Len(oForm.Fields(lIdx).DefaultVal) > 0 Then
                        oCtlText.Value = G_oSvc.PV_ConvertSQLVar(UCase(oForm.Fields(lIdx).DefaultVal))
                    End If
                    oCtl = oCtlText

                Case CalvoBex.SysConst.SysFieldTypeConstants.SYSConst_FieldDataType_Lookup

                    oCtlMT = New CtlMT
                    oCtlMT.IsQuery = m_bCondition
                    oCtlMT.CaptionIndex = oForm.Fields(lIdx).DBFieldIndex
                    oCtlMT.MTType = oForm.Fields(lIdx).MstTypeIndex
                    oCtlMT.AttSQL = oForm.Fields(lIdx).AttSQL
                    oCtlMT.QryOperator = oForm.Fields(lIdx).SQLOperator
                    If Len(oForm.Fields(lIdx).DefaultVal) > 0 Then
                        oCtlMT.Value = G_oSvc.PV_ConvertSQLVar(UCase(oForm.Fields(lIdx).DefaultVal))
                    End If
                    oCtl = oCtlMT

                Case CalvoBex.SysConst.SysFieldTypeConstants.SYSConst_FieldDataType_Number

                    oCtlNum = New CtlNumber
                    oCtlNum.IsQuery = m_bCondition
                    oCtlNum.CaptionIndex = oForm.Fields(lIdx).DBFieldIndex
                    oCtlNum.QryOperator = oForm.Fields(lIdx).SQLOperator
                    If Len(oForm.Fields(lIdx).DefaultVal) > 0 Then
                        oCtlNum.Value = Convert.ToInt32(G_oSvc.PV_ConvertSQLVar(UCase(oForm.Fields(lIdx).DefaultVal)))
                    End If
                    oCtl = oCtlNum

                Case CalvoBex.SysConst.SysFieldTypeConstants.SYSConst_FieldDataType_Const

                    oCtlConst = New CtlConst
                    oCtlConst.IsQuery = m_bCondition
                    oCtlConst.CaptionIndex = oForm.Fields(lIdx).DBFieldIndex
                    oCtlConst.ConstType = oForm.Fields(lIdx).MstTypeIndex
                    oCtlConst.QryOperator = oForm.Fields(lIdx).SQLOperator
                    ' A constant selection is never forced, and IsDefValue is set only when the
                    ' definition supplies a default.
                    oCtlConst.IsMustSel = False

                    If Len(oForm.Fields(lIdx).DefaultVal) > 0 Then
                        oCtlConst.IsDefValue = True
                        oCtlConst.Value = Convert.ToInt32(G_oSvc.PV_ConvertSQLVar(UCase(oForm.Fields(lIdx).DefaultVal)))
                    End If
                    oCtl = oCtlConst

                Case CalvoBex.SysConst.SysFieldTypeConstants.SYSConst_FieldDataType_Date

                    oCtlDate = New CtlDate
                    oCtlDate.IsQuery = m_bCondition
                    oCtlDate.CaptionIndex = oForm.Fields(lIdx).DBFieldIndex
                    oCtlDate.QryOperator = oForm.Fields(lIdx).SQLOperator
                    If Len(oForm.Fields(lIdx).DefaultVal) > 0 Then
                        oCtlDate.Value = Convert.ToDateTime(G_oSvc.PV_ConvertSQLVar(UCase(oForm.Fields(lIdx).DefaultVal)))
                    End If
                    oCtl = oCtlDate

                Case CalvoBex.SysConst.SysFieldTypeConstants.SYSConst_FieldDataType_Currency

                    oCtlNum = New CtlNumber
                    oCtlNum.IsQuery = m_bCondition
                    oCtlNum.CaptionIndex = oForm.Fields(lIdx).DBFieldIndex
                    oCtlNum.QryOperator = oForm.Fields(lIdx).SQLOperator
                    If Len(oForm.Fields(lIdx).DefaultVal) > 0 Then
                        oCtlNum.Value = Convert.ToDecimal(G_oSvc.PV_ConvertSQLVar(UCase(oForm.Fields(lIdx).DefaultVal)))
                    End If
                    oCtl = oCtlNum

            End Select

            ' The ID depends only on the field's ListDetailID (for example 12 gives "Ctl12"), so
            ' it is the same on every request and posted values can find their control again.
            oCtl.ID = "Ctl" & Convert.ToString(oForm.Fields(lIdx).ListDetailID)
            oCtl.Width = Unit.Pixel(250)

            Me.Controls.Add(oCtl)

        Next
        Exit Sub
EndLine:
        Call G_oSvc.Sys_WriteDebug("CtlQuery CreateQryCtl", ErrorToString())
        Resume Next
    End Sub

    ''' <summary>
    ''' Each row of strQryArr describes one field: column 0 holds the opening bracket count, 1 the
    ''' condition text, 2 the closing bracket count and 3 the joiner that follows.
    ''' </summary>
    Private Function GetQrySQLString() As String
        Dim strRtnSQL As String = ""
        Dim strCondSQL As String
        Dim strValue As String
        Dim strOp As String
        Dim strQryArr(,) As String
        Dim lFieldCount As Integer
        Dim lIdx As Integer, i As Integer

        Dim oCtlText As CustomControls.CtlText
        Dim oCtlMT As CustomControls.CtlMT
        Dim oCtlNum As CustomControls.CtlNumber
        Dim oCtlConst As CustomControls.CtlConst
        Dim oCtlDate As CustomControls.CtlDate

        strOp = "="
        ReDim strQryArr(oForm.FieldCount - 1, 3)
        lFieldCount = oForm.FieldCount

        ' The CType casts assume that the control at position lIdx was created for field lIdx,
        ' which holds because CreateQryCtl adds them in field order.
        For lIdx = 0 To Me.Controls.Count - 1

            strCondSQL = ""
            Select Case oForm.Fields(lIdx).DataType
                Case CalvoBex.SysConst.SysFieldTypeConstants.SYSConst_FieldDataType_Text
                    oCtlText = CType(Me.Controls(lIdx), CustomControls.CtlText)

                    If m_bCondition = True Then
                        strOp = ConvertQryOperator(oCtlText.QryOperator)
                    Else
                        strOp = ConvertQryOperator(oForm.Fields(lIdx).SQLOperator)
                    End If

                    strValue = oCtlText.Value

                    '如果條件是起始二字即屬起始查詢匹配%
                    If oCtlText.QryOperator = SysSQLOperate.SQLOp_Begin And strValue = "%" Then
                        strValue = ""
                    End If
                    If oCtlText.QryOperator = SysSQLOperate.SQLOp_Begin And strValue.Length > 0 And Left(strValue, 1) <> "%" Then
                        strValue = "%" & strValue
                    End If

                    If strValue.Length > 0 Then
                        Select Case oForm.Fields(lIdx).SubTypeIndex
                            Case CalvoBex.SysConst.SysFieldSubTypes.SYSConst_FieldSubText_Account
                                ' For the Account subtype, a value exactly 13 characters long is
                                ' cut to its first 12.
                                If Len(strValue) = 13 Then
                                    strValue = Left(strValue, 12)
                                End If
                            Case CalvoBex.SysConst.SysFieldSubTypes.SYSConst_FieldSubText_ID

                                ' The ID subtype always uses the Begin operator with a leading
                                ' "%", whatever operator was chosen.
                                strOp = ConvertQryOperator(SysSQLOperate.SQLOp_Begin)

                                If strValue.Length > 0 And Left(strValue, 1) <> "%" Then
                                    strValue = "%" & strValue
                                End If

                        End Select
                    End If

                    ' Formatting happens before the emptiness check, so a value that formats to ""
                    ' produces no condition.
                    strValue = G_oSvc.SB_FormatSQLString(strValue)

                    If Len(strValue) > 0 Then
                        strCondSQL = strCondSQL & oForm.Fields(lIdx).FieldName & strOp
                        ' A value of "NULL" in any letter case produces an empty string literal ''
                        ' rather than the word itself.
                        If UCase(strValue) <> "NULL" Then
                            ' For the Begin and NoBegin operators, a trailing "%" is added if
                            ' missing, so "%ABC" is emitted as '%ABC%'.
                            If strOp = ConvertQryOperator(SysSQLOperate.SQLOp_Begin) Or strOp = ConvertQryOperator(SysSQLOperate.SQLOp_NoBegin) Then
                                If Right(strValue, 1) <> "%" Then
                                    strCondSQL = strCondSQL & "'" & strValue & "%'"
                                Else
                                    strCondSQL = strCondSQL & "'" & strValue & "'"
                                End If
                            Else
                                strCondSQL = strCondSQL & "'" & strValue & "'"
                            End If
                        Else
                            strCondSQL = strCondSQL & "''"
                        End If
                    End If

                Case CalvoBex.SysConst.SysFieldTypeConstants.SYSConst_FieldDataType_Lookup
                    oCtlMT = CType(Me.Controls(lIdx), CustomControls.CtlMT)

                    If m_bCondition = True Then
                        strOp = ConvertQryOperator(oCtlMT.QryOperator)
                    Else
                        strOp = ConvertQryOperator(oForm.Fields(lIdx).SQLOperator)
                    End If

                    strValue = oCtlMT.Value.Trim
                    strValue = G_oSvc.SB_FormatSQLString(strValue)

                    If Len(strValue) > 0 Then

                        ' The Others lookup subtype is forced to the Begin operator with a leading
                        ' "%".
                        If oForm.Fields(lIdx).SubTypeIndex = CalvoBex.SysConst.SysFieldSubTypes.SYSConst_FieldSubMT_Others Then
                            strOp = ConvertQryOperator(SysSQLOperate.SQLOp_Begin)

                            If Left(strValue, 1) <> "%" Then
                                strValue = "%" & strValue
                            End If

                        End If

                        strCondSQL = strCondSQL & oForm.Fields(lIdx).FieldName & strOp
                        If UCase(strValue) <> "NULL" Then
                            If strOp = ConvertQryOperator(SysSQLOperate.SQLOp_Begin) Or strOp = ConvertQryOperator(SysSQLOperate.SQLOp_NoBegin) Then
                                If Right(strValue, 1) <> "%" Then
                                    strCondSQL = strCondSQL & "'" & strValue & "%'"
                                Else
                                    strCondSQL = strCondSQL & "'" & strValue & "'"
                                End If
                            Else
                                strCondSQL = strCondSQL & "'" & strValue & "'"
                            End If
                        Else
                            strCondSQL = strCondSQL & "''"
                        End If
                    End If

                Case CalvoBex.SysConst.SysFieldTypeConstants.SYSConst_FieldDataType_Number

                    oCtlNum = CType(Me.Controls(lIdx), CustomControls.CtlNumber)

                    If m_bCondition = True Then
                        strOp = ConvertQryOperator(oCtlNum.QryOperator)
                    Else
                        strOp = ConvertQryOperator(oForm.Fields(lIdx).SQLOperator)
                    End If

                    ' A value of 0 means "not entered" and adds no condition.
                    If oCtlNum.Value <> 0 Then
                        strCondSQL = oForm.Fields(lIdx).FieldName & strOp & Convert.ToString(oCtlNum.Value)

                    End If

                Case CalvoBex.SysConst.SysFieldTypeConstants.SYSConst_FieldDataType_Const
                    oCtlConst = CType(Me.Controls(lIdx), CustomControls.CtlConst)

                    If m_bCondition = True Then
                        strOp = ConvertQryOperator(oCtlConst.QryOperator)
                    Else
                        strOp = ConvertQryOperator(oForm.Fields(lIdx).SQLOperator)
                    End If
                    ' A negative value means nothing is selected.
                    If oCtlConst.Value >= 0 Then
                        ' For the checkbox subtype, Value is a bit position. For example, Value 3
                        ' gives (Field & Power(2,3))=0 when the operator is CheckBoxFalse, and !=0
                        ' otherwise.
                        If oForm.Fields(lIdx).SubTypeIndex <> CalvoBex.SysConst.SysFieldSubTypes.SYSConst_FieldSubConst_Checkbox Then
                            strCondSQL = oForm.Fields(lIdx).FieldName & strOp & Convert.ToString(oCtlConst.Value)
                        Else
                            If oCtlConst.QryOperator = CalvoBex.SysSQLOperate.SQLOp_CheckBoxFalse Then
                                strCondSQL = "(" & oForm.Fields(lIdx).FieldName & " & Power(2," & Convert.ToString(oCtlConst.Value) & "))=0"
                            Else
                                strCondSQL = "(" & oForm.Fields(lIdx).FieldName & " & Power(2," & Convert.ToString(oCtlConst.Value) & "))!=0"
                            End If

                        End If

                    End If
                Case CalvoBex.SysConst.SysFieldTypeConstants.SYSConst_FieldDataType_Date
                    oCtlDate = CType(Me.Controls(lIdx), CustomControls.CtlDate)
                        If m_bCondition = True Then
                            strOp = ConvertQryOperator(oCtlDate.QryOperator)
                        Else
                            strOp = ConvertQryOperator(oForm.Fields(lIdx).SQLOperator)
                        End If
                        ' Only dates more than one day after 1900-01-01 produce a condition, so a
                        ' control left at or near that date is treated as empty.
                        If DateDiff(DateInterval.Day, CDate("1900-01-01"), oCtlDate.Value) > 1 Then

                            ' With operator 5 the date gets " 23:59:59" appended; any other
                            ' operator compares against the bare date.
                            If oCtlDate.QryOperator <> 5 Then
                                strCondSQL = oForm.Fields(lIdx).FieldName & strOp & "'" & Format(oCtlDate.Value, "yyyy-MM-dd") & "'"

                            Else
                                strCondSQL = oForm.Fields(lIdx).FieldName & strOp & "'" & Format(oCtlDate.Value, "yyyy-MM-dd") & " 23:59:59'"
                            End If


                        End If
                Case CalvoBex.SysConst.SysFieldTypeConstants.SYSConst_FieldDataType_Currency

                    oCtlNum = CType(Me.Controls(lIdx), CustomControls.CtlNumber)

                    If m_bCondition = True Then
                        strOp = ConvertQryOperator(oCtlNum.QryOperator)
                    Else
                        strOp = ConvertQryOperator(oForm.Fields(lIdx).SQLOperator)
                    End If

                    ' Unlike Number, a Currency value of 0 still produces a condition when IsKeyIn
                    ' reports that it was typed in.
                    If oCtlNum.Value <> 0 Or oCtlNum.IsKeyIn = True Then
                        strCondSQL = oForm.Fields(lIdx).FieldName & strOp & Convert.ToString(oCtlNum.Value)

                    End If

            End Select

            strQryArr(lIdx, 1) = strCondSQL

            ' Only the net bracket count is kept; for example BracketLeft 3 and BracketRight 1
            ' become 2 opening and 0 closing.
            If oForm.Fields(lIdx).BracketLeft = oForm.Fields(lIdx).BracketRight Then
                strQryArr(lIdx, 0) = "0"
                strQryArr(lIdx, 2) = "0"
            ElseIf oForm.Fields(lIdx).BracketLeft > oForm.Fields(lIdx).BracketRight Then
                strQryArr(lIdx, 0) = (oForm.Fields(lIdx).BracketLeft - oForm.Fields(lIdx).BracketRight).ToString
                strQryArr(lIdx, 2) = "0"
            Else
                strQryArr(lIdx, 0) = "0"
                strQryArr(lIdx, 2) = (oForm.Fields(lIdx).BracketRight - oForm.Fields(lIdx).BracketLeft).ToString
            End If

            ' Any condition type other than SQLCon_And joins with " OR ".
            If oForm.Fields(lIdx).ConditionType = SysSQLCondition.SQLCon_And Then
                strQryArr(lIdx, 3) = " AND "
            Else
                strQryArr(lIdx, 3) = " OR "
            End If

        Next

        ' For each row i, later rows are folded into it until CombineBracket returns False; after
        ' each fold, CheckBracket re-nets the rows that have no condition.
        For i = 0 To lFieldCount - 1

            For lIdx = i + 1 To lFieldCount - 1
                If CombineBracket(strQryArr, i, lIdx) = False Then Exit For
                Call CheckBracket(strQryArr, lFieldCount)
            Next
        Next

        ' A row with a condition emits its brackets, condition and joiner. A row without one emits
        ' only its brackets and no joiner, so a field left empty drops out of the expression.
        For i = 0 To lFieldCount - 1

            If strQryArr(i, 1).Length > 0 Then

                strRtnSQL = strRtnSQL & PrcGetBracket(Val(strQryArr(i, 0)), "(") & strQryArr(i, 1) & PrcGetBracket(Val(strQryArr(i, 2)), ")") & strQryArr(i, 3)

            Else
                If Val(strQryArr(i, 0)) > 0 Or Val(strQryArr(i, 2)) > 0 Then
                    If Val(strQryArr(i, 0)) > 0 Then
                        strRtnSQL = strRtnSQL & PrcGetBracket(Val(strQryArr(i, 0)), "(")
                    End If

                    If Val(strQryArr(i, 2)) > 0 Then
                        strRtnSQL = strRtnSQL & PrcGetBracket(Val(strQryArr(i, 2)), ")")
                    End If
                End If
            End If

        Next


        ' The trailing joiner is removed and the rest wrapped; for example "A='1' AND B=2 OR "
        ' becomes " AND (A='1' AND B=2)". A string ending in neither joiner, such as one ending
        ' with a closing bracket, is returned as built.
        If strRtnSQL.Length > 0 Then
            If Right(strRtnSQL, 5) = " AND " Then
                strRtnSQL = " AND (" & Left(strRtnSQL, strRtnSQL.Length - 5) & ")"
            ElseIf Right(strRtnSQL, 4) = " OR " Then
                strRtnSQL = " AND (" & Left(strRtnSQL, strRtnSQL.Length - 4) & ")"
            End If
        End If

        Return strRtnSQL
    End Function

    ''' <summary>
    ''' Repeats strValue lCount times; a count of 0 or less gives "".
    ''' </summary>
    Private Function PrcGetBracket(ByVal lCount As Integer, ByVal strValue As String) As String
        Dim strRtnBracket As String = ""
        Dim i As Integer

        For i = 0 To lCount - 1
            strRtnBracket = strRtnBracket & strValue
        Next

        Return strRtnBracket
    End Function

    ''' <summary>
    ''' For each row without a condition, cancels opening against closing brackets, keeping only the
    ''' larger side's excess. Callers ignore the return value.
    ''' </summary>
    Private Function CheckBracket(ByRef Arr As Object, ByVal lArrCount As Integer) As Integer
        Dim i As Integer

        For i = 0 To lArrCount - 1
            If Arr(i, 1).length = 0 Then

                If Val(Arr(i, 0)) = Val(Arr(i, 2)) Then
                    Arr(i, 0) = "0"
                    Arr(i, 2) = "0"
                ElseIf Val(Arr(i, 0)) > Val(Arr(i, 2)) Then
                    Arr(i, 0) = (Val(Arr(i, 0)) - Val(Arr(i, 2))).ToString
                    Arr(i, 2) = "0"
                Else
                    Arr(i, 0) = "0"
                    Arr(i, 2) = (Val(Arr(i, 2)) - Val(Arr(i, 0))).ToString
                End If
            End If

        Next
    End Function

    ''' <summary>
    ''' Returns True when row lTo is entirely empty, so the scan moves past it.
    ''' </summary>
    Private Function CombineBracket(ByRef Arr As Object, ByVal lFrom As Integer, ByVal lTo As Integer) As Boolean

        If Val(Arr(lTo, 0)) = 0 And Arr(lTo, 1).length = 0 And Val(Arr(lTo, 2)) = 0 Then Return True
        ' When row lFrom has only opening brackets, it absorbs row lTo. For example, from (2,"",0)
        ' and to (1,"A=1",0," OR ") give from (3,"A=1",0," OR "), and to becomes (0,"",0).
        If Val(Arr(lFrom, 0)) > 0 And Arr(lFrom, 1).length = 0 And Val(Arr(lFrom, 2)) = 0 Then
            Arr(lFrom, 0) = Val(Arr(lFrom, 0)) + Val(Arr(lTo, 0))
            Arr(lFrom, 1) = Arr(lTo, 1)
            Arr(lFrom, 2) = Arr(lTo, 2)
            Arr(lFrom, 3) = Arr(lTo, 3)
            Arr(lTo, 0) = "0"
            Arr(lTo, 1) = ""
            Arr(lTo, 2) = "0"
            Return True
        ElseIf Val(Arr(lTo, 0)) = 0 And Arr(lTo, 1).length = 0 And Val(Arr(lTo, 2)) > 0 Then
            Arr(lFrom, 2) = Val(Arr(lFrom, 2)) + Val(Arr(lTo, 2))

            Arr(lTo, 2) = "0"
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Adds nothing beyond the base load; controls are built in OnInit, LoadViewState and
    ''' OnPreRender instead.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)

    End Sub

End Class

End Namespace
