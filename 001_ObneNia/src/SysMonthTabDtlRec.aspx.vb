Imports Fennoza.AWSysPrevlige
Imports CalvoBex.SysFileStr
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports CalvoBex
Imports CalvoBex.SysConst
Imports CalvoBex.SysCommFun
Public Class SysMonthTabDtlRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' A fresh record object per request, filled either from the database or from the posted
    ''' controls.
    ''' </summary>
    Public oSysMonthTabDtl As New SysMonthTabDtl
    Public lMonthTabID As Integer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oSysMonthTabDtl.SetService(G_objService)

        ' Read on every request, postbacks included, because the new-record branch of the save
        ' handler stamps it onto the record.
        lMonthTabID = G_objService.SB_MyVal(Request("MyID"))

        If Not IsPostBack Then
            ' m_lKeyID comes from the page base; a positive key shows the stored record, otherwise
            ' the controls show the new object's default values.
            If m_lKeyID > 0 Then
                ' On load failure the error is kept in m_strErrorMsg and also written straight
                ' into the response, and the controls stay unfilled.
                If oSysMonthTabDtl.LoadFromDB(m_lKeyID) = True Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oSysMonthTabDtl.ErrorMessage : Response.Write(oSysMonthTabDtl.ErrorMessage)
            Else
                ShowFrObj()
            End If
        Else

        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes.Item("title") = G_objService.DB_GetFieldCaption(7004009)
        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        If m_lKeyID > 0 Then
            ' The stored record is reloaded before the posted values are copied in, so any field
            ' this form does not edit keeps its saved value.
            If oSysMonthTabDtl.LoadFromDB(m_lKeyID) Then
                SaveToObj()
                If oSysMonthTabDtl.SaveToDB() Then
                    Me.ViewState.Item("VS_ObjStatus") = SysObjStatusConstants.pbkObjStatusUpdate
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oSysMonthTabDtl.ObjStatus) & "Save Data Error!" & oSysMonthTabDtl.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSysMonthTabDtl.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' A new detail row gets its parent table ID from the MyID query value.
            oSysMonthTabDtl.MonthTabID = lMonthTabID
            SaveToObj()
            If oSysMonthTabDtl.SaveToDB() Then
                PageAfterSaveInit(oSysMonthTabDtl.MonthTabDtlID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oSysMonthTabDtl.ErrorMessage
            End If
        End If
    End Sub
    Private Sub ShowFrObj()
        nmMonthTabDtlType.Value = oSysMonthTabDtl.MonthTabDtlType
        nmMonthGrpIdx.Value = oSysMonthTabDtl.MonthGrpIdx
    End Sub
    ''' <summary>
    ''' Mirror of ShowFrObj; a field added to the form must be handled in both.
    ''' </summary>
    Private Sub SaveToObj()
        oSysMonthTabDtl.MonthTabDtlType = nmMonthTabDtlType.Value
        oSysMonthTabDtl.MonthGrpIdx = nmMonthGrpIdx.Value
    End Sub
    Private Sub PrvCheck()
        PageChkPrvObject(0, oSysMonthTabDtl)
        PageChkPrvForm(0)
    End Sub
End Class
