' Builds an ASP.NET query panel from a stored query form definition and turns the user's entries
' into SQL condition text. On postback, OnInit reads the form index back from the hidden field
' that Render writes and rebuilds the child controls through CreateQryCtl. Rebuilding them this
' early lets them receive the posted values. OnPreRender calls CreateQryCtl again, which covers
' the first request. Render lays the children out in a table of Cols cells per row.
' GetQrySQLString pairs each child control with the field at the same position in oForm to produce
' " And ..." clauses, and AddDefValue feeds default values in through SetDefValue.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports WelraVio.modSysCommon
Imports CalvoBex

Namespace CustomControls
''' <summary>
''' Child controls are created dynamically, so the panel is a naming container. Their client IDs
''' then carry this control's ID as a prefix, which the clear script in CreateQryCtl relies on.
''' </summary>
Public Class CtlQuery
    Inherits WebControls.WebControl
    Implements INamingContainer

    ''' <summary>
    ''' Assigned from the page in OnInit. Every method below except the constructor and the property
    ''' accessors calls through it.
    ''' </summary>
    Private G_oSvc As CalvoBex.SysServer = Nothing

    ''' <summary>
    ''' Holds the loaded query form. Its Fields list is indexed in step with Me.Controls.
    ''' </summary>
    Private oForm As New CalvoBex.SysFormList()

    ''' <summary>
    ''' Number of cells per table row in Render. System value 10110 replaces the default of 3 when
    ''' it is positive.
    ''' </summary>
    Private m_lCols As Int32 = 3
    ''' <summary>
    ''' Zero means no query form is set, and CreateQryCtl then builds nothing.
    ''' </summary>
    Private m_lQryIdx As Int32 = 0
    ''' <summary>
    ''' When True, each field's operator is taken from its child control's QryOperator. Otherwise it
    ''' comes from the field definition.
    ''' </summary>
    Private m_bCondition As Boolean = True
    ''' <summary>
    ''' Pending default values, kept as "name,value" pairs joined by ";". SetDefValue parses them.
    ''' </summary>
    Private m_strDefValue As String = ""
    ''' <summary>
    ''' Accumulated JavaScript statements that empty each child control. Render emits them as the
    ''' body of QueryClear().
    ''' </summary>
    Private m_strScriptClear As String = ""
    Private m_bStyle As Boolean = False

    Sub New()
        ' G_oSvc is still Nothing at construction time. OnInit passes the real service to oForm
        ' once the page is available.
        oForm.SetService(G_oSvc)
    End Sub

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
        modSysCommon.G_GetPageSvc(Page, G_oSvc)

        ' Only a positive setting replaces the column count. Zero or a non-numeric value leaves
        ' the default or the assigned Cols in place.
        If G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10110)) > 0 Then m_lCols = CInt(G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10110)))

        oForm.SetService(G_oSvc)

        If Page.IsPostBack Then
            ' Reads the hidden field written by Render, so the same form is rebuilt on postback
            ' before posted values are applied.
            m_lQryIdx = G_oSvc.SB_MyVal(Page.Request("QRY_FormIdx_" & ID))
            If m_lQryIdx > 0 Then
                ' Parameter 101 is set to the session user number before controls are built on
                ' postback. The OnPreRender path does not set it.
                G_oSvc.LG_SetParaStr(101, G_oSvc.SB_MyTrim(Page.Session("LGUserNo")))
                CreateQryCtl()
            End If
        End If

    End Sub

    Public Property QryIdx() As Int32
        Get
            Return m_lQryIdx
        End Get
        Set(ByVal Value As Int32)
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

    Public Property Cols() As Int32
        Get
            Return m_lCols
        End Get
        Set(ByVal Value As Int32)
            m_lCols = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string on the first request. The SQL is built only on postback, when the
    ''' child controls hold submitted values.
    ''' </summary>
    Public Function GetQrySQL() As String
        Dim strSQL As String

        If Page.IsPostBack = False Then
            Return ""
        Else
            strSQL = ""

            strSQL = GetQrySQLString()

            GetQrySQL = strSQL

        End If

    End Function

    '设置默认值
    Public Sub AddDefValue(ByVal strFieldName As String, ByVal strValue As String)

        ' With no pairs stored yet, no leading ";" is written. For example, AddDefValue("a","1")
        ' then AddDefValue("b","2") gives "a,1;b,2".
        If m_strDefValue.Length = 0 Then
            m_strDefValue = strFieldName & "," & strValue
        Else
            m_strDefValue = m_strDefValue & ";" & strFieldName & "," & strValue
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

    ''' <summary>
    ''' Builds the child controls when OnInit did not, for example on the first request. The guard
    ''' in CreateQryCtl skips a rebuild when oForm.FormIndex already equals m_lQryIdx.
    ''' </summary>
    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        CreateQryCtl()
    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)

        Dim i As Integer

        ' 写入表单号码
        writer.Write("<INPUT type='hidden' id='QRY_FormIdx_" & Me.ID & "' " _
                   & "name='QRY_FormIdx_" & Me.ID & "' " _
                   & "value='" & m_lQryIdx.ToString() & "'>")

        ' 设置表格
        writer.Write("<table width='100%' class='MyCtlQry'>")

        For i = 0 To Me.Controls.Count - 1
            ' Opens a row at each multiple of m_lCols and closes it after the last cell of that
            ' row. With 3 columns and 7 controls, rows open at 0, 3 and 6 and close after 2 and 5.
            If i Mod m_lCols = 0 Then
                writer.Write("<TR style='HEIGHT: 30px'>")
            End If
            writer.Write("<TD>")
            Me.Controls(i).RenderControl(writer)
            writer.Write("</TD>")
            If i Mod m_lCols = m_lCols - 1 Then
                writer.Write("</TR>")
            End If
        Next
        ' Closes a partly filled last row. In the 7-control example, 7 Mod 3 = 1, so the row
        ' opened at index 6 is closed here.
        If Me.Controls.Count Mod m_lCols <> 0 Then writer.Write("</TR>")

        writer.Write("</table>")

        ' The QueryClear function is written only when system value 10104 is positive.
        If G_oSvc.SB_MyVal(G_oSvc.DB_GetSystemValue(10104)) > 0 Then
            writer.Write("<Script>function QueryClear(){")
            writer.Write(m_strScriptClear)
            writer.Write("}</Script>")

        End If

    End Sub

    Private Sub CreateQryCtl()

        Dim i As Int32
        Dim ctl As WebControl = Nothing

        ' Any error in building is logged through Sys_WriteDebug at the handler below, and Resume
        ' Next continues with the next statement.
        On Error GoTo ErrorHandler

        ' Loads only when a form index is set and differs from the one already held in oForm, so
        ' repeated calls in one request do not add controls twice.
        If m_lQryIdx > 0 And oForm.FormIndex <> m_lQryIdx Then
            oForm.SetService(G_oSvc)
            If oForm.LoadQueryList(m_lQryIdx, False) = True Then

                ' 设置默认值
                SetDefValue()

                ' One child control is created per field, in field order. GetQrySQLString depends
                ' on that order to match Controls(i) with Fields(i).
                For i = 0 To oForm.FieldCount - 1
                    Select Case oForm.Fields(i).DataType
                        Case CalvoBex.SysConst.SysFieldTypeConstants.Text
                            Dim c As CtlText = New CtlText()
                            c.IsQuery = m_bCondition
                            c.CaptionIndex = oForm.Fields(i).DBFieldIndex
                            c.IsStyle = m_bStyle
                            c.QryOperator = oForm.Fields(i).SQLOperator
                            ' 设置默认值
                            If Len(oForm.Fields(i).DefaultVal) > 0 Then
                                ' Default text is upper-cased and passed through PV_ConvertSQLVar
                                ' before it becomes the control value.
                                c.Value = G_oSvc.PV_ConvertSQLVar(UCase(oForm.Fields(i).DefaultVal))
                            End If

                            ctl = c

                        Case CalvoBex.SysConst.SysFieldTypeConstants.MT
                            Dim c As CtlMT = New CtlMT()
                            c.IsQuery = m_bCondition
                            c.CaptionIndex = oForm.Fields(i).DBFieldIndex
                            c.IsStyle = m_bStyle

                            c.MTType = oForm.Fields(i).MstTypeIndex
                            c.ControlType = oForm.Fields(i).SubTypeIndex
                            c.ShowType = oForm.Fields(i).BracketLeft
                            c.AttSQL = oForm.Fields(i).AttSQL
                            ' For MTType 7 the attached SQL gets an extra system value chosen by
                            ' the session's LGAppType. For example, LGAppType 2 reads system value
                            ' 10122.
                            If c.MTType = 7 Then
                                c.AttSQL = c.AttSQL & " " & G_oSvc.DB_GetSystemValue(10120 + G_oSvc.SB_MyVal(Page.Session("LGAppType")))
                            End If

                            c.QryOperator = oForm.Fields(i).SQLOperator
                            ' 设置默认值
                            If Len(oForm.Fields(i).DefaultVal) > 0 Then
                                c.Value = G_oSvc.PV_ConvertSQLVar(UCase(oForm.Fields(i).DefaultVal))
                            End If
                            ctl = c

                        Case CalvoBex.SysConst.SysFieldTypeConstants.Number
                            Dim c As CtlNumber = New CtlNumber()
                            c.IsQuery = m_bCondition
                            c.CaptionIndex = oForm.Fields(i).DBFieldIndex
                            c.IsStyle = m_bStyle
                            c.QryOperator = oForm.Fields(i).SQLOperator
                            ' 设置默认值
                            If Len(oForm.Fields(i).DefaultVal) > 0 Then
                                ' Number, Constant and Logic defaults must convert to Int32. Time
                                ' defaults are converted to DateTime.
                                c.Value = Convert.ToInt32(G_oSvc.PV_ConvertSQLVar(UCase(oForm.Fields(i).DefaultVal)))
                            End If

                            ctl = c

                        Case CalvoBex.SysConst.SysFieldTypeConstants.Constant
                            Dim c As CtlConst = New CtlConst()
                            c.IsQuery = m_bCondition
                            c.CaptionIndex = oForm.Fields(i).DBFieldIndex
                            c.IsStyle = m_bStyle
                            c.ConstType = oForm.Fields(i).MstTypeIndex
                            c.QryOperator = oForm.Fields(i).SQLOperator
                            ' IsDefValue is set only when a default value exists.
                            c.IsMustSel = False
                            ' 设置默认值
                            If Len(oForm.Fields(i).DefaultVal) > 0 Then
                                c.IsDefValue = True
                                c.Value = Convert.ToInt32(G_oSvc.PV_ConvertSQLVar(UCase(oForm.Fields(i).DefaultVal)))
                            End If

                            ctl = c

                        Case CalvoBex.SysConst.SysFieldTypeConstants.Logic
                            Dim c As CtlNumber = New CtlNumber()
                            c.IsQuery = m_bCondition
                            c.CaptionIndex = oForm.Fields(i).DBFieldIndex
                            c.IsStyle = m_bStyle
                            c.QryOperator = oForm.Fields(i).SQLOperator
                            ' 设置默认值
                            If Len(oForm.Fields(i).DefaultVal) > 0 Then
                                c.Value = Convert.ToInt32(G_oSvc.PV_ConvertSQLVar(UCase(oForm.Fields(i).DefaultVal)))
                            End If

                            ctl = c

                        Case CalvoBex.SysConst.SysFieldTypeConstants.Time
                            Dim c As CtlDate = New CtlDate()
                            c.IsQuery = m_bCondition
                            c.CaptionIndex = oForm.Fields(i).DBFieldIndex
                            c.IsStyle = m_bStyle
                            c.QryOperator = oForm.Fields(i).SQLOperator
                            ' Subtype 121 marks a time field, and GetQrySQLString then formats its
                            ' values with hours, minutes and seconds.
                            If oForm.Fields(i).SubTypeIndex = 121 Then c.IsTime = True
                            ' 设置默认值
                            If Len(oForm.Fields(i).DefaultVal) > 0 Then
                                c.Value = Convert.ToDateTime(G_oSvc.PV_ConvertSQLVar(UCase(oForm.Fields(i).DefaultVal)))
                            End If

                            ctl = c

                    End Select
                    ' The ID comes from the field's ListDetailID, so it stays the same across the
                    ' rebuild on postback and the posted values can be matched to it.
                    ctl.ID = "Ctl" & Convert.ToString(oForm.Fields(i).ListDetailID)
                    ctl.Width = Unit.Pixel(250)

                    Me.Controls.Add(ctl)

                    If oForm.Fields(i).DataType = CalvoBex.SysConst.SysFieldTypeConstants.Constant Then
                        ' Each control's inner element is addressed as its ClientID plus
                        ' "_ctlMain". Constant fields reset to -1, which GetQrySQLString treats as
                        ' no selection, and every other field resets to an empty string.
                        m_strScriptClear = m_strScriptClear & "document.all('" & ctl.ClientID & "_ctlMain').value=-1;"
                    Else
                        m_strScriptClear = m_strScriptClear & "document.all('" & ctl.ClientID & "_ctlMain').value='';"
                    End If

                Next
            End If
        End If
        Exit Sub
ErrorHandler:
        G_oSvc.Sys_WriteDebug("CtlQuery CreateQryCtl", ErrorToString)
        Resume Next
    End Sub

    ''' <summary>
    ''' Each non-empty entry adds one clause starting with " And ", so the result is either an empty
    ''' string or a chain of conjunctions. Fields whose entry counts as empty add nothing.
    ''' </summary>
    Private Function GetQrySQLString() As String
        Dim i As Integer
        Dim strSQL As String
        Dim strQry As String
        Dim strValue As String

        strSQL = ""
        strQry = "="

        Dim ctlText As CtlText
        Dim ctlMT As CtlMT
        Dim ctlNumber As CtlNumber
        Dim ctlConst As CtlConst
        Dim ctlDate As CtlDate

        ' Controls(i) is cast to the type that matches Fields(i).DataType, which relies on the
        ' position order set up in CreateQryCtl.
        For i = 0 To Controls.Count() - 1
            Select Case oForm.Fields(i).DataType
                Case CalvoBex.SysConst.SysFieldTypeConstants.Text
                    ctlText = CType(Controls(i), CtlText)
                    If m_bCondition = True Then
                        strQry = ConvertQryOperator(ctlText.QryOperator)
                    Else
                        strQry = ConvertQryOperator(oForm.Fields(i).SQLOperator)
                    End If
                    ' TextBox
                    strValue = ctlText.Value

                    strValue = G_oSvc.SB_FormatSQLString(strValue)
                    ' A lone "%" with operator code 1 or 7 is treated as empty, and no clause is
                    ' added.
                    If (ctlText.QryOperator = 1 Or ctlText.QryOperator = 7) And strValue = "%" Then
                        strValue = ""
                    End If

                    ' When system value 10111 is positive, values for operator codes 1 and 7 also
                    ' get a leading "%". For example, "abc" becomes "%abc", and the trailing "%"
                    ' added below produces '%abc%'.
                    If Val(G_oSvc.DB_GetSystemValue(10111)) > 0 Then
                        If (ctlText.QryOperator = 1 Or ctlText.QryOperator = 7) And strValue.Length > 0 And Left(strValue, 1) <> "%" Then
                            strValue = "%" & strValue
                        End If
                    End If

                    If strValue.Length > 0 Then
                        Select Case oForm.Fields(i).SubTypeIndex
                            Case 105
                                ' 身份证号码
                                If Len(strValue) = 13 Then
                                    If Right(strValue, 1) = "'" Then
                                        strValue = Left(strValue, 11)
                                    Else
                                        strValue = Left(strValue, 12)
                                    End If
                                End If
                            Case 110
                                ' 录音文件
                                strQry = ConvertQryOperator(1)
                                If strValue.Length > 0 And Left(strValue, 1) <> "%" Then
                                    strValue = "%" & strValue
                                End If
                        End Select

                    End If

                    If Len(strValue) > 0 Then
                        strSQL = strSQL & " And " & _
                                oForm.Fields(i).FieldName & strQry
                        ' Typing NULL in any letter case compares the field with an empty string
                        ' literal instead of the word itself.
                        If UCase(strValue) <> "NULL" Then
                            If strQry = ConvertQryOperator(1) _
                            Or strQry = ConvertQryOperator(7) Then
                                ' For operator codes 1 and 7, a trailing "%" is added unless the
                                ' value already ends with one. For example, "ab" gives 'ab%' and
                                ' "ab%" stays 'ab%'.
                                If Right(strValue, 1) <> "%" Then
                                    strSQL = strSQL & "'" & strValue & "%'"
                                Else
                                    strSQL = strSQL & "'" & strValue & "'"
                                End If
                            Else
                                strSQL = strSQL & "'" & strValue & "'"
                            End If
                        Else
                            strSQL = strSQL & "''"
                        End If
                    End If
                Case CalvoBex.SysConst.SysFieldTypeConstants.MT
                    ctlMT = CType(Controls(i), CtlMT)
                    If m_bCondition = True Then
                        strQry = ConvertQryOperator(ctlMT.QryOperator)
                    Else
                        strQry = ConvertQryOperator(oForm.Fields(i).SQLOperator)
                    End If
                    ' Combo
                    strValue = ctlMT.Value.Trim()
                    ' Single quotes are doubled directly here, while text fields go through
                    ' SB_FormatSQLString instead.
                    strValue = Replace(strValue, "'", "''")
                    If Len(strValue) > 0 Then
                        If oForm.Fields(i).SubTypeIndex = 110 Then
                            strQry = ConvertQryOperator(1)
                            If Left(strValue, 1) <> "%" Then
                                strValue = "%" & strValue
                            End If
                        End If

                        strSQL = strSQL & " And " & _
                                oForm.Fields(i).FieldName & strQry
                        If UCase(strValue) <> "NULL" Then
                            If strQry = ConvertQryOperator(1) _
                            Or strQry = ConvertQryOperator(7) Then
                                If Right(strValue, 1) <> "%" Then
                                    strSQL = strSQL & "'" & strValue & "%'"
                                Else
                                    strSQL = strSQL & "'" & strValue & "'"
                                End If
                            Else
                                strSQL = strSQL & "'" & strValue & "'"
                            End If
                        Else
                            strSQL = strSQL & "''"
                        End If
                    End If
                Case CalvoBex.SysConst.SysFieldTypeConstants.Number
                ctlNumber = CType(Controls(i), CtlNumber)
                If m_bCondition = True Then
                    strQry = ConvertQryOperator(ctlNumber.QryOperator)
                Else
                    strQry = ConvertQryOperator(oForm.Fields(i).SQLOperator)
                End If
                ' A value of 0 counts as no entry, so a Number field can never filter on zero.
                If ctlNumber.Value <> 0 Then
                    strSQL = strSQL & " And " & _
                            oForm.Fields(i).FieldName & strQry & _
                            Convert.ToString(ctlNumber.Value)
                End If
            Case CalvoBex.SysConst.SysFieldTypeConstants.Constant
                ctlConst = CType(Controls(i), CtlConst)
                If m_bCondition = True Then
                    strQry = ConvertQryOperator(ctlConst.QryOperator)
                Else
                    strQry = ConvertQryOperator(oForm.Fields(i).SQLOperator)
                End If

                ' Negative values, such as the -1 written by QueryClear, mean nothing is selected.
                If ctlConst.Value >= 0 Then
                    Select Case oForm.Fields(i).SubTypeIndex
                        ' Subtype 100 adds no plain comparison here. It is handled by the bit test
                        ' below.
                        Case 100
                        Case 130
                            ' Subtype 130 ignores the chosen operator: selection 0 filters for
                            ' negative values and any other selection for positive ones.
                            If ctlConst.Value = 0 Then
                                strSQL = strSQL & " And " & _
                                    oForm.Fields(i).FieldName & "<0"
                            Else
                                strSQL = strSQL & " And " & _
                                        oForm.Fields(i).FieldName & ">0"
                            End If
                        Case Else
                            strSQL = strSQL & " And " & _
                                    oForm.Fields(i).FieldName & strQry & _
                                    Convert.ToString(ctlConst.Value)
                    End Select

                    If oForm.Fields(i).SubTypeIndex <> 100 Then
                        ' 不处理
                    Else
                        ' Subtype 100 tests a single bit, 2 raised to the selected value.
                        ' Selection 3, for example, tests bit value 8. Operator code 6 requires
                        ' the bit to be clear, and any other code requires it to be set.
                        If ctlConst.QryOperator = 6 Then
                            strSQL = strSQL & " And (" & _
                                    oForm.Fields(i).FieldName & " & Power(2," & _
                                    Convert.ToString(ctlConst.Value) & "))=0"
                        Else
                            strSQL = strSQL & " And (" & _
                                    oForm.Fields(i).FieldName & " & Power(2," & _
                                    Convert.ToString(ctlConst.Value) & "))!=0"
                        End If
                    End If
                End If

            Case CalvoBex.SysConst.SysFieldTypeConstants.Time
                ctlDate = CType(Controls(i), CtlDate)
                If m_bCondition = True Then
                    strQry = ConvertQryOperator(ctlDate.QryOperator)
                Else
                    strQry = ConvertQryOperator(oForm.Fields(i).SQLOperator)
                End If
                ' Dates no later than one day after 1900-01-01 count as empty, so the control's
                ' minimum value adds no condition.
                If DateDiff(DateInterval.Day, CDate("1900-01-01"), ctlDate.Value) > 1 Then
                    Select Case ctlDate.QryOperator
                        ' Operator code 5 on a date-only field compares against the end of that
                        ' day, so the whole chosen day is included.
                        Case 5
                            If oForm.Fields(i).SubTypeIndex <> 121 Then
                                strSQL = strSQL & " And " & _
                                        oForm.Fields(i).FieldName & strQry & _
                                        "'" & Format(ctlDate.Value, "yyyy-MM-dd") & " 23:59:59'"
                            Else
                                strSQL = strSQL & " And " & _
                                         oForm.Fields(i).FieldName & strQry & _
                                         "'" & Format(ctlDate.Value, "yyyy-MM-dd HH:mm:ss") & "'"
                            End If
                        ' Operator code 0 becomes a range over the whole day, or over the whole
                        ' minute for subtype 121. For a time field, that means seconds 00 to 59 of
                        ' the chosen minute.
                        Case 0
                            If oForm.Fields(i).SubTypeIndex <> 121 Then
                                strSQL = strSQL & " And " & _
                                         oForm.Fields(i).FieldName & ">='" & Format(ctlDate.Value, "yyyy-MM-dd") & "' And " & _
                                         oForm.Fields(i).FieldName & "<='" & Format(ctlDate.Value, "yyyy-MM-dd") & " 23:59:59'"
                            Else
                                strSQL = strSQL & " And " & _
                                         oForm.Fields(i).FieldName & ">='" & Format(ctlDate.Value, "yyyy-MM-dd HH:mm:00") & "' And " & _
                                         oForm.Fields(i).FieldName & "<='" & Format(ctlDate.Value, "yyyy-MM-dd HH:mm:59") & "'"
                            End If
                        Case Else
                            If oForm.Fields(i).SubTypeIndex <> 121 Then
                                strSQL = strSQL & " And " & _
                                        oForm.Fields(i).FieldName & strQry & _
                                        "'" & Format(ctlDate.Value, "yyyy-MM-dd") & "'"
                            Else
                                strSQL = strSQL & " And " & _
                                         oForm.Fields(i).FieldName & strQry & _
                                         "'" & Format(ctlDate.Value, "yyyy-MM-dd HH:mm:ss") & "'"
                            End If
                    End Select
                End If

            Case CalvoBex.SysConst.SysFieldTypeConstants.Logic
                ctlNumber = CType(Controls(i), CtlNumber)
                If m_bCondition = True Then
                    strQry = ConvertQryOperator(ctlNumber.QryOperator)
                Else
                    strQry = ConvertQryOperator(oForm.Fields(i).SQLOperator)
                End If
                ' Unlike Number, a Logic value of 0 still filters when IsKeyIn is True, so an
                ' explicit zero can be searched.
                If ctlNumber.Value <> 0 Or ctlNumber.IsKeyIn = True Then
                    strSQL = strSQL & " And " & _
                            oForm.Fields(i).FieldName & strQry & _
                            Convert.ToString(ctlNumber.Value)
                End If
        End Select
        Next

        GetQrySQLString = strSQL
    End Function

    ' 设置默认值
    Private Sub SetDefValue()

        Dim lIdx As Int32
        Dim i As Int32
        Dim strDefValue As String
        Dim strFieldName As String
        Dim strValue As String

        ' Items are read with 1-based positions from the ";"-separated list, and each item is
        ' split on "," into a name and a value.
        For i = 1 To G_oSvc.SB_SeperateGetCount(m_strDefValue, ";")

            strDefValue = G_oSvc.SB_SeperateGetItem(m_strDefValue, i, ";")

            strFieldName = G_oSvc.SB_SeperateGetItem(strDefValue, 1, ",")
            strValue = G_oSvc.SB_SeperateGetItem(strDefValue, 2, ",")

            lIdx = CvtFieldNameToIdx(strFieldName)
            ' Names that match no field are ignored.
            If lIdx >= 0 Then
                oForm.Fields(lIdx).DefaultVal = strValue
            End If

        Next
    End Sub

    Private Function CvtFieldNameToIdx(ByVal strFieldName As String) As Int32

        Dim i As Int32

        ' Matching ignores case and any prefix up to the first dot in the stored field name. For
        ' example, "T.UserName" matches "username".
        strFieldName = strFieldName.ToLower()

        For i = 0 To oForm.FieldCount - 1

            Dim ffTemp As String

            ffTemp = oForm.Fields(i).FieldName.ToLower()

            If InStr(ffTemp, ".") >= 0 Then
                ' With no dot, InStr returns 0 and the full name is kept. With "t.name", InStr
                ' returns 2 and the last 4 characters, "name", remain.
                ffTemp = Right$(ffTemp, ffTemp.Length - InStr(ffTemp, "."))
            End If

            ' The first matching field wins when several share the same name after the prefix is
            ' removed.
            If ffTemp = strFieldName Then Return i
        Next

        Return -1
    End Function
End Class
End Namespace
