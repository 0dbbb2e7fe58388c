Option Strict Off
Option Explicit On

Imports AWSysWeb.AWSysEnvi
Imports CalvoBex.AWDataDefBase
Imports DorneZo.TFMSMain
Imports LanleTec.TFMSMainBase

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


''' <summary>
''' Edits one exchange rate record by date and department: ShowFrObj copies the record's fields into
''' the date and department controls, SaveToObj copies them back, and the Save button's server click
''' hands off to DoSave.
''' </summary>
Public Class FMSHLreplication
    Inherits WelraVio.SysPageBase
    '汇率更改记录
    Public oExchRate As New LanleTec.TsExchRate

    Public Sub New()
        ' Page_Load is attached here rather than by a Handles clause, and runs on every request.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oExchRate.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oExchRate.LoadFromDB(m_lKeyID) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oExchRate.ErrorMessage
            End If
            PrvChkForm()
        End If
    End Sub


#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要删除或移动用于 Web 窗体设计器所必需的下面这行代码
        '使用 Web 窗体设计器可修改本代码。
        'CODEGEN: Web 窗体设计器要求使用此方法调用
        InitializeComponent()

    End Sub

#End Region

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    Private Sub ShowFrObj()
        ' Controls and record are mirrored field for field; a field added here also needs its line
        ' in SaveToObj.
        dtExchDate.Value = oExchRate.ExchDate
        mtDepartmentNo.Value = oExchRate.DepartmentNo
    End Sub
    Private Sub SaveToObj()
        oExchRate.ExchDate = dtExchDate.Value
        oExchRate.DepartmentNo = mtDepartmentNo.Value
    End Sub
    Private Sub PrvChkForm()

    End Sub


    Private Function DoSave() As Boolean
        oExchRate.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oExchRate.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oExchRate.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oExchRate.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oExchRate.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oExchRate.ExchRateID)
        Return True
    End Function
End Class
