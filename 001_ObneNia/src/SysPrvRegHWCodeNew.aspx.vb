' Registers a hardware code, or an IP address, for an employee. The GetHWType request value
' chooses the mode. The employee number comes from a service parameter, or from the HWUserNo
' request value when that parameter is empty. The save handler checks for an existing person and
' code pair before storing a new SysPrvHardWare record. strMsg and bRet carry the outcome to the
' page.
Imports System.Web.UI.WebControls
Imports CalvoBex
Imports Fennoza.AWSysPrevlige

Partial Public Class SysPrvRegHWCodeNew
    Inherits WelraVio.SysPageBase
    Public lGetHWType As Int32
    Public strMsg As String
    ''' <summary>
    ''' Page_Load clears this on every request, and Load runs before the click event, so it is True
    ''' only after a successful save in the same request.
    ''' </summary>
    Public bRet As Boolean = False

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器所必需的方法调用
        '不要使用代码编辑器修改它。
        m_bCheckLogin = False
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码

        lGetHWType = CInt(G_objService.SB_MyVal(Request.Item("GetHWType")))


        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        mtEmployeeNo.Value = G_objService.LG_GetParaStr(101)
        If mtEmployeeNo.Value.Length = 0 Then
            mtEmployeeNo.Value = Request.Item("HWUserNo")
        End If
        ' Type 2 turns the code box into an editable IP address field.
        If lGetHWType = 2 Then
            txtHWCode.Caption = "IP地址"
            txtHWCode.Locked = False
        End If
        bRet = False

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim oPrvHW As New SysPrvHardWare
        Dim HWCode As String = txtHWCode.Value
        Dim strPerson As String = mtEmployeeNo.Value
        If HWCode.Length > 0 Then
            ' Single quotes are doubled so the values stay inside the SQL string literals. If a
            ' row already exists, a message is shown and the handler returns without saving.
            Dim prs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select HardWareID From SysPrvHardWare Where HWPersonNo = '" & Replace(strPerson, "'", "''") & "' And HardWareCode = '" & Replace(HWCode, "'", "''") & "'", False)
            If prs.EOF = False Then
                prs.Close()
                strMsg = G_objService.DB_GetFieldCaption(50262202)
                Return
            End If
            prs.Close()
            oPrvHW.SetService(G_objService)
            oPrvHW.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
            oPrvHW.HWPersonNo = mtEmployeeNo.Value
            oPrvHW.HardWareCode = HWCode
            oPrvHW.MakingPersonNo = mtEmployeeNo.Value
            oPrvHW.MakingDate = Now
            oPrvHW.HardWareNote = txtHardWareNote.Value
            ' The request type is mapped to the stored type: 0 becomes 1, 1 becomes 0, and 2 stays
            ' 2. Any other value leaves HardWareType at the object's default.
            If lGetHWType = 0 Then
                oPrvHW.HardWareType = 1
            ElseIf lGetHWType = 1 Then
                oPrvHW.HardWareType = 0
            ElseIf lGetHWType = 2 Then
                oPrvHW.HardWareType = 2
            End If
            ' If SaveToDB fails, strMsg keeps its earlier value and bRet stays False.
            If oPrvHW.SaveToDB Then
                strMsg = G_objService.DB_GetFieldCaption(50262203)
                bRet = True
            End If
        Else
            strMsg = G_objService.DB_GetFieldCaption(50262204)
        End If
    End Sub

End Class
