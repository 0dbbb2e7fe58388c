Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports CalvoBex.frmSysBase

Partial Public Class TMSMTLinerRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' A non-empty value selects update of an existing record. An empty value creates a new one.
    ''' </summary>
    Public strKey As String
    ''' <summary>
    ''' Shared by the save handler, ShowFrObj and SaveToObj. It is refilled on every request.
    ''' </summary>
    Public oMTLiner As New AWSvcMain.MTLiner

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oMTLiner to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMTLiner.SetService(G_objService)
        strKey = G_objService.SB_MyTrim(Request("MainKey"))
        If Not IsPostBack Then
            If strKey.Length > 0 Then
                If oMTLiner.LoadFromDB(strKey) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oMTLiner.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub


    ''' <summary>
    ''' Same load-then-overlay-then-save flow as the container type page, with errors collected in
    ''' m_strErrorMsg.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim blnResult As Boolean

        If strKey.Length > 0 Then
            blnResult = oMTLiner.LoadFromDB(strKey)
            If blnResult Then
                Call SaveToObj()
                blnResult = oMTLiner.SaveToDB()
                If blnResult Then
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.modestore
                Else
                    Me.m_strErrorMsg = "objStatus=" & Convert.ToString(oMTLiner.ObjStatus) & "Save Data Error!" & oMTLiner.ErrorMessage
                End If
            Else
                Me.m_strErrorMsg = "Save Data But Load Error!" & oMTLiner.ErrorMessage & "Key=" & Convert.ToString(strKey)
            End If
        Else
            Call SaveToObj()
            ' This assignment must follow SaveToObj. Otherwise the value copied from txtLinerNo
            ' would replace the generated number, so anything typed in that box is discarded for
            ' new records.
            oMTLiner.LinerNo = G_objService.FL_GenerateFlowNo(1322, "")
            blnResult = oMTLiner.SaveToDB()
            If blnResult Then
                Call PageAfterSaveInit(oMTLiner.LinerNo, "", 0)
                txtLinerNo.Locked = True
            Else
                Me.m_strErrorMsg = "Save Data Error!" & oMTLiner.ErrorMessage
            End If
        End If

    End Sub


    ''' <summary>
    ''' Mirror of SaveToObj. Fields added to the form belong in both methods.
    ''' </summary>
    Private Sub ShowFrObj()
        txtLinerNo.Value = oMTLiner.LinerNo
        txtRemberCode.Value = oMTLiner.RemberCode
        ctValidFlag.Value = oMTLiner.ValidFlag
        txtLinerNameC.Value = oMTLiner.LinerNameC
        ctLinerType.Value = oMTLiner.LinerType
        txtLinerNameE.Value = oMTLiner.LinerNameE
        txtStandarCode.Value = oMTLiner.StandarCode
        txtNote.Value = oMTLiner.Note
        ' The class control always shows 2 instead of the object's ClassNo. SaveToObj then writes
        ' back whatever the control holds.
        ctClassNo.Value = 2

    End Sub

    Private Sub SaveToObj()

        oMTLiner.LinerNo = txtLinerNo.Value
        oMTLiner.RemberCode = txtRemberCode.Value
        oMTLiner.ValidFlag = ctValidFlag.Value
        oMTLiner.LinerNameC = txtLinerNameC.Value
        oMTLiner.LinerType = ctLinerType.Value
        oMTLiner.LinerNameE = txtLinerNameE.Value
        oMTLiner.StandarCode = txtStandarCode.Value
        oMTLiner.Note = txtNote.Value
        oMTLiner.ClassNo = ctClassNo.Value
    End Sub
End Class
