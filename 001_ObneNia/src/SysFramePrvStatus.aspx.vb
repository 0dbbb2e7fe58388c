Imports Fennoza.AWSysPrevlige
Partial Public Class SysFramePrvStatus
    Inherits WelraVio.SysPageBase  '这里需要指定Page的父类
    ''' <summary>
    ''' A new, empty object is created for each request, so the save handler has to reload an
    ''' existing record before changing it.
    ''' </summary>
    Public oSysPrvStatusItem As New Fennoza.AWSysPrevlige.SysPrvStatusItem

    ''' <summary>
    ''' Unlike the tab page, a new record gets no parent default when it is shown; the parent ID is
    ''' applied only at save time.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oSysPrvStatusItem.SetService(G_objService)

        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oSysPrvStatusItem.LoadFromDB(m_lKeyID) Then
                    ShowFrObj()
                Else
                    Me.m_strErrorMsg = "Load Data Error!" & oSysPrvStatusItem.ErrorMessage
                    Response.Write(oSysPrvStatusItem.ErrorMessage)
                End If
            Else
                ShowFrObj()
            End If
        End If

        Me.BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        PrvCheck()      ' 取得权限
    End Sub

    ''' <summary>
    ''' An edit loads the stored record first, so properties outside the three form fields keep
    ''' their loaded values. A new record is filled from the controls, given its parent, saved, and
    ''' its PrvStatusItemIdx is passed to PageAfterSaveInit.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim bRtn As Boolean
        If m_lKeyID > 0 Then    '修改旧记录
            bRtn = oSysPrvStatusItem.LoadFromDB(m_lKeyID)
            If bRtn Then
                SaveToObj()
                bRtn = oSysPrvStatusItem.SaveToDB()
                If bRtn Then
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Normal
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oSysPrvStatusItem.ObjStatus) & "Save Data Error!" & oSysPrvStatusItem.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSysPrvStatusItem.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else    '增加新记录
            SaveToObj()
            ' Set after SaveToObj and only for new records, so an edit never moves an item to
            ' another parent area.
            oSysPrvStatusItem.FormListIndex = m_lFatherID   '  父区域
            bRtn = oSysPrvStatusItem.SaveToDB()
            If bRtn Then
                PageAfterSaveInit(oSysPrvStatusItem.PrvStatusItemIdx, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oSysPrvStatusItem.ErrorMessage
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only three fields round-trip through the controls, and SaveToObj must mirror this list.
    ''' </summary>
    Private Sub ShowFrObj()
        txtDescription.Value = oSysPrvStatusItem.Description
        nmDBFieldIndex.Value = oSysPrvStatusItem.DBFieldIndex
        ctValidFlag.Value = oSysPrvStatusItem.ValidFlag
    End Sub

    '存到oSysPrvStatusItem
    Private Sub SaveToObj()
        oSysPrvStatusItem.Description = txtDescription.Value
        oSysPrvStatusItem.DBFieldIndex = nmDBFieldIndex.Value
        oSysPrvStatusItem.ValidFlag = ctValidFlag.Value
    End Sub

    '控制页面权限（设定是否只读）
    Private Sub PrvCheck()
        ' Runs after the controls are filled, using the object as loaded.
        PageChkPrvObject(0, oSysPrvStatusItem)
    End Sub


End Class
