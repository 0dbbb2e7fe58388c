Option Strict Off
Option Explicit On
Imports CalvoBex.SysConst

Partial Public Class SetPrvMT
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object

    Private lPrvFromIdx As Integer = -1 '功能权限FromIndex
    Private lPrvValue As PrvFormOperatorConstants = PrvFormOperatorConstants.PREV_CTL_CANADDNEW '功能权限FormValuex
    Public strAttSQL As String = ""
    Public oData As New DataTable
    Public oRow As DataRow
    ''' <summary>
    ''' Permission holder read by FormPrvShow. GetPrevilige takes its own holder as a parameter and
    ''' does not use this field.
    ''' </summary>
    Dim oPrv As New Fennoza.AWSysPrevlige.SysPrevilige
    Public lPrvID As Integer

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oRs As ADODB.Recordset
        lPrvID = m_lKeyID
        oPrv.SetService(G_objService)
        oPrv.LoadFromDB(lPrvID)
        For i As Integer = 1 To 7
            oData.Columns.Add(CStr(i))
        Next
        oRs = G_objService.DB_ExecSelectSQL("Select FormListIndex,Description,PvValIndex,PvBitIndex From SysFormList Where PvValIndex>=0 And PvBitIndex>=0 Order By FormListIndex", False)
        While Not oRs.EOF
            oRow = oData.NewRow
            oData.Rows.Add(oRow)
            oRow("1") = G_objService.SB_MyTrim(oRs.Fields("FormListIndex").Value)
            oRow("2") = 2
            oRow("3") = G_objService.SB_MyTrim(oRs.Fields("Description").Value)
            oRow("4") = FormPrvShow(G_objService.SB_MyVal(oRs.Fields("FormListIndex").Value))
            oRow("5") = oPrv.FormGetPrevilige(G_objService.SB_MyVal(oRs.Fields("PvValIndex").Value), G_objService.SB_MyVal(oRs.Fields("PvBitIndex").Value))
            oRow("6") = G_objService.SB_MyTrim(oRs.Fields("PvValIndex").Value)
            oRow("7") = G_objService.SB_MyTrim(oRs.Fields("PvBitIndex").Value)
            oRs.MoveNext()
        End While
        CtlListViewMy1.SetData(oData, False)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        'CODEGEN: 该方法调用是 ASP.NET Web 窗体设计器所必须的
        '不要使用代码编辑器修改它。
        '
        InitializeComponent()


    End Sub
    ''' <summary>
    ''' Returns the stored permission value at the given index of the holder that is passed in.
    ''' </summary>
    Public Function GetPrevilige(ByRef oPrv As Fennoza.AWSysPrevlige.SysPrevilige, _
                                    ByVal lPrvIdx As Long) As Long

        GetPrevilige = oPrv.PrvValue(lPrvIdx)

    End Function

    ''' <summary>
    ''' Turns a bit position into its mask, so bit 3 gives 2^3 = 8. Math.Pow returns a Double, which
    ''' is narrowed to Long. For a negative position the result stays at the default 0.
    ''' </summary>
    Public Function GetPreviligeValue(ByVal lBit As Long) As Long
        If lBit > -1 Then
            GetPreviligeValue = Math.Pow(2, lBit)
        End If
    End Function

    ''' <summary>
    ''' Looks up the value and bit indices of one form in SysFormList. It returns that form's
    ''' permission converted to display text through the PREV_VIEW_CONTROL constant set.
    ''' </summary>
    Private Function FormPrvShow(ByVal lFormIdx As Long) As String
        Dim sSQL As String
        Dim Rs As ADODB.Recordset
        Dim lPvValIndex As Long
        Dim lPvBitIndex As Long

        ' An index below 1 is reported in a caption message and returns Nothing, because the
        ' result has not yet been assigned.
        If lFormIdx < 1 Then
            ClientScript.RegisterStartupScript(Me.GetType(), "FormPrvShowIdx", "alert(" & _
                System.Web.HttpUtility.JavaScriptStringEncode(G_objService.DB_GetFieldCaption(50262906) & lFormIdx, True) & ");", True)
            Exit Function
        End If

        FormPrvShow = ""

        ' Select PvValIndex,PvBitIndex
        sSQL = "Select PvValIndex,PvBitIndex from SysFormList Where FormListIndex=" & lFormIdx
        Rs = G_objService.DB_ExecSelectSQL(sSQL, False)
        If Rs.EOF = False Then
            lPvValIndex = G_objService.SB_MyVal(Rs.Fields("PvValIndex").Value)
            lPvBitIndex = G_objService.SB_MyVal(Rs.Fields("PvBitIndex").Value)
            FormPrvShow = G_objService.DB_ConstConvert(False, PrvViewConstants.PREV_VIEW_CONTROL, _
                            oPrv.FormGetPrevilige(lPvValIndex, Val(lPvBitIndex)))

        Else
            ' An unknown form index is reported in a message, and the empty string set above is
            ' returned.
            ClientScript.RegisterStartupScript(Me.GetType(), "FormPrvShowList", "alert(" & _
                System.Web.HttpUtility.JavaScriptStringEncode(G_objService.DB_GetFieldCaption(50262907) & lFormIdx, True) & ");", True)
        End If

    End Function

End Class
