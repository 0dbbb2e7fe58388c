Imports Fennoza.AWSysPrevlige
Imports System.Web.UI.WebControls
Imports System.Web.HttpUtility
Imports CalvoBex
Imports WelraVio
Imports WelraVio.CustomControls

Partial Class SysDeskTopItemRec
    Inherits SysPageBase

    ''' <summary>
    ''' A new instance is made on every request, so field values from an earlier request are not
    ''' kept here; the save handler reloads the record from the database before writing.
    ''' </summary>
    Public oSysDeskTopItem As New SysDeskTopItem 
    
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web窗体设计器要求该方法调用
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The service must be attached before LoadFromDB or SaveToDB is called, including on
        ' postback, where the save handler relies on it.
        oSysDeskTopItem.SetService(G_objService)

        If Not IsPostBack Then
            ' A positive key means an existing item is being edited; zero or less opens a blank
            ' item, whose active flag starts at 1.
            If m_lKeyID > 0 Then
                If oSysDeskTopItem.LoadFromDB(m_lKeyID) Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oSysDeskTopItem.ErrorMessage
                    Response.Write(oSysDeskTopItem.ErrorMessage)
                End If
            Else
                oSysDeskTopItem.ValidFlag = 1
                ShowFrObj()
            End If
        Else
            '默认为该页
        End If

        ' Button caption and tooltip are looked up on every request, postbacks included, so they
        ' are never left empty.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        ' Assigned before PrvCheck runs so the permission checks see this value.
        m_lInputChkIdx = 45893
        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' An existing item is reloaded first and the form values are copied over it, so stored
        ' fields the form does not touch keep their values; if the reload fails, nothing is saved.
        If m_lKeyID > 0 Then
            If oSysDeskTopItem.LoadFromDB(m_lKeyID) Then
                SaveToObj()
                If oSysDeskTopItem.SaveToDB Then
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Saved
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oSysDeskTopItem.ObjStatus) & "Save Data Error!" & oSysDeskTopItem.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSysDeskTopItem.ErrorMessage & _
                                "Key=" & m_lKeyID
            End If
        Else
            SaveToObj()
            If oSysDeskTopItem.SaveToDB Then
                ' Only a new item takes this path, with the key it received on save.
                PageAfterSaveInit(oSysDeskTopItem.DeskTopItemID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oSysDeskTopItem.ErrorMessage
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keep this field list matched with SaveToObj, or values shown here would be lost or left
    ''' unchanged on save.
    ''' </summary>
    Private Sub ShowFrObj()
        txtItemName.Value = oSysDeskTopItem.ItemName
        ctValidFlag.Value = oSysDeskTopItem.ValidFlag

        txtItemDesc.Value = oSysDeskTopItem.ItemDesc
        txtItemUrl.Value = oSysDeskTopItem.ItemURL
        nmItemCapIndex.Value = oSysDeskTopItem.ItemCapIndex
        nmDefHeight.Value = oSysDeskTopItem.DefHeight
        txtDefPrvSQL.Value = oSysDeskTopItem.DefPrvSQL

    End Sub

    Private Sub SaveToObj()
        oSysDeskTopItem.ItemName = txtItemName.Value
        oSysDeskTopItem.ValidFlag = ctValidFlag.Value

        oSysDeskTopItem.ItemDesc = txtItemDesc.Value
        oSysDeskTopItem.ItemURL = txtItemUrl.Value
        oSysDeskTopItem.ItemCapIndex = nmItemCapIndex.Value
        oSysDeskTopItem.DefHeight = nmDefHeight.Value
        oSysDeskTopItem.DefPrvSQL = txtDefPrvSQL.Value
    End Sub

    Private Sub PrvCheck()
        PageChkPrvObject(0, oSysDeskTopItem)
        PageChkPrvForm(0)
    End Sub


End Class
