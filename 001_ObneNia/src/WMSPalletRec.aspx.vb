Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Fennoza.AWSysScript
Imports Fennoza.AWWMSMain
Imports CalvoBex
Imports WelraVio

Partial Public Class WMSPalletRec
    Inherits SysPageBase

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Pallet business object shared by Page_Load, DoSave, ShowFrObj, SaveToObj and PrvCheck; it is
    ''' recreated on every request, so DoSave must load it from the database again before saving an
    ''' existing record.
    ''' </summary>
    Public oPallet As New WMSPallet()

    ''' <summary>
    ''' Filled only on the first request; postbacks read the inbound order id back from
    ''' ViewState("InMainID"), as DoSave and PrvCheck do.
    ''' </summary>
    Public lInMainID As Integer

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        InitializeComponent()
        '

    End Sub

#Region "Page EventHandler"

    ' 
    ''' <summary>
    ''' Page Load
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Dim lFromType As Integer
        Dim sInItemIDs As String


        ' The service must be attached before LoadFromDB or SaveToDB, and this runs on postbacks
        ' too because oPallet is new each request.
        oPallet.SetService(G_objService)
        '
        If Not IsPostBack Then
            '--
            lFromType = G_objService.SB_MyVal(Request("FromType"))
            ' These query values go into ViewState so DoSave can rebuild the redirect query string
            ' and PrvCheck can load the inbound order on later postbacks.
            lInMainID = G_objService.SB_MyVal(Request("InMainID"))
            sInItemIDs = G_objService.SB_MyTrim(Request("InItemIDs"))

            ViewState("FromType") = lFromType
            ViewState("InMainID") = lInMainID
            ViewState("InItemIDs") = sInItemIDs

            ' Status starts as UNDEFINE and becomes LOADED only after a successful load; DoSave
            ' picks its new-or-existing branch from the VS_ObjStatus value stored here.
            Dim iObjStatus As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_CONSTANT_UNDEFINE

            If m_lKeyID > 0 Then
                ViewState("VS_IDKey") = m_lKeyID
            Else
                ViewState("VS_IDKey") = ""
            End If

            If m_lKeyID > 0 Then

                ' On failure, the error text is written straight to the response and ShowFrObj is
                ' not called.
                If oPallet.LoadFromDB(m_lKeyID) Then
                    iObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_CONSTANT_LOADED
                    ViewState("VS_ObjStatus") = iObjStatus
                    '校验右键菜单
                    oPallet.CheckTotal(oPallet.PalletID)
                    '
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oPallet.ErrorMessage
                    Response.Write(oPallet.ErrorMessage)
                End If

            Else
                ' For a new pallet, ShowFrObj first copies the empty object, then the next lines
                ' overwrite it with defaults: use count 1, making date now, and the maker from a
                ' system parameter. Swapping this order would wipe the defaults.
                ShowFrObj()

                Me.nmUseCount.Value = 1
                Me.dtMakingDate.Value = Now
                Me.mtMakingPersonNo.Value = G_objService.LG_GetParaStr(CtConstWMSPara.GC_WMS_PARA_NO_PERSON_STAFFNO)


            End If
        Else

        End If
        '
        Me.BtnSave.Value = G_objService.DB_GetFieldCaption(7004008) ' SAVE按钮文字
        Me.BtnSave.Attributes.Item("title") = G_objService.DB_GetFieldCaption(7004009) ' SAVE按钮ALT文字

        ' Runs on every request and limits the location lookup to LCStatus 0 rows in the warehouse
        ' given by the startup-warehouse parameter.
        Me.mtLocationNo.AttSQL = " And LCStatus=0  and WareHouseNo='" & G_objService.LG_GetParaStr(CtConstWMSPara.GC_WMS_PARA_NO_STARTUP_WAREHOUSE) & "'"

        m_lInputChkIdx = 45030
        CtlTabExt1.FormPageIndex = 10030 'Object Prv Here 2010/7/1
        CtlTabExt1.TabPara(0) = m_lKeyID
        ' Called last, so on the first request it sees oPallet already loaded and can lock the
        ' form by its flags.
        PrvCheck()
    End Sub

#End Region

#Region "Button EventHandler"
    ''' <summary>
    ''' Save
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick

        ' DoSave's return value is ignored; failures surface only through m_strErrorMsg.
        DoSave()

    End Sub

#End Region

#Region "Funciton And Object Handler"
    ''' <summary>
    ''' Save To DB
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DoSave() As Boolean
        '----------------------
        Select Case G_GetFormObjStatus(ViewState("VS_ObjStatus"))
            ' Existing record: the stored row is reloaded and the form values are laid over it.
            ' Fields that SaveToObj does not copy, such as quantities, cargo names, flow code and
            ' lock fields, keep their stored values.
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_CONSTANT_LOADED
                If m_lKeyID > 0 Then

                    oPallet.SetService(G_objService)

                    If oPallet.LoadFromDB(m_lKeyID) Then

                        SaveToObj()

                        If oPallet.SaveToDB(1) Then
                            '校验右键菜单
                            oPallet.CheckTotal(oPallet.PalletID)
                            ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_CONSTANT_LOADED
                        Else
                            m_strErrorMsg = oPallet.ErrorMessage
                        End If

                    Else
                        m_strErrorMsg = "Save Data But Load Error!" & oPallet.ErrorMessage & "Key=" & m_lKeyID
                    End If
                End If
            ' New record: no reload. The pallet is tied to the inbound order id kept in ViewState,
            ' and after saving, PageAfterSaveInit gets the new PalletID and a rebuilt query
            ' string, e.g. FromType 2 and InMainID 15 give "FromType=2&InMainID=15".
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_CONSTANT_UNDEFINE

                SaveToObj()
                oPallet.InMainID = G_objService.SB_MyVal(ViewState("InMainID"))
                If oPallet.SaveToDB(1) Then
                    '校验右键菜单
                    oPallet.CheckTotal(oPallet.PalletID)
                    PageAfterSaveInit(oPallet.PalletID, "FromType=" & G_objService.SB_MyVal(ViewState("FromType")) & "&InMainID=" & G_objService.SB_MyVal(ViewState("InMainID")), 0)

                Else
                    m_strErrorMsg = oPallet.ErrorMessage
                End If

        End Select
        '----------------------
    End Function

    ''' <summary>
    ''' Show Object To HTML Form
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowFrObj()


        ' Shows every stored field, including ones the form never writes back, such as flow code,
        ' quantities, cargo names and the lock fields.
        With oPallet

            Me.txtPalletFlowCode.Value = .PalletFlowCode
            Me.txtPalletCode.Value = .PalletCode
            Me.txtPalletBarCode.Value = .PalletBarCode
            Me.mtLocationNo.Value = .LocationNo
            ' The numeric properties are converted to Double for the CtlNumber controls.
            Me.nmUseCount.Value = CType(.UseCount, Double)
            Me.nmPalletPkgQty.Value = CType(.PalletPkgQty, Double)
            Me.nmPalletPcsQty.Value = CType(.PalletPcsQty, Double)
            Me.txtPalletCargoNos.Value = .PalletCargoNames
            Me.ctClearFlag.Value = .ClearFlag
            Me.dtClearDate.Value = .ClearDate
            Me.mtClearPersonNo.Value = .ClearPersonNo

            Me.ctOverFlag.Value = .OverFlag
            Me.dtOverDate.Value = .OverDate
            Me.mtOverPersonNo.Value = .OverPersonNo

            Me.ctPltLockType.Value = .PltLockType
            Me.dtPltLockDate.Value = .PltLockDate
            Me.mtPltLockPersonNo.Value = .PltLockPersonNo

            Me.dtMakingDate.Value = .MakingDate
            Me.mtMakingPersonNo.Value = .MakingPersonNo

        End With

    End Sub
    ''' <summary>
    ''' Save To Object
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveToObj()
        '-------------------------------------------------------------
        '
        With oPallet

            ' Copies back only the editable subset shown here. Anything omitted keeps whatever
            ' oPallet held before, which is the reloaded row for an existing pallet.
            .PalletCode = Me.txtPalletCode.Value
            .PalletBarCode = Me.txtPalletBarCode.Value
            .LocationNo = Me.mtLocationNo.Value
            .UseCount = Me.nmUseCount.Value
            .ClearFlag = Me.ctClearFlag.Value
            .ClearDate = Me.dtClearDate.Value
            .ClearPersonNo = Me.mtClearPersonNo.Value

            .OverFlag = Me.ctOverFlag.Value
            .OverDate = Me.dtOverDate.Value
            .OverPersonNo = Me.mtOverPersonNo.Value

            .MakingDate = Me.dtMakingDate.Value
            .MakingPersonNo = Me.mtMakingPersonNo.Value

        End With
        '-------------------------------------------------------------
    End Sub
    ''' <summary>
    ''' Add New
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DoNew() As Boolean
        '-------------------------------------------------------------
        '
        ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_CONSTANT_UNDEFINE
        ' Clearing the key and marking both the ViewState and the object as UNDEFINE sends the
        ' next DoSave down the new-record branch.
        ViewState("VS_IDKey") = ""
        m_lKeyID = -1
        oPallet.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_CONSTANT_UNDEFINE
        ShowFrObj()
        '-------------------------------------------------------------
    End Function

#End Region


    ''' <summary>
    ''' 权限检查
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrvCheck()
        '
        PageChkPrvObject(7500022, oPallet)
        PageChkPrvForm(7500022)

        Dim oInMain As New Fennoza.AWWMSMain.WMSInMain
        oInMain.SetService(G_objService)

        ' Loads the inbound order by the id kept in ViewState; once that order is confirmed
        ' (ConfirmFlag 1), the whole form is locked.
        If oInMain.LoadFromDB(ViewState("InMainID")) Then
            If oInMain.InMainID > 0 Then
                '已确认后不能修改
                If oInMain.ConfirmFlag = 1 Then
                    PageLockForm()
                End If

            End If
        End If

        '已盘点，清零的单据不能修改
        If oPallet.PalletID > 0 Then
            ' Applies only to a pallet loaded from the database; a cleared or finished pallet
            ' locks the form.
            If oPallet.ClearFlag = 1 Or oPallet.OverFlag = 1 Then
                '盘点后不能修改
                PageLockForm()
            End If
        End If
    End Sub

End Class
