Option Strict On
Option Explicit On
Imports Fennoza.AWSysPrevlige
Imports CalvoBex
Imports CalvoBex.DbConst
''' <summary>
''' Edits a scheduled job's master record through the SysTask object in oSysTask and lists the
''' people the job is assigned to. A first request either loads the record named by a positive
''' m_lKeyID or prepares a new one, and ShowFrObj copies the object into the controls. Saving runs
''' DoSave, which copies the controls back with SaveToObj and calls SaveToDB, reloading first when
''' the record already exists. The assignment list is filtered on every request to SysTaskToPerson
''' rows for the current key.
''' </summary>
Public Class SysTaskRec
    Inherits WelraVio.SysPageBase

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Public oSysTask As New SysTask
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        oSysTask.SetService(G_objService)
        If Not IsPostBack Then
            If (m_lKeyID > 0) Then
                If oSysTask.LoadFromDB(m_lKeyID) Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oSysTask.ErrorMessage
                    Response.Write(oSysTask.ErrorMessage)
                End If
            Else
                oSysTask.SetService(G_objService)
                ' A new job defaults its making date to the current server time and its type to
                ' the OrderType request value.
                oSysTask.MakingDate = Now()
                oSysTask.TaskType = CInt(G_objService.SB_MyVal(Request.Item("OrderType")))
                ShowFrObj()


            End If
        Else

        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        ' For a new job m_lKeyID is 0, so the filter text becomes " And SysTaskToPerson.TaskID=0".
        ' ShowData then sets the identical filter again.
        Ctllistview1.AttSQL = " And SysTaskToPerson.TaskID=" & m_lKeyID
        ShowData(m_lKeyID)
        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    Private Function DoSave() As Boolean
        If (m_lKeyID > 0) Then
            ' Reloading before SaveToObj keeps any property the form does not show at its stored
            ' value. A failed reload skips the save and reports the key.
            If oSysTask.LoadFromDB(m_lKeyID) Then
                SaveToObj()
                If oSysTask.SaveToDB() Then
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.objStatus_Loaded
                    PageAfterSaveInit(CStr(oSysTask.TaskID), "")
                Else
                    m_strErrorMsg = "objStatus=" & System.Convert.ToString(oSysTask.ObjStatus) & "Save Data Error!" & oSysTask.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSysTask.ErrorMessage & "Key=" & CStr(m_lKeyID)
            End If
        Else
            ' A new job is saved from the object as posted. Unlike the detail page, no extra query
            ' value is passed to PageAfterSaveInit.
            SaveToObj()
            If oSysTask.SaveToDB() Then
                ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.objStatus_Loaded
                PageAfterSaveInit(CStr(oSysTask.TaskID), "")
            Else
                m_strErrorMsg = "Save Data Error!" & oSysTask.ErrorMessage
            End If

        End If
    End Function

    Private Sub ShowFrObj()
        txtTaskName.Value = oSysTask.TaskName
        dtMakingDate.Value = oSysTask.MakingDate
        dtValidToDate.Value = oSysTask.ValidToDate
        txtTaskNote.Value = oSysTask.TaskNote
        ctTaskType.Value = oSysTask.TaskType
        txtCron.Value = oSysTask.CronKey
        ctValidFlag.Value = oSysTask.ValidFlag
        txtCronNote.Value = oSysTask.CronNote
        txtResultType.Value = oSysTask.ResultType
        dtLastRunDate.Value = oSysTask.LastRunDate
        txtPlugInName.Value = oSysTask.PlugInName

    End Sub
    ''' <summary>
    ''' Mirror of ShowFrObj: every field shown is written back, so the making and last run dates can
    ''' also be changed by the user.
    ''' </summary>
    Private Sub SaveToObj()
        oSysTask.TaskName = txtTaskName.Value
        oSysTask.MakingDate = dtMakingDate.Value
        oSysTask.ValidToDate = dtValidToDate.Value
        oSysTask.TaskNote = txtTaskNote.Value
        oSysTask.TaskType = ctTaskType.Value
        oSysTask.CronKey = txtCron.Value
        oSysTask.ValidFlag = ctValidFlag.Value
        oSysTask.CronNote = txtCronNote.Value
        oSysTask.ResultType = txtResultType.Value
        oSysTask.LastRunDate = dtLastRunDate.Value
        oSysTask.PlugInName = txtPlugInName.Value
    End Sub
    ''' <summary>
    ''' Builds the same assignment filter as Page_Load for the given task ID.
    ''' </summary>
    Private Sub ShowData(ByVal lTaskID As Integer)
        Ctllistview1.AttSQL = " And SysTaskToPerson.TaskID=" & lTaskID
    End Sub

    ''' <summary>
    ''' Runs on every load, after the form is filled, with the same code used by the detail page.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(7500002, oSysTask)
        PageChkPrvForm(7500002)
    End Sub
End Class
