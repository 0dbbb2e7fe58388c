Option Strict On
Option Explicit On

Imports Fennoza.AWSysPrevlige
Imports CalvoBex
Imports CalvoBex.DbConst
''' <summary>
''' Edits one run-schedule record of a scheduled job through the SysTaskDetail object held in
''' oSysTaskDetail. On a first request a positive m_lKeyID loads that record and ShowFrObj copies it
''' into the controls; otherwise an empty form is shown for a new record. Saving goes through
''' DoSave: an existing record is reloaded, overlaid with the edited fields by SaveToObj, given
''' either a daily time or an interval depending on ctDailyType, and written with SaveToDB. A new
''' record takes its parent TaskID from the MyID request value.
''' </summary>
Public Class SysTaskDetailRec
    Inherits WelraVio.SysPageBase
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Shared by every handler in one request; Page_Load gives it the service before any load or
    ''' save.
    ''' </summary>
    Public oSysTaskDetail As New SysTaskDetail
    Private lTaskID As Integer
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        oSysTaskDetail.SetService(G_objService)
        lTaskID = CInt(G_objService.SB_MyVal(Request.Item("MyID")))
        If Not IsPostBack Then
            ' A positive m_lKeyID means an existing record is being edited; zero or less shows an
            ' empty form for a new one.
            If (m_lKeyID > 0) Then
                If oSysTaskDetail.LoadFromDB(m_lKeyID) Then
                    ShowFrObj()
                Else
                    ' On failure the form stays empty, and the object's error text is both kept
                    ' for the page and written straight into the response.
                    m_strErrorMsg = "Load Data Error!" & oSysTaskDetail.ErrorMessage
                    Response.Write(oSysTaskDetail.ErrorMessage)
                End If
            Else
                oSysTaskDetail.SetService(G_objService)
                ShowFrObj()
            End If
        Else

        End If

        ' Set on every request, postbacks included, so the client-side handler stays attached to
        ' the daily type control.
        ctDailyType.AttEvents = "onchange|OnPPCCChange()"
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        PrvCheck()
    End Sub


    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    ''' <summary>
    ''' Reloading before SaveToObj keeps properties the form does not carry, such as the stored
    ''' values of the schedule mode not chosen, at their database values. A DailyType of 0 stores a
    ''' time of day, 1 stores a unit and interval, and any other value stores neither.
    ''' </summary>
    Private Function DoSave() As Boolean
        If (m_lKeyID > 0) Then
            If oSysTaskDetail.LoadFromDB(m_lKeyID) Then
                SaveToObj()
                If ctDailyType.Value = 0 Then
                    Try
                        ' Normalises the typed time to 24-hour text, so 9:05 becomes 09:05:00.
                        ' Text that cannot be read as a time ends the save before SaveToDB, with a
                        ' captioned error message.
                        oSysTaskDetail.DailyTime = Format(System.Convert.ToDateTime(txtTime.Value), "HH:mm:ss")
                    Catch ex As Exception
                        m_strErrorMsg = G_objService.DB_GetFieldCaption(50261902)
                        Exit Function
                    End Try
                ElseIf ctDailyType.Value = 1 Then
                    oSysTaskDetail.TimeUnitType = ctTimeUntilType.Value
                    oSysTaskDetail.Interval = CInt(nmInterval.Value)
                End If
                If oSysTaskDetail.SaveToDB() Then
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.objStatus_Loaded
                    PageAfterSaveInit(CStr(oSysTaskDetail.TaskDetailID), "")
                Else
                    m_strErrorMsg = "objStatus=" & System.Convert.ToString(oSysTaskDetail.ObjStatus) & "Save Data Error!" & oSysTaskDetail.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSysTaskDetail.ErrorMessage & "Key=" & CStr(m_lKeyID)
            End If
        Else
            lTaskID = CInt(G_objService.SB_MyVal(Request.Item("MyID")))
            oSysTaskDetail.TaskID = CInt(lTaskID)
            SaveToObj()
            If ctDailyType.Value = 0 Then
                Try
                    oSysTaskDetail.DailyTime = Format(System.Convert.ToDateTime(txtTime.Value), "HH:mm:ss")
                Catch ex As Exception
                    m_strErrorMsg = G_objService.DB_GetFieldCaption(50261902)
                    Exit Function
                End Try
            ElseIf ctDailyType.Value = 1 Then
                oSysTaskDetail.TimeUnitType = ctTimeUntilType.Value
                oSysTaskDetail.Interval = CInt(nmInterval.Value)
            End If
            If oSysTaskDetail.SaveToDB() Then
                ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.objStatus_Loaded
                ViewState("VS_IDKey") = oSysTaskDetail.TaskDetailID
                ' A new record also keeps its generated ID in view state and passes the parent
                ' task to PageAfterSaveInit as MyID.
                PageAfterSaveInit(CStr(oSysTaskDetail.TaskDetailID), "MyID=" & CStr(oSysTaskDetail.TaskID), 1)
            Else
                m_strErrorMsg = "Save Data Error!" & oSysTaskDetail.ErrorMessage
            End If

        End If
    End Function

    Private Sub ShowFrObj()
        ctPeroidType.Value = oSysTaskDetail.PeroidType
        ctDailyType.Value = oSysTaskDetail.DailyType
        ctTimeUntilType.Value = oSysTaskDetail.TimeUnitType
        nmInterval.Value = oSysTaskDetail.Interval
        txtPlugInName.Value = oSysTaskDetail.PlugInName
        dtLastRunDate.Value = oSysTaskDetail.LastRunDate
        dtNextRunDate.Value = oSysTaskDetail.NextRunDate
        ctResultFlag.Value = oSysTaskDetail.ResultFlag
        ctValidFlag.Value = oSysTaskDetail.ValidFlag
        txtErrorNote.Value = oSysTaskDetail.ErrorNote
        txtTime.Value = oSysTaskDetail.DailyTime
    End Sub
    ''' <summary>
    ''' Copies only the fields common to both schedule modes; DailyTime, TimeUnitType and Interval
    ''' are left to DoSave, which picks them by daily type.
    ''' </summary>
    Private Sub SaveToObj()
        oSysTaskDetail.PeroidType = ctPeroidType.Value
        oSysTaskDetail.DailyType = ctDailyType.Value
        oSysTaskDetail.LastRunDate = dtLastRunDate.Value
        oSysTaskDetail.NextRunDate = dtNextRunDate.Value
        oSysTaskDetail.ResultFlag = ctResultFlag.Value
        oSysTaskDetail.ValidFlag = ctValidFlag.Value
        oSysTaskDetail.PlugInName = txtPlugInName.Value
        oSysTaskDetail.ErrorNote = txtErrorNote.Value
    End Sub

    Private Sub PrvCheck()
        PageChkPrvObject(7500002, oSysTaskDetail)
        PageChkPrvForm(7500002)
    End Sub
End Class
