Imports System.Web
Imports System.Web.UI.Page
Imports WelraVio.SysWebSvr
Imports CalvoBex.SysConst
Imports SelveLio
Imports System.Drawing.Color
Partial Class CRMTaskRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The task object is rebuilt on every request, so nothing loaded during the first display
    ''' survives to a postback, and the save handler reloads it from the database.
    ''' </summary>
    Dim oCRMTask As New SelveLio.CRMTask
    Dim strCRMProObjectNo As String    '对象类型，
    Dim strCRMTaskNo As String
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 在此处放置用户代码以初始化页面
        oCRMTask.SetService(Me.G_objService)
        ''查询
        strCRMProObjectNo = Me.G_objService.SB_MyTrim(Request("CRMProObjectNo"))
        ' An object type passed in the request is applied before any load, and only when it is
        ' non-empty; on save, the value in mtCRMProObjectNo replaces it.
        If strCRMProObjectNo.Length > 0 Then oCRMTask.CRMProObjectNo = strCRMProObjectNo
        strCRMTaskNo = Me.G_objService.SB_MyTrim(Request("MainKey"))
        If Not IsPostBack Then
            If strCRMTaskNo.Length > 0 Then
                If oCRMTask.LoadFromDB(strCRMTaskNo) Then
                    ' The current user and time are stamped as last editor only in the displayed
                    ' controls; they reach the database when the form is posted and SaveToObj
                    ' copies them back.
                    oCRMTask.LastDate = Now()
                    oCRMTask.LastpersonNo = G_objService.LG_GetParaStr(101)
                    ShowFrObj()
                Else
                    ' ShowFrObj is skipped after a failed load, so the controls keep their markup
                    ' values, and the object's error text is written straight into the response.
                    m_strErrorMsg = "Load Data Error!" & oCRMTask.ErrorMessage
                    Response.Write(oCRMTask.ErrorMessage)
                End If
            Else
                '无主键则初始化新建
                oCRMTask.Makingdate = Now()
                ' A new task takes its creator from the same service parameter as the editor stamp
                ' above, and the creation time is shown for the user to post back.
                oCRMTask.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()
            End If
        Else

        End If
        ' Caption and tooltip come from field captions and are set on every request, postbacks
        ' included, before the rights check.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim blnReturn As Boolean
        ' Page_Load has already refilled strCRMTaskNo from MainKey, so a non-empty key means
        ' editing: the stored record is reloaded first, and SaveToObj then overwrites only the
        ' form-mapped properties of that loaded object.
        If strCRMTaskNo.Length > 0 Then
            blnReturn = oCRMTask.LoadFromDB(strCRMTaskNo)
            If blnReturn Then
                SaveToObj()
                blnReturn = oCRMTask.SaveToDB()
                If blnReturn Then
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.ExistInDB
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oCRMTask.ObjStatus) & "Save Data Error!" & oCRMTask.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oCRMTask.ErrorMessage & "Key=" & strCRMTaskNo
            End If
        Else '新增
            ' Without a key the object is filled from the form alone, and PageAfterSaveInit
            ' receives whatever CRMTaskNo the object holds after SaveToDB.
            SaveToObj()
            blnReturn = oCRMTask.SaveToDB()
            If blnReturn Then
                PageAfterSaveInit(oCRMTask.CRMTaskNo, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oCRMTask.ErrorMessage
            End If
        End If
    End Sub
    ''' <summary>
    ''' ShowFrObj and SaveToObj map the same fourteen properties in opposite directions; a new field
    ''' must be added to both, or it is shown but never saved, or saved but never shown.
    ''' </summary>
    Private Sub ShowFrObj()
        txtCRMTaskNo.Value = oCRMTask.CRMTaskNo
        mtTaskFunctionaryNo.Value = oCRMTask.TaskFunctionaryNo
        txtTaskContent.Value = oCRMTask.TaskContent
        ctTaskCondition.Value = oCRMTask.TaskCondition
        dtTaskBeginDate.Value = oCRMTask.TaskBeginDate
        dtTaskoverDate.Value = oCRMTask.TaskoverDate
        mtMakingPersonNo.Value = oCRMTask.MakingPersonNo
        dtMakingdate.Value = oCRMTask.Makingdate
        mtLastpersonNo.Value = oCRMTask.LastpersonNo
        dtLastDate.Value = oCRMTask.LastDate
        txtCRMTaskNameC.Value = oCRMTask.CRMTaskNameC
        txtRemberCode.Value = oCRMTask.RemberCode
        txtCRMTaskNameE.Value = oCRMTask.CRMTaskNameE
        mtCRMProObjectNo.Value = oCRMTask.CRMProObjectNo
    End Sub


    Private Sub SaveToObj()
        oCRMTask.CRMTaskNo = txtCRMTaskNo.Value
        oCRMTask.TaskFunctionaryNo = mtTaskFunctionaryNo.Value
        oCRMTask.TaskContent = txtTaskContent.Value
        oCRMTask.TaskCondition = ctTaskCondition.Value
        oCRMTask.TaskBeginDate = dtTaskBeginDate.Value
        oCRMTask.TaskoverDate = dtTaskoverDate.Value
        oCRMTask.MakingPersonNo = mtMakingPersonNo.Value
        oCRMTask.Makingdate = dtMakingdate.Value
        oCRMTask.LastpersonNo = mtLastpersonNo.Value
        oCRMTask.LastDate = dtLastDate.Value
        oCRMTask.CRMTaskNameC = txtCRMTaskNameC.Value
        oCRMTask.RemberCode = txtRemberCode.Value
        oCRMTask.CRMTaskNameE = txtCRMTaskNameE.Value
        Me.oCRMTask.CRMProObjectNo = mtCRMProObjectNo.Value ' 添加对象类型
    End Sub
    Private Sub PrvCheck()
        PageChkPrvObject(0, oCRMTask) '基础权限
    End Sub

End Class
