Imports System.Web.UI.WebControls.WebControl
Imports CalvoBex.SysPage
Imports System.Data.SqlClient
Imports CalvoBex
Imports CalvoBex.SysConst
Imports CalvoBex.SysCommFunc
Imports AWSysPrevlige.SysPrevlige
Imports Fennoza.AWSysPrevlige
Partial Public Class SysTaskToPerson
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' A new entity is created for every request. It is filled either from the database or from
    ''' the posted controls, because nothing here keeps it between postbacks.
    ''' </summary>
    Public oSysTaskToPerson As New Fennoza.AWSysPrevlige.SysTaskToPerson

    ''' <summary>
    ''' lTaskID is the task this assignment belongs to, read from the MyID query value. DoSave
    ''' reads the same value again.
    ''' </summary>
    Private lTaskID As Integer
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)

        '在此处放置用户代码以初始化页面

    End Sub

    ''' <summary>
    ''' On the first request the form is filled from a stored record or from a fresh entity. On
    ''' a postback the controls keep their posted values, so the save handler can read them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        oSysTaskToPerson.SetService(G_objService)

        lTaskID = CInt(G_objService.SB_MyVal(Request("MyID")))

        If IsPostBack = False Then
            ' m_lKeyID is not set in this class. A positive value means an existing assignment
            ' is being edited.
            If m_lKeyID > 0 Then       '如果指定了关健值，则检索指定的纪录用于显示
                If oSysTaskToPerson.LoadFromDB(m_lKeyID) Then
                    ShowFrObj()      '显示初值化界面数据
                Else
                    ' When loading fails, the error text is stored in m_strErrorMsg and also
                    ' written straight into the response.
                    m_strErrorMsg = "Load Data Error!" & oSysTaskToPerson.ErrorMessage
                    Response.Write(oSysTaskToPerson.ErrorMessage)
                End If
            Else         '如果没有指定关健值，表示新建纪录，则创建一个新的实例以备保存纪录用
                ' With no key, the controls show the values a new entity starts with.
                oSysTaskToPerson.SetService(G_objService)
                '显示初值化界面数据
                ShowFrObj()
            End If
        Else        '回发

        End If
        ' SelPara is set on every request, outside the postback check, so the person picker is
        ' configured on postbacks too.
        mtToPersonNo.SelPara = "ContactorNo"
        ' Both the button text and its tooltip come from DB_GetFieldCaption by numeric id, and
        ' both are reassigned on each request.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008) ' 保存
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009) '保存并退出

        PrvCheck()
    End Sub

    ''' <summary>
    ''' This handler runs after Page_Load, so by then the controls hold the values the user
    ''' posted.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    '****************************************************************************************
    '   对象属性设置区
    '****************************************************************************************


    '****************************************************************************************
    '   方法定义区
    '****************************************************************************************


    '===================================================================
    '       当输入完纪录，存盘时，调用Save
    '===================================================================
    Private Function DoSave() As Boolean

        ' An existing record is reloaded before SaveToObj overwrites its four form fields. Any
        ' field not on this form keeps its stored value when SaveToDB writes it back.
        If m_lKeyID > 0 Then
            If oSysTaskToPerson.LoadFromDB(m_lKeyID) Then      '读取成功，则返回TRUE，否则扔结果提示
                SaveToObj()
                If oSysTaskToPerson.SaveToDB() Then
                    ' After a successful edit, ViewState is set to the edit status.
                    ' PageAfterSaveInit then receives the record id, no extra query text and
                    ' 0.
                    ViewState("VS_ObjStatus") = SysObjStatusConstants.STATUS_EDIT
                    PageAfterSaveInit(CStr(oSysTaskToPerson.TaskToPersonID), "", 0)
                Else
                    ' The entity's ObjStatus is included in the message, so a failure shows
                    ' which state the save ran in.
                    m_strErrorMsg = "objStatus=" & CStr(oSysTaskToPerson.ObjStatus) & "Save Data Error!" & oSysTaskToPerson.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSysTaskToPerson.ErrorMessage & "Key=" & CStr(m_lKeyID)
            End If
        Else   ' 表示新建纪录   m_lKeyID=0
            ' TaskID must be set before SaveToDB, so that the new row is linked to the task
            ' named by MyID.
            lTaskID = CInt(G_objService.SB_MyVal(Request("MyID")))
            oSysTaskToPerson.TaskID = lTaskID
            SaveToObj()              '向对象中填写输入数据
            If oSysTaskToPerson.SaveToDB() Then      '保存数据库，失败则返回失败原因   如果保存成功，则取新保存的KEY
                ' Once saved, the status becomes edit and the generated TaskToPersonID is
                ' stored in ViewState.
                ViewState("VS_ObjStatus") = SysObjStatusConstants.STATUS_EDIT      '将保存前的状态，改成编辑状态，防止重复增加
                ViewState("VS_IDKey") = oSysTaskToPerson.TaskToPersonID '自动生成的号码
                ' Unlike the edit path, the new-record path passes "MyID=" plus the task id
                ' and 1 to PageAfterSaveInit, so the task link travels on. For example, task 5
                ' gives "MyID=5".
                PageAfterSaveInit(CStr(oSysTaskToPerson.TaskToPersonID), "MyID=" & CStr(oSysTaskToPerson.TaskID), 1)
            Else
                ' If the save fails, the status is left unchanged, so the next save again
                ' takes the new-record path.
                m_strErrorMsg = "Save Data Error!" & oSysTaskToPerson.ErrorMessage
            End If
        End If
    End Function

    '=====================================================
    '       将实体对象显示到网页界面上
    '=====================================================
    Private Sub ShowFrObj()
        ' ShowFrObj and SaveToObj copy the same four fields in opposite directions. A field
        ' added to the form must be added to both.
        mtToPersonNo.Value = oSysTaskToPerson.ToPersonNo
        ctToPersonType.Value = oSysTaskToPerson.ToPersonType
        ctOverFlag.Value = oSysTaskToPerson.OverFlag
        txtSendToName.Value = oSysTaskToPerson.SendToName
    End Sub

    '=====================================================
    '       将网页界面的值写到实体对象中去
    '=====================================================
    Private Sub SaveToObj()
        ' The values are copied as the controls hold them; no checks are made here before
        ' SaveToDB.
        oSysTaskToPerson.ToPersonNo = mtToPersonNo.Value
        oSysTaskToPerson.ToPersonType = ctToPersonType.Value
        oSysTaskToPerson.OverFlag = ctOverFlag.Value
        oSysTaskToPerson.SendToName = txtSendToName.Value
    End Sub

    Private Sub PrvCheck()

    End Sub

End Class
