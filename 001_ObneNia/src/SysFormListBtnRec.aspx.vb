Imports System
Imports System.Math
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Fennoza.CalvoBex.AWConst
Imports Fennoza.CalvoBex.BaseProc
Imports Fennoza.CalvoBex
Imports Fennoza.AWSysInterface
Imports Fennoza.AWSysWeb
Imports Fennoza.CalvoBex.AWIQueryable
Imports Fennoza.CalvoBex.AWApps
Imports WelraVio
Imports Fennoza.AWSysPrevlige
Imports Fennoza.CalvoBex.BackService

''' <summary>
''' Binds one SysFormListBtn record to the form controls: the first request loads the record by key,
''' or starts a blank one, and shows it; a save postback reloads the record, copies the posted
''' control values over it and writes it back.
''' </summary>
Public Class SysFormListBtnRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' A new, empty instance is created on every request, so it keeps nothing between postbacks;
    ''' the save handler therefore has to reload the record by key before updating it.
    ''' </summary>
    Public oSysFormListBtn As New SysFormListBtn
    ''' <summary>
    ''' The service is attached first, so that every LoadFromDB and SaveToDB call, including the
    ''' ones in BtnSave_ServerClick, which runs after Load, has one to use.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        oSysFormListBtn.SetService(G_objService)
        ' Controls are filled only on the first request; on a postback they keep the values the
        ' user posted, and SaveToObj reads those.
        If Not IsPostBack Then
            ' A key above zero means an existing record is being edited; zero or a negative key
            ' means a new record, so the object's default values are shown.
            If m_lKeyID > 0 Then '从数据库取数据
                If Not oSysFormListBtn.LoadFromDB(m_lKeyID) Then
                    m_strErrorMsg = "Load Data Error!" & oSysFormListBtn.ErrorMessage
                    ' On a load failure the message is written straight into the response as well
                    ' as kept in m_strErrorMsg, and the controls stay unfilled.
                    Response.Write(oSysFormListBtn.ErrorMessage)
                Else
                    ShowFrObj()
                End If
            Else '新增加的操作
                ShowFrObj()
            End If
        Else
        End If
        ' The button's caption and tooltip are looked up by numeric caption ids and set again on
        ' every request, postbacks included.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim bolRet As Boolean
        ' For an existing record the order is load, then SaveToObj, then SaveToDB; loading after
        ' SaveToObj would overwrite the user's edits with the stored values.
        If m_lKeyID > 0 Then
            bolRet = oSysFormListBtn.LoadFromDB(m_lKeyID)
            If bolRet Then
                SaveToObj()
                bolRet = oSysFormListBtn.SaveToDB()
            Else
                ' If the reload fails, nothing is saved, and the message carries the key so the
                ' failure can be traced.
                m_strErrorMsg = "Save Data But Load Error!" & oSysFormListBtn.ErrorMessage & "Key=" & CStr(m_lKeyID)
                Exit Sub
            End If
            If bolRet Then
                ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_Loaded
            Else
                m_strErrorMsg = "objStatus=" & Convert.ToString(oSysFormListBtn.ObjStatus) & "Save Data Error!" & oSysFormListBtn.ErrorMessage
            End If
        Else
            SaveToObj()
            bolRet = oSysFormListBtn.SaveToDB()
            If bolRet Then
                ' A new record gets its FormListBtnID from SaveToDB, and that id is handed to
                ' PageAfterSaveInit.
                PageAfterSaveInit(oSysFormListBtn.FormListBtnID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oSysFormListBtn.ErrorMessage
                Exit Sub
            End If
        End If

    End Sub
    ''' <summary>
    ''' Copies all 24 record fields into their controls, and SaveToObj copies them back in reverse.
    ''' Adding a field means changing both methods and the designer declarations together.
    ''' </summary>
    Private Sub ShowFrObj()
        ctInnerType.Value = oSysFormListBtn.InnerType
        nmInnerIdx.Value = oSysFormListBtn.InnerIdx
        nmFormListIndex.Value = oSysFormListBtn.FormListIndex
        ctListBtnType.Value = oSysFormListBtn.ListBtnType
        txtBtnName.Value = oSysFormListBtn.BtnName
        txtFunctionName.Value = oSysFormListBtn.FunctionName
        txtFunctionBody.Value = oSysFormListBtn.FunctionBody
        nmBtnCaptionIdx.Value = oSysFormListBtn.BtnCaptionIdx
        txtBtnCaption.Value = oSysFormListBtn.BtnCaption
        nmBtnTitleIdx.Value = oSysFormListBtn.BtnTitleIdx
        txtBtnTitle.Value = oSysFormListBtn.BtnTitle
        txtBtnWidth.Value = oSysFormListBtn.BtnWidth
        ctDisableType.Value = oSysFormListBtn.DisableType
        ctPrvLockType.Value = oSysFormListBtn.PrvLockType
        txtBtnNote.Value = oSysFormListBtn.BtnNote
        nmOrderIdx.Value = oSysFormListBtn.OrderIdx
        ctValidFlag.Value = oSysFormListBtn.ValidFlag
        nmPrvBtnValIdx.Value = oSysFormListBtn.PrvBtnValIdx
        nmPrvBtnBitIdx.Value = oSysFormListBtn.PrvBtnBitIdx
        ctPrvShowFlag.Value = oSysFormListBtn.PrvShowFlag
        nmMatchIdx.Value = oSysFormListBtn.MatchIdx
        txtServerBody.Value = oSysFormListBtn.ServerBody
        txtVisibleBody.Value = oSysFormListBtn.VisibleBody
        dtLatestDate.Value = oSysFormListBtn.LatestDate
    End Sub
    ''' <summary>
    ''' FormListBtnID is never copied from the form, so it stays as LoadFromDB set it, or unset for
    ''' a new record.
    ''' </summary>
    Private Sub SaveToObj()
        oSysFormListBtn.InnerType = ctInnerType.Value
        oSysFormListBtn.InnerIdx = nmInnerIdx.Value
        oSysFormListBtn.FormListIndex = nmFormListIndex.Value
        oSysFormListBtn.ListBtnType = ctListBtnType.Value
        oSysFormListBtn.BtnName = txtBtnName.Value
        oSysFormListBtn.FunctionName = txtFunctionName.Value
        oSysFormListBtn.FunctionBody = txtFunctionBody.Value
        oSysFormListBtn.BtnCaptionIdx = nmBtnCaptionIdx.Value
        oSysFormListBtn.BtnCaption = txtBtnCaption.Value
        oSysFormListBtn.BtnTitleIdx = nmBtnTitleIdx.Value
        oSysFormListBtn.BtnTitle = txtBtnTitle.Value
        oSysFormListBtn.BtnWidth = txtBtnWidth.Value
        oSysFormListBtn.DisableType = ctDisableType.Value
        oSysFormListBtn.PrvLockType = ctPrvLockType.Value
        oSysFormListBtn.BtnNote = txtBtnNote.Value
        oSysFormListBtn.OrderIdx = nmOrderIdx.Value
        oSysFormListBtn.ValidFlag = ctValidFlag.Value
        oSysFormListBtn.PrvBtnValIdx = nmPrvBtnValIdx.Value
        oSysFormListBtn.PrvBtnBitIdx = nmPrvBtnBitIdx.Value
        oSysFormListBtn.PrvShowFlag = ctPrvShowFlag.Value
        oSysFormListBtn.MatchIdx = nmMatchIdx.Value
        oSysFormListBtn.ServerBody = txtServerBody.Value
        oSysFormListBtn.VisibleBody = txtVisibleBody.Value
        oSysFormListBtn.LatestDate = dtLatestDate.Value
    End Sub
    Private Sub PrvCheck()
        PageChkPrvObject(0, oSysFormListBtn)
    End Sub
End Class
