Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports CalvoBex.frmSysBase

Partial Public Class TMSMTCarTypeRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Key of the record being edited. In BtnSave_ServerClick, a non-empty value means an existing
    ''' record is reloaded and updated, and an empty value means a new record is created.
    ''' </summary>
    Public strKey As String
    ''' <summary>
    ''' Business object shared by ShowFrObj, SaveToObj, the save handler and PrvCheck. It is a fresh
    ''' instance on every request, so each save repopulates it from the database or the form.
    ''' </summary>
    Public oContainertype As New AWSvcMain.MTContainerType

    ''' <summary>
    ''' Page_Load is attached to the Load event here rather than through a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oContainertype to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oContainertype.SetService(G_objService)
        strKey = G_objService.SB_MyTrim(Request("MainKey"))
        If Not IsPostBack Then
            If strKey.Length > 0 Then
                If oContainertype.LoadFromDB(strKey) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oContainertype.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub


    ''' <summary>
    ''' For an existing key, the record is loaded from the database before the form values are
    ''' copied in. Properties that have no control on the form therefore keep their stored values
    ''' when SaveToDB writes the record back. On success the view state status becomes modestore.
    ''' Any failure leaves its message in m_strErrorMsg.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim blnResult As Boolean

        If strKey.Length > 0 Then
            blnResult = oContainertype.LoadFromDB(strKey)
            If blnResult Then
                Call SaveToObj()
                blnResult = oContainertype.SaveToDB()
                If blnResult Then
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.modestore
                Else
                    Me.m_strErrorMsg = "objStatus=" & Convert.ToString(oContainertype.ObjStatus) & "Save Data Error!" & oContainertype.ErrorMessage
                End If
            Else
                Me.m_strErrorMsg = "Save Data But Load Error!" & oContainertype.ErrorMessage & "Key=" & Convert.ToString(strKey)
            End If
        Else
            ' ConInnerType is set before SaveToObj, and SaveToObj never assigns it, so every new
            ' record is saved with 1. The key is whatever was typed into txtContainerTypeNo.
            oContainertype.ConInnerType = 1
            Call SaveToObj()
            blnResult = oContainertype.SaveToDB()
            If blnResult Then
                Call PageAfterSaveInit(oContainertype.ContainerTypeNo, "", 0)
                ' The key box is locked after the first save so later edits cannot change the
                ' record's number.
                txtContainerTypeNo.Locked = True
            Else
                Me.m_strErrorMsg = "Save Data Error!" & oContainertype.ErrorMessage
            End If
        End If

    End Sub


    ''' <summary>
    ''' Mirror of SaveToObj, property for property. A field added to the form must be added to both
    ''' methods.
    ''' </summary>
    Private Sub ShowFrObj()
        txtContainerTypeNo.Value = oContainertype.ContainerTypeNo
        txtRemberCode.Value = oContainertype.RemberCode
        ctValidFlag.Value = oContainertype.ValidFlag
        txtContainerTypeNameC.Value = oContainertype.ContainerTypeNameC
        txtStandarCode.Value = oContainertype.StandarCode

        nmConCapacity.Value = oContainertype.ConCapacity
        nmConMaxWT.Value = oContainertype.ConMaxWT
        nmConWeight.Value = oContainertype.ConWeight

        nmConLength.Value = oContainertype.ConLength
        nmConWidth.Value = oContainertype.ConWidth
        nmConHeight.Value = oContainertype.ConHeight

        txtOuterLen.Value = oContainertype.OuterLen
        txtOuterWid.Value = oContainertype.OuterWid
        txtOuterHei.Value = oContainertype.OuterHei

        txtNote.Value = oContainertype.Note

    End Sub

    ''' <summary>
    ''' Overwrites only the properties listed here. Anything else already on the object, such as
    ''' loaded values or ConInnerType, is left as it was.
    ''' </summary>
    Private Sub SaveToObj()

        oContainertype.ContainerTypeNo = txtContainerTypeNo.Value
        oContainertype.RemberCode = txtRemberCode.Value
        oContainertype.ValidFlag = ctValidFlag.Value
        oContainertype.ContainerTypeNameC = txtContainerTypeNameC.Value
        oContainertype.StandarCode = txtStandarCode.Value

        oContainertype.ConCapacity = nmConCapacity.Value
        oContainertype.ConMaxWT = nmConMaxWT.Value
        oContainertype.ConWeight = nmConWeight.Value

        oContainertype.ConLength = nmConLength.Value
        oContainertype.ConWidth = nmConWidth.Value
        oContainertype.ConHeight = nmConHeight.Value

        oContainertype.OuterLen = txtOuterLen.Value
        oContainertype.OuterWid = txtOuterWid.Value
        oContainertype.OuterHei = txtOuterHei.Value

        oContainertype.Note = txtNote.Value

    End Sub

    ''' <summary>
    ''' Checks form-level privilege against the object first, then against the form itself.
    ''' </summary>
    Private Sub PrvCheck()
        Call PageChkPrvObject(CalvoBex.SysConst.SysPrvConstants.prvForm, oContainertype)
        Call PageChkPrvForm(CalvoBex.SysConst.SysPrvConstants.prvForm)
    End Sub


End Class
