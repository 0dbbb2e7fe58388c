' Edit page for one SystemSet record: a positive key loads and shows an existing record, while any
' other key starts a new one. ShowFrObj copies the object's fields into the controls and SaveToObj
' copies them back, and BtnSave_ServerClick reloads, fills and saves the object, reporting
' failures through m_strErrorMsg. For existing records the index, edit flag and description
' controls are locked so only the value can be edited.
Imports System.Web.UI.WebControls
Imports RenveTor
Imports CalvoBex
Imports CalvoBex.SysPGMTraffic
Imports AWSvcMain
Imports Fennoza.AWSysPrevlige

Imports WelraVio
Imports System

Public Class SystemSetRec
    Inherits SysPageBase

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents nmSetIndex As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents ctEditFlag As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents txtSetDescription As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtSetValue As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnNew As Global.System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' Created per request; Page_Load gives it the service before any load or save call.
    ''' </summary>
    Public oSystemSet As New SystemSet

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        oSystemSet.SetService(G_objService)

        ' Controls are filled only on the first request; on postback they are left as posted for
        ' SaveToObj to read.
        If Not Page.IsPostBack Then
            If m_lKeyID > 0 Then
                If oSystemSet.LoadFromDB(CInt(m_lKeyID)) = True Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oSystemSet.ErrorMessage
                    Response.Write(oSystemSet.ErrorMessage)
                End If
            Else
                ' A new record shows the object's initial values.
                ShowFrObj()
            End If
        Else
        End If
        '检查是否允许显示和修改
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008) '"保存"
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009) '"保存数据"

        ' Runs on every request, so the locks hold on postbacks too.
        If m_lKeyID > 0 Then
            nmSetIndex.Locked = True
            ctEditFlag.Locked = True
            txtSetDescription.Locked = True
        End If

        PrvCheck()

    End Sub


    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick '保存
        If m_lKeyID > 0 Then
            ' The record is reloaded before the posted values are copied onto it, since the object
            ' is recreated on every request.
            If oSystemSet.LoadFromDB(CInt(m_lKeyID)) = True Then
                Call SaveToObj()
                If oSystemSet.SaveToDB() = True Then '保存数据成功
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNormal '对象状态常态
                Else
                    m_strErrorMsg = "objStatus=" & System.Convert.ToString(oSystemSet.ObjStatus) & "Save Data Error!" & oSystemSet.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSystemSet.ErrorMessage & "Key=" & CStr(m_lKeyID)
            End If
        Else
            Call SaveToObj()
            If oSystemSet.SaveToDB() = True Then
                ' After inserting, the new record's SetIndex is passed to PageAfterSaveInit.
                PageAfterSaveInit(CStr(oSystemSet.SetIndex), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oSystemSet.ErrorMessage
            End If
        End If
    End Sub

    Private Sub ShowFrObj()
        nmSetIndex.Value = oSystemSet.SetIndex
        txtSetDescription.Value = oSystemSet.SetDescription
        txtSetValue.Value = oSystemSet.SetValue
        ctEditFlag.Value = oSystemSet.EditFlag
    End Sub

    Private Sub SaveToObj()
        oSystemSet.SetIndex = CInt(nmSetIndex.Value)
        oSystemSet.SetDescription = txtSetDescription.Value
        oSystemSet.SetValue = txtSetValue.Value
        oSystemSet.EditFlag = ctEditFlag.Value
    End Sub

    ''' <summary>
    ''' Runs last in Page_Load, after the locks above are set.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvForm(0)
    End Sub

End Class
