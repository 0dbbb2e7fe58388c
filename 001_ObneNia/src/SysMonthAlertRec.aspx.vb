' Edit page for one SysMonthSend record: recipients, message channel flags and names, sending
' frequency, note, maker and print file id. On first load it either loads the record for m_lKeyID
' or starts a new one stamped with the current time and a maker. ShowFrObj then copies the
' record's fields into controls. On save, SaveToObj copies the same fields back and SaveToDB
' stores them, so the two copy methods must list matching fields. Captions, the frequency change
' hook and the permission checks are applied on every request, postbacks included.
Imports CalvoBex
Imports AWSvcMain
Public Class SysMonthAlertRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' A new instance is created on each request, so it holds nothing across postbacks until
    ''' LoadFromDB or SaveToObj fills it.
    ''' </summary>
    Public oSysMonthSend As SysMonthSend = New SysMonthSend()

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Page_Load runs before the save click handler, so this call also gives the object its
        ' service for the load and save done there.
        oSysMonthSend.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then  '有KeyID是修改状态，否则是新增状态
                If oSysMonthSend.LoadFromDB(m_lKeyID) Then
                    ShowFrObj()  '把数据显示到页面上
                Else
                    m_strErrorMsg = "Load Data Error!" & oSysMonthSend.ErrorMessage
                    Response.Write(oSysMonthSend.ErrorMessage)
                End If
            Else
                ' A new record's maker defaults are only initial values, because SaveToObj reads
                ' them back from the date and person controls.
                oSysMonthSend.MakingDate = Now
                oSysMonthSend.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()
            End If
        Else
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        ' Hooks the frequency type control's change event to the client function
        ' OnFrequencyChange, using the "event|handler" form.
        Me.ctFrequencyType.AttEvents = "onchange|OnFrequencyChange()"
        PrvCheck()
    End Sub


    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        '保存按钮单击事件
        If m_lKeyID > 0 Then
            '修改状态
            If oSysMonthSend.LoadFromDB(m_lKeyID) Then
                SaveToObj() '把数据从页面保存到对象中
                If oSysMonthSend.SaveToDB() Then  '保存单证数据到数据库
                    ' Keeps the saved status in view state so that it survives later postbacks.
                    ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.E_Saved
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oSysMonthSend.ObjStatus) & "Save Data Error!" & oSysMonthSend.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSysMonthSend.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            '新增状态
            oSysMonthSend.MonthGrpIdx = G_objService.SB_MyVal(Request("MonthGrpIdx"))
            SaveToObj() '把数据从页面保存到对象中
            If oSysMonthSend.SaveToDB() Then
                PageAfterSaveInit(CStr(oSysMonthSend.MonthSendID), "", 0)     '保存成功，弹出相应页面，并把iKeyID置0
            Else
                m_strErrorMsg = "Save Data Error!" & oSysMonthSend.ErrorMessage
            End If
        End If
    End Sub

    ''' <summary>
    ''' The field list mirrors SaveToObj, so a field added here needs a matching assignment there or
    ''' edits to it are lost.
    ''' </summary>
    Private Sub ShowFrObj()
        mtToPersonNo.Value = oSysMonthSend.ToPersonNo
        txtPrvAttSQL.Value = oSysMonthSend.PrvAttSQL
        ctInnerMSGFlag.Value = oSysMonthSend.InnerMSGFlag
        ctCargoMSNFlag.Value = oSysMonthSend.CargoMSNFlag
        txtCargoMSNName.Value = oSysMonthSend.CargoMSNName
        ctEmailFlag.Value = oSysMonthSend.EmailFlag
        txtEmailName.Value = oSysMonthSend.EmailName
        ctSMSFlag.Value = oSysMonthSend.SMSFlag
        txtSMSName.Value = oSysMonthSend.SMSName
        ctFrequencyType.Value = oSysMonthSend.FrequencyType
        ctFrequencyDay.Value = oSysMonthSend.FrequencyDay
        txtSendNote.Value = oSysMonthSend.SendNote
        dtMakingDate.Value = oSysMonthSend.MakingDate
        mtMakingPersonNo.Value = oSysMonthSend.MakingPersonNo
        ctValidFlag.Value = oSysMonthSend.ValidFlag
        nmSysPrtFileID.Value = oSysMonthSend.SysPrtFileID
    End Sub


    Private Sub SaveToObj()
        oSysMonthSend.ToPersonNo = mtToPersonNo.Value
        oSysMonthSend.PrvAttSQL = txtPrvAttSQL.Value
        oSysMonthSend.InnerMSGFlag = ctInnerMSGFlag.Value
        oSysMonthSend.CargoMSNFlag = ctCargoMSNFlag.Value
        oSysMonthSend.CargoMSNName = txtCargoMSNName.Value
        oSysMonthSend.EmailFlag = ctEmailFlag.Value
        oSysMonthSend.EmailName = txtEmailName.Value
        oSysMonthSend.SMSFlag = ctSMSFlag.Value
        oSysMonthSend.SMSName = txtSMSName.Value
        oSysMonthSend.FrequencyType = ctFrequencyType.Value
        oSysMonthSend.FrequencyDay = ctFrequencyDay.Value
        oSysMonthSend.SendNote = txtSendNote.Value
        oSysMonthSend.MakingDate = dtMakingDate.Value
        oSysMonthSend.MakingPersonNo = mtMakingPersonNo.Value
        oSysMonthSend.ValidFlag = ctValidFlag.Value
        oSysMonthSend.SysPrtFileID = nmSysPrtFileID.Value
    End Sub

    Private Sub PrvCheck()
        ' Checks the record object first and then the form, after the controls have been filled.
        PageChkPrvObject(0, oSysMonthSend)
        PageChkPrvForm(0)
    End Sub
End Class
