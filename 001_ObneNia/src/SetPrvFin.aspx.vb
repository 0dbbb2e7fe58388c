Option Strict Off
Option Explicit On
Imports CalvoBex.SysConst

Partial Public Class SetPrvFin
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object

    Private lPrvFromIdx As Integer = -1 '功能权限FromIndex
    Private lPrvValue As PrvFormOperatorConstants = PrvFormOperatorConstants.PREV_CTL_CANADDNEW '功能权限FormValuex
    Public strAttSQL As String = ""
    ''' <summary>
    ''' Work table that InitSysShpForm is given. It must already have columns named "1" through "7"
    ''' before any rows are filled.
    ''' </summary>
    Public oData As New DataTable
    Public oRow As DataRow
    Public lPrvID As Integer

    ''' <summary>
    ''' Permission holder whose bits are read for each row. The rows show whatever state this object
    ''' holds when they are built.
    ''' </summary>
    Dim oPrv As New Fennoza.AWSysPrevlige.SysPrevilige

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oRs As ADODB.Recordset
        lPrvID = m_lKeyID
        oPrv.SetService(G_objService)
        oPrv.LoadFromDB(lPrvID)
        For i As Integer = 1 To 7
            oData.Columns.Add(CStr(i))
        Next
        oRs = G_objService.DB_ExecSelectSQL("Select MonthTabID,TabCaption From SysMonthTab Where ValidFlag=1 Order By MonthTabType,OrderIndex", False)
        While Not oRs.EOF
            oRow = oData.NewRow
            oData.Rows.Add(oRow)
            oRow("1") = G_objService.SB_MyTrim(oRs.Fields("MonthTabID").Value)
            oRow("2") = 0
            oRow("3") = G_objService.SB_MyTrim(oRs.Fields("TabCaption").Value)
            InitSysShpForm(G_objService.SB_MyVal(oRs.Fields("MonthTabID").Value), oData)
            oRs.MoveNext()
        End While
        CtlListViewMy1.CaptionString = "编号[0/0],Type[0/0],报表[2800/0],权限[600/2],Prv[0/0],Val[600/2],Bit[600/2]"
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
    ''' Adds one row for each valid screen on the given month tab. It reads only detail rows of type
    ''' 1 whose value and bit indices are both non-negative, ordered by tab type and then tab order.
    ''' Column 4 holds the caption for the bit, column 5 the raw bit value, and columns 6 and 7 the
    ''' two indices that locate the bit.
    ''' </summary>
    Private Sub InitSysShpForm(ByVal lMonthTabID As Integer, ByVal oData As DataTable)
        Dim oRs As ADODB.Recordset
        Dim sSQL As String
        sSQL = "Select SysMonthTab.MonthTabID,MonthTabType,TabCaption,SysShpForm.ShapeFormIndex,ShpFormType,Description,PvValIndex,PvBitIndex  from SysMonthTab,SysMonthTabDtl,SysShpForm where SysMonthTab.MonthTabID=SysMonthTabDtl.MonthTabID And SysMonthTabDtl.MonthGrpIdx=SysShpForm.ShapeFormIndex and MonthTabDtlType=1 And SysMonthTab.ValidFlag=1 And SysShpForm.ValidFlag=1 And PvValIndex>=0 And PvBitIndex>=0 And SysMonthTab.MonthTabID=" & lMonthTabID.ToString & " Order By MonthTabType,SysMonthTab.OrderIndex"


        oRs = G_objService.DB_ExecSelectSQL(sSQL, False)

        While Not oRs.EOF

            ' The row is attached to the table first and filled afterwards. The shared oRow field
            ' is overwritten on every pass.
            oRow = oData.NewRow
            oData.Rows.Add(oRow)
            oRow("1") = G_objService.SB_MyTrim(oRs.Fields("ShapeFormIndex").Value)
            oRow("2") = 1
            ' Two leading spaces indent the screen description under its tab.
            oRow("3") = "  " & G_objService.SB_MyTrim(oRs.Fields("Description").Value)
            oRow("4") = G_ConvertPrvBOOL(oPrv.BitGetPrevilige(CInt(G_objService.SB_MyTrim(oRs.Fields("PvValIndex").Value)), CInt(G_objService.SB_MyTrim(oRs.Fields("PvBitIndex").Value))))
            oRow("5") = oPrv.BitGetPrevilige(CInt(G_objService.SB_MyTrim(oRs.Fields("PvValIndex").Value)), CInt(G_objService.SB_MyTrim(oRs.Fields("PvBitIndex").Value)))
            oRow("6") = G_objService.SB_MyTrim(oRs.Fields("PvValIndex").Value)
            oRow("7") = G_objService.SB_MyTrim(oRs.Fields("PvBitIndex").Value)

            oRs.MoveNext()
        End While

    End Sub

    ''' <summary>
    ''' Maps a bit value to one of two captions by fixed caption id. Zero picks the first caption,
    ''' and any nonzero value picks the second.
    ''' </summary>
    Public Function G_ConvertPrvBOOL(ByVal lPrv As Long) As String
        If lPrv = 0 Then
            G_ConvertPrvBOOL = G_objService.DB_GetFieldCaption(50261408)
        Else
            G_ConvertPrvBOOL = G_objService.DB_GetFieldCaption(50261409)
        End If
    End Function

End Class
