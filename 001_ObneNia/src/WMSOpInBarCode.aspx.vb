' Shows the barcode of one inbound item detail. Each business object first gets the shared
' service. On the first request, a positive m_lKeyID loads that detail and puts its DtlBarCode in
' txtDtlBarCode; postbacks reload nothing. Every request also copies the query control's SQL into
' strAttSQL and runs the page permission checks.
Imports CalvoBex
Imports Fennoza.AWWMSMain
Public Class WMSOpInBarCode
    Inherits WelraVio.SysPageBase

    Public lInItemID As Integer = -1
    Public oWMSInItemDtl As New WMSInItemDtl
    Public oWMSPallet As New WMSPallet
    Public oWMSPalletDtl As New WMSPalletDtl
    Public oWMSInItem As New WMSInItem

    Public strAttSQL As String

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 ASP.NET Web 窗体设计器所必需的。
        '不要使用代码编辑器修改它。
        InitializeComponent()
        m_bCheckLogin = False
    End Sub


    Protected WithEvents txtDtlBarCode As WelraVio.CustomControls.CtlText

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here

        'Put user code to initialize the page here
        oWMSInItemDtl.SetService(G_objService)
        oWMSPallet.SetService(G_objService)
        oWMSPalletDtl.SetService(G_objService)
        oWMSInItem.SetService(G_objService)

        lInItemID = CInt(G_objService.SB_MyVal(Request("InItemID")))
        If Not IsPostBack Then
            ' A key of zero or below means no stored record, so the text box gets the barcode of a
            ' fresh object.
            If m_lKeyID > 0 Then
                If oWMSInItemDtl.LoadFromDB(m_lKeyID) = True Then
                    ShowFrObj()
                Else
                    ' On a failed load the message is kept in m_strErrorMsg and also written
                    ' straight into the response. ShowFrObj is skipped, so the text box stays
                    ' blank.
                    m_strErrorMsg = "Load Data Error!" & oWMSInItemDtl.ErrorMessage()
                    Response.Write(oWMSInItemDtl.ErrorMessage())
                End If
            Else
                ShowFrObj()
            End If
        Else
        End If
        ' This runs on postbacks too, so strAttSQL always reflects the query control's current
        ' state.
        strAttSQL = Ctlquery1.GetQrySQL()
        PrvCheck()
    End Sub
    Private Sub ShowFrObj()
        txtDtlBarCode.Value = oWMSInItemDtl.DtlBarCode

    End Sub
    ''' <summary>
    ''' Reverse of ShowFrObj: copies the text box value, as a string, back into the detail object.
    ''' </summary>
    Private Sub SaveToObj()

        oWMSInItemDtl.DtlBarCode = CStr(txtDtlBarCode.Value)

    End Sub
    Private Sub PrvCheck()
        PageChkPrvObject(0, oWMSInItemDtl)
        PageChkPrvForm(0)
    End Sub

End Class
