Imports Fennoza.AWSysPrevlige
Partial Public Class SysFormTabRec
    Inherits WelraVio.SysPageBase  '这里需要指定Page的父类
    Public oSysFormTab As New Fennoza.AWSysPrevlige.SysFormTab

    ''' <summary>
    ''' Binds the shared service first, fills the controls only on the first display so posted
    ''' values are not overwritten, and resets the button caption, tooltip and access rights on
    ''' every request, postbacks included.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oSysFormTab.SetService(G_objService)


        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                ' The page index is locked for an existing record; a new record takes it from
                ' m_lFatherID instead.
                Me.nmFormPageIndex.Locked = True
                If oSysFormTab.LoadFromDB(m_lKeyID) Then
                    ShowFrObj()
                Else
                    Me.m_strErrorMsg = "Load Data Error!" & oSysFormTab.ErrorMessage
                    Response.Write(oSysFormTab.ErrorMessage)
                End If
            Else
                ' The object's defaults are shown first so that the parent ID set on the next line
                ' overrides the page index; swapping these two lines would lose that default.
                ShowFrObj()
                nmFormPageIndex.Value = m_lFatherID '默认值为父ID
            End If
        End If

        Me.BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        PrvCheck()      ' 取得权限
    End Sub

    ''' <summary>
    ''' Page_Load has already bound the service. An edit reloads the stored record before SaveToObj,
    ''' so any property the form does not show keeps its loaded value. A new record is saved
    ''' straight from the controls, and PageAfterSaveInit receives the FormTabID the save produced.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        '保存
        Dim bRtn As Boolean
        If m_lKeyID > 0 Then    '修改旧记录
            bRtn = oSysFormTab.LoadFromDB(m_lKeyID)
            If bRtn Then
                SaveToObj()
                bRtn = oSysFormTab.SaveToDB()
                If bRtn Then
                    ' Marks the record as normal in view state only after an update has been
                    ' written.
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Normal
                Else
                    ' Failures are kept in m_strErrorMsg rather than written to the response, and
                    ' the status is included to help trace the save error.
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oSysFormTab.ObjStatus) & "Save Data Error!" & oSysFormTab.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSysFormTab.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else    '增加新记录
            SaveToObj()
            bRtn = oSysFormTab.SaveToDB()
            If bRtn Then
                PageAfterSaveInit(oSysFormTab.FormTabID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oSysFormTab.ErrorMessage
            End If
        End If

    End Sub

    ''' <summary>
    ''' ShowFrObj and SaveToObj map the same sixteen fields in the same order; a field added to one
    ''' must also be added to the other, or it will not round-trip between the controls and the
    ''' object.
    ''' </summary>
    Private Sub ShowFrObj()
        nmFormPageIndex.Value = oSysFormTab.FormPageIndex
        nmFormListIndex.Value = oSysFormTab.FormListIndex
        ctTabType.Value = oSysFormTab.TabType
        txtTabCaption.Value = oSysFormTab.TabCaption
        nmTabCapIdx.Value = oSysFormTab.TabCapIdx
        txtTabDesc.Value = oSysFormTab.TabDesc
        txtTabHeight.Value = oSysFormTab.TabHeight
        nmMatchIndex.Value = oSysFormTab.MatchIndex
        txtAttSQL.Value = oSysFormTab.AttSQL
        txtTabURL.Value = oSysFormTab.TabURL
        txtTabPara.Value = oSysFormTab.TabPara
        nmOrderIdx.Value = oSysFormTab.OrderIdx
        ctValidFlag.Value = oSysFormTab.ValidFlag
        nmPvValIndex.Value = oSysFormTab.PvValIndex
        nmPvBitIndex.Value = oSysFormTab.PvBitIndex
        ctPrvLockType.Value = oSysFormTab.PrvLockType
    End Sub

    '存到oSysFormTab
    Private Sub SaveToObj()
        oSysFormTab.FormPageIndex = nmFormPageIndex.Value
        oSysFormTab.FormListIndex = nmFormListIndex.Value
        oSysFormTab.TabType = ctTabType.Value
        oSysFormTab.TabCaption = txtTabCaption.Value
        oSysFormTab.TabCapIdx = nmTabCapIdx.Value
        oSysFormTab.TabDesc = txtTabDesc.Value
        oSysFormTab.TabHeight = txtTabHeight.Value
        oSysFormTab.MatchIndex = nmMatchIndex.Value
        oSysFormTab.AttSQL = txtAttSQL.Value
        oSysFormTab.TabURL = txtTabURL.Value
        oSysFormTab.TabPara = txtTabPara.Value
        oSysFormTab.OrderIdx = nmOrderIdx.Value
        oSysFormTab.ValidFlag = ctValidFlag.Value
        oSysFormTab.PvValIndex = nmPvValIndex.Value
        oSysFormTab.PvBitIndex = nmPvBitIndex.Value
        oSysFormTab.PrvLockType = ctPrvLockType.Value
    End Sub

    '控制页面权限（设定是否只读）
    Private Sub PrvCheck()
        ' Runs last in Page_Load, on every request, so it sees the object after it has been
        ' loaded.
        PageChkPrvObject(0, oSysFormTab)
    End Sub


End Class
