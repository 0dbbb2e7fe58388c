' Edits one SysConstType record through a Web Forms page. Page_Load binds the service to the
' object. On the first request it either loads the record for m_lKeyID and copies it into the
' controls with ShowFrObj, or shows the object's initial values for a new record.
' BtnSave_ServerClick runs the reverse path: it copies control values back with SaveToObj and
' calls SaveToDB, reloading first when a key exists. The page and its oSysConstType are rebuilt on
' each request, so the save handler relies on SetService having run in Page_Load, which ASP.NET
' fires before postback events.
Imports System.Web.UI
Imports Fennoza.AWSysPrevlige


Partial Public Class SysConstTypeRec
    Inherits WelraVio.SysPageBase

    Public oSysConstType As New SysConstType


#Region "Init Page"

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oSysConstType.SetService(G_objService)

        ' Controls are filled only on the first request, so on postback they keep the posted
        ' values for the save handler to read.
        If IsPostBack = False Then  ''' 初始单据
            If m_lKeyID > 0 Then  ''' 表示已经知道明确单号
                If oSysConstType.LoadFromDB(m_lKeyID) = True Then
                    ShowFrObj()
                Else
                    ' On load failure the message is both kept in m_strErrorMsg and written
                    ' directly into the response output.
                    m_strErrorMsg = "Load Data Error!" & oSysConstType.ErrorMessage
                    Response.Write(oSysConstType.ErrorMessage)
                End If
            Else
                ''' 新增加的单据，
                ShowFrObj()
            End If

        Else  ''' PostBack
            ''' Do nothing
        End If


        ''' Set button, field caption
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        ' Captions are assigned on every request, including postbacks.
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick

        If m_lKeyID > 0 Then ''' 有单号表示更新
            ' This request's object starts fresh, so the stored record is reloaded as the base
            ' before the form values overlay it.
            If oSysConstType.LoadFromDB(m_lKeyID) = True Then
                SaveToObj()
                If oSysConstType.SaveToDB() = True Then
                    ' After a successful update, the Approve status is recorded in view state.
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.enuSysObjStatus_Approve  ''' 记录新的状态到页面
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oSysConstType.ObjStatus) & "Save Data Error!" & oSysConstType.ErrorMessage
                End If

            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSysConstType.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else  ''' 新增档案
            SaveToObj()
            If oSysConstType.SaveToDB() = True Then
                ' Passes the ConstTypeID held by the object after SaveToDB, as text.
                PageAfterSaveInit(CStr(oSysConstType.ConstTypeID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oSysConstType.ErrorMessage
            End If

        End If

    End Sub

    Private Sub ShowFrObj()
        nmListIdx.Value = oSysConstType.ListIdx
        nmConvertIdx.Value = oSysConstType.ConvertIdx
        txtConstTypeName.Value = oSysConstType.ConstTypeName
        ctAppType.Value = oSysConstType.AppType
        ctSystemType.Value = oSysConstType.SystemType
        txtTableName.Value = oSysConstType.TableName
        txtFieldName.Value = oSysConstType.FieldName
        txtConstNote.Value = oSysConstType.ConstNote


    End Sub

    Private Sub SaveToObj()

        ' CInt needs numeric text here; an empty or non-numeric value raises an exception instead
        ' of becoming zero.
        oSysConstType.ListIdx = CInt(nmListIdx.Value)
        oSysConstType.ConvertIdx = CInt(nmConvertIdx.Value)
        oSysConstType.ConstTypeName = txtConstTypeName.Value
        oSysConstType.AppType = ctAppType.Value
        oSysConstType.SystemType = ctSystemType.Value
        oSysConstType.TableName = txtTableName.Value
        oSysConstType.FieldName = txtFieldName.Value
        oSysConstType.ConstNote = txtConstNote.Value

    End Sub

#End Region

    Private Sub PrvCheck()
        PageChkPrvObject(0, oSysConstType)
    End Sub


End Class
