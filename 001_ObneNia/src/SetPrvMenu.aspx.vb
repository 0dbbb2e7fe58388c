Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst

Partial Public Class SetPrvMenu
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object

    Public strAttSQL As String = ""
    ''' <summary>
    ''' Class-level table. InitMenuTree fills the table passed to it as a parameter, which hides
    ''' this field and needs columns "1" through "7".
    ''' </summary>
    Public oData As New DataTable
    Public oRow As DataRow
    Public lPrvID As Integer

    Dim oPrv As New Fennoza.AWSysPrevlige.SysPrevilige

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oRs As ADODB.Recordset
        lPrvID = m_lKeyID
        oPrv.SetService(G_objService)
        oPrv.LoadFromDB(lPrvID)
        For i As Integer = 1 To 7
            oData.Columns.Add(CStr(i))
        Next
        oRs = G_objService.DB_ExecSelectSQL("Select Distinct ItemMstType From SysMenuTree Where ValidFlag=1 Order By ItemMstType", False)
        While Not oRs.EOF
            InitMenuTree(G_objService.SB_MyVal(oRs.Fields("ItemMstType").Value), oData)
            oRs.MoveNext()
        End While
        CtlListViewMy1.CaptionString = "编号[0/0],Type[0/0],菜单[2800/0],权限[600/2],Prv[0/0],Val[600/2],Bit[600/2]"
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
        ' Clears the inherited m_bCheckLogin flag during Init, so it is already false before later
        ' page events run.
        m_bCheckLogin = False

    End Sub

    ''' <summary>
    ''' Same mapping as the screen page: a zero bit gives the first fixed caption, and any other
    ''' value gives the second.
    ''' </summary>
    Public Function G_ConvertPrvBOOL(ByVal lPrv As Long) As String
        If lPrv = 0 Then
            G_ConvertPrvBOOL = G_objService.DB_GetFieldCaption(50261408)
        Else
            G_ConvertPrvBOOL = G_objService.DB_GetFieldCaption(50261409)
        End If
    End Function
    ''' <summary>
    ''' Lists the menu entries of one master type as an indented text tree, ordered by TreeItemNo,
    ''' then SubLevel, then OrderIndex. Only entries whose SubLevel is not 1 become rows, so
    ''' top-level items never appear. Each row carries its caption, the raw bit value and the two
    ''' indices of its permission bit.
    ''' </summary>
    Private Sub InitMenuTree(ByVal lItemMstType As Integer, ByVal oData As DataTable)
        Dim strSQL As String
        Dim oRs As ADODB.Recordset
        Dim lSubLevel As Integer
        Dim VarLastKey As Integer
        Dim VarNowKey As String

        strSQL = "Select TreeItemNo,ItemName,SubLevel,ItemMstType,PvValIndex,PvBitIndex" & _
                 " From SysMenuTree Where ItemMstType=" & lItemMstType.ToString & " And PvValIndex>=0 And PvBitIndex>=0 And ValidFlag=1 Order By TreeItemNo,SubLevel,OrderIndex"

        oRs = G_objService.DB_ExecSelectSQL(strSQL, False)

        VarLastKey = -100
        VarNowKey = ""
        '***************************** Add Data *****************************
        While Not (oRs.EOF)

            VarNowKey = ""
            If (G_objService.SB_MyVal(oRs.Fields("SubLevel").Value) <> 1) Then

                ' Adds three full-width spaces for each level below the first. For SubLevel 3 that
                ' is two groups, giving "|", six full-width spaces, then "+----" before the item
                ' name.
                For lSubLevel = 1 To G_objService.SB_MyVal(oRs.Fields("SubLevel").Value) - 1
                    VarNowKey = VarNowKey & "　　　"
                Next
                VarNowKey = "|" & VarNowKey & "+----"
                oRow = oData.NewRow()
                oRow("1") = G_objService.SB_MyTrim(oRs.Fields("TreeItemNo").Value)
                ' Column 2 is the string "5" here, while the screen page stores 1.
                oRow("2") = "5"
                oRow("3") = VarNowKey & G_objService.SB_MyTrim(oRs.Fields("ItemName").Value)
                If G_objService.SB_MyTrim(oRs.Fields("PvValIndex").Value) = "" Or G_objService.SB_MyTrim(oRs.Fields("PvValIndex").Value) = "" Then
                Else
                    oRow("4") = G_ConvertPrvBOOL(oPrv.BitGetPrevilige(CInt(G_objService.SB_MyTrim(oRs.Fields("PvValIndex").Value)), CInt(G_objService.SB_MyTrim(oRs.Fields("PvBitIndex").Value))))
                    oRow("5") = oPrv.BitGetPrevilige(CInt(G_objService.SB_MyTrim(oRs.Fields("PvValIndex").Value)), CInt(G_objService.SB_MyTrim(oRs.Fields("PvBitIndex").Value)))
                    oRow("6") = G_objService.SB_MyTrim(oRs.Fields("PvValIndex").Value)
                    oRow("7") = G_objService.SB_MyTrim(oRs.Fields("PvBitIndex").Value)
                End If


                ' The row is added only after all its columns are set.
                oData.Rows.Add(oRow)
            End If


            ' MoveNext sits outside the level check, so skipped top-level entries still advance
            ' the recordset and the loop ends.
            oRs.MoveNext()
        End While

    End Sub


End Class
