' An ASP.NET page that edits one inbound warehouse item belonging to an inbound main record. On
' the first request it reads the item key from the query string and either loads that item or
' starts a new one, then copies its fields into the form controls. The object status and key are
' kept in ViewState, so a later save knows whether to insert or update. Saving copies the controls
' back into the item, writes it, and then runs a stored procedure for the parent main record. The
' form is locked when the page type is 10, when the loaded item has nothing left to ship out, or
' when the parent main record is confirmed.
Imports WelraVio
Imports Fennoza.AWSysScript
Imports Fennoza.SysDataImport
Imports CalvoBex
Imports CalvoBex.SysConst
Imports Fennoza.AWWMSMain
Imports System.Data.SqlClient
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports System.Web
Imports System.Web.UI

Partial Public Class WMSInItemRec
    Inherits WelraVio.SysPageBase


    ''' <summary>
    ''' The one item object that loading, display and saving all share; the page builds a fresh one
    ''' on every request.
    ''' </summary>
    Dim oWMSInItem As New WMSInItem
    ''' <summary>
    ''' Parent main record ID taken from the "MyID" query value; DoSave assigns it to new items, and
    ''' PrvCheck reads it back through ViewState.
    ''' </summary>
    Public lPreMainID As Integer
    Public lInIntemID As Integer
    ''' <summary>
    ''' Set only on the first request: 1 when creating or when loading failed, 0 when an existing
    ''' item was loaded. It stays 0 on postbacks.
    ''' </summary>
    Public lNewFlag As Integer = 0
    ''' <summary>
    ''' Quantity divided by package quantity, computed only when the package quantity is above zero;
    ''' for example 100 / 4 gives 25.
    ''' </summary>
    Public lMinCount As Decimal = 0
    Public lType As Integer = -1
    ''' <summary>
    ''' Becomes 1 only after a successful save.
    ''' </summary>
    Public lOK As Integer = 0

    Private Sub InitializeComponent()

    End Sub

#Region " Web Form Designer Generated Code "

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求此调用。
        InitializeComponent()

        m_bCheckLogin = False
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lPreMainID = G_objService.SB_MyVal(Request("MyID"))
        Me.ViewState("InMainID") = lPreMainID
        lType = G_objService.SB_MyVal(Request("Type"))
        ' A type of 10 locks the form whatever the item or parent state.
        If lType = 10 Then
            PageLockForm()
        End If

        Dim lMainID As Integer
        Dim oObjState As CalvoBex.SysConst.SysObjStatusConstants
        oObjState = SysObjStatusConstants.vbObjInit
        ' This load uses the base page key and runs on every request, postbacks included. When
        ' quantity minus out quantity is zero, for example 50 - 50, the form is locked.
        If oWMSInItem.LoadFromDB(m_lKeyID) Then
            If oWMSInItem.InItemQty - oWMSInItem.InItemOutQty = 0 Then
                PageLockForm()
            End If
        End If
        ' Only the first request fills the controls; on postbacks the controls keep their posted
        ' values, and ViewState carries the status and key.
        If Not Page.IsPostBack Then
            '如果不回送。
            lMainID = G_objService.SB_MyVal(Me.Request("MainKey"))
            ' A key of zero or less is stored as an empty string, which marks the page as having
            ' no saved item yet.
            If lMainID > 0 Then
                Me.ViewState("VS_IDKey") = lMainID
            Else
                Me.ViewState("VS_IDKey") = ""
            End If
            If lMainID > 0 Then
                '原来有对象
                oWMSInItem.SetService(G_objService)
                If oWMSInItem.LoadFromDB(lMainID) Then
                    ' Stable status makes the next DoSave reload this key and update the row
                    ' instead of inserting one.
                    oObjState = SysObjStatusConstants.vbObjStable
                    Me.ViewState("VS_ObjStatus") = oObjState
                    ShowFrObj()
                    lNewFlag = 0
                    If oWMSInItem.InPackageQty > 0 Then
                        lMinCount = oWMSInItem.InItemQty / oWMSInItem.InPackageQty
                    End If
                    If oWMSInItem.InItemCargoNo.Length > 0 Then
                    End If

                    lInIntemID = oWMSInItem.InItemID
                Else
                    ' A failed load falls back to new mode and writes the error text straight into
                    ' the response.
                    lNewFlag = 1
                    m_strErrorMsg = "Load Data Error!" & oWMSInItem.ErrorMessage
                    Response.Write(oWMSInItem.ErrorMessage)
                End If
            Else
                '新添加的对象
                lNewFlag = 1
                oWMSInItem.SetService(G_objService)
                ' New items default their production date to the current time before the controls
                ' are filled.
                oWMSInItem.ProductionDate = Now()
                ShowFrObj()
            End If
        Else
        End If
        ' Each keyup in these numeric fields calls the client-side OnCheckAmount.
        nmInQtyPrePackage.AttEvents = "onkeyup|OnCheckAmount()"
        nmInItemQty.AttEvents = "onkeyup|OnCheckAmount()"
        nmInItemVolumn.AttEvents = "onkeyup|OnCheckAmount()"
        nmInItemWeight.AttEvents = "onkeyup|OnCheckAmount()"
        nmInItemPri.AttEvents = "onkeyup|OnCheckAmount()"
        mtInItemCargoNo.SelPara = "MTMaterialNo"

        mtInItemCargoNo.SelPara = "MTMaterialNo"
        nmInItemLength.AttEvents = "onkeyup|OnCheckAmount()"
        nmInItemWidth.AttEvents = "onkeyup|OnCheckAmount()"
        nmInItemHeight.AttEvents = "onkeyup|OnCheckAmount()"

        BtnNew.Value = G_objService.DB_GetFieldCaption(7004000)
        BtnNew.Attributes("title") = G_objService.DB_GetFieldCaption(7004001)

        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        m_lInputChkIdx = 45021
        ' Runs last, so any locking it applies comes after the controls are filled.
        PrvCheck()
    End Sub
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' DoSave returns False by default on every failure path, leaving the reason in
        ' m_strErrorMsg, so lOK is set only on success.
        If DoSave() Then
            lOK = 1
        End If
    End Sub
    Private Sub BtnNew_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnNew.ServerClick
        DoNew()
    End Sub
    Private Function DoSave() As Boolean
        Dim oSaveState As CalvoBex.SysConst.SysObjStatusConstants
        Dim lTempID As Integer
        Dim sTempID As String
        oSaveState = G_GetFormObjStatus(Me.ViewState("VS_ObjStatus"))
        '设置服务单元
        oWMSInItem.SetService(G_objService)
        ' A status other than Init or Stable matches neither case, so nothing is saved and the
        ' result is False.
        Select Case oSaveState
            Case SysObjStatusConstants.vbObjInit
                '新建
                SaveToObj()
                ' The form has no parent field, so the parent ID is set after SaveToObj has copied
                ' the form values.
                oWMSInItem.InMainID = lPreMainID
                '保存到数据库。
                If oWMSInItem.SaveToDB Then
                    ' After each successful save, AW_WMSInMain runs with 1 and the parent ID; its
                    ' result set is ignored.
                    G_objService.DB_ExecSelectSQL("exec AW_WMSInMain 1," & oWMSInItem.InMainID, False)
                    Me.ViewState("VS_ObjStatus") = SysObjStatusConstants.vbObjStable
                    ' Storing the new item ID and Stable status makes a second click update this
                    ' row rather than insert another.
                    Me.ViewState("VS_IDKey") = oWMSInItem.InItemID
                    DoSave = True
                Else
                    m_strErrorMsg = "Save Data Error!" & oWMSInItem.ErrorMessage
                End If
            Case SysObjStatusConstants.vbObjStable
                '原有
                sTempID = G_GetFormIDKeyStr(Me.ViewState("VS_IDKey"))
                lTempID = CType(sTempID, Integer)
                ' Reloading the stored row first means item fields with no control on this form
                ' keep their database values when the form values are laid over them.
                If oWMSInItem.LoadFromDB(lTempID) Then
                    SaveToObj()
                    If oWMSInItem.SaveToDB Then
                        Me.ViewState("VS_ObjStatus") = SysObjStatusConstants.vbObjStable
                        G_objService.DB_ExecSelectSQL("exec AW_WMSInMain 1," & oWMSInItem.InMainID, False)
                        DoSave = True
                    Else
                        m_strErrorMsg = "objStatus=" & System.Convert.ToString(CType(oWMSInItem.ObjStatus, Integer)) & "Save Data Error!(" & oWMSInItem.ErrorMessage & ")"
                    End If
                Else
                    m_strErrorMsg = "Save Data But Load Error!" & oWMSInItem.ErrorMessage & "Key=" & System.Convert.ToString(lTempID)
                End If
        End Select

    End Function

    ''' <summary>
    ''' Resets status and key to new mode and refills the form from the item object as it stands, so
    ''' the next save inserts. Returns False, as nothing is assigned.
    ''' </summary>
    Private Function DoNew() As Boolean
        '建立新的
        Me.ViewState("VS_ObjStatus") = SysObjStatusConstants.vbObjInit
        Me.ViewState("VS_IDKey") = ""
        oWMSInItem.ObjStatus = SysObjStatusConstants.vbObjInit
        ShowFrObj()
    End Function

    ''' <summary>
    ''' Copies every item field into its control, then looks up the material's CustomType by cargo
    ''' number. If no material matches, the custom type control keeps its previous value.
    ''' </summary>
    Private Sub ShowFrObj()
        txtInItemColor.Value = oWMSInItem.InItemColor
        txtInItemCode.Value = oWMSInItem.InItemCode
        txtInItemCargoModel.Value = oWMSInItem.InItemCargoModel
        nmInItemPri.Value = oWMSInItem.InItemPri
        nmInItemAmount.Value = oWMSInItem.InItemAmount
        mtInItemCargoNo.Value = oWMSInItem.InItemCargoNo
        txtInItemNote.Value = oWMSInItem.InItemNote
        nmInItemLength.Value = oWMSInItem.InItemLength
        nmInItemWidth.Value = oWMSInItem.InItemWidth
        nmInItemHeight.Value = oWMSInItem.InItemHeight
        nmInItemVolumn.Value = oWMSInItem.InItemVolumn
        nmInItemWeight.Value = oWMSInItem.InItemWeight
        nmInItemTolWt.Value = oWMSInItem.InItemTolWt
        nmInItemTolVol.Value = oWMSInItem.InItemTolVol
        nmInPackageQty.Value = oWMSInItem.InPackageQty
        nmInItemQty.Value = oWMSInItem.InItemQty
        txtInItemLocation.Value = oWMSInItem.InItemLocation
        nmInQtyPrePackage.Value = oWMSInItem.InQtyPerPackage
        nmInItemNetWt.Value = oWMSInItem.InItemNetWt
        txtInItemCodeNo.Value = oWMSInItem.InItemCodeNo
        txtInItemStyleNo.Value = oWMSInItem.InItemStyleNo
        ctItemLock.Value = oWMSInItem.ItemLock
        dtProductionDate.Value = oWMSInItem.ProductionDate
        dtExpiryDate.Value = oWMSInItem.ExpiryDate
        ctInItemStatus.Value = oWMSInItem.InItemStatus
        dtOverDate.Value = oWMSInItem.OverDate
        mtOverPersonNo.Value = oWMSInItem.OverPersonNo
        nmOutPreItemQty.Value = oWMSInItem.OutPreItemQty
        nmInItemOutQty.Value = oWMSInItem.InItemOutQty
        InItemOutPkgQty.Value = oWMSInItem.InItemOutPkgQty
        nmInItemPCSPerPallet.Value = oWMSInItem.InItemPCSPerPallet
        txtPackageName.Value = oWMSInItem.PackageName
        txtInItemMatch1No.Value = oWMSInItem.InItemMatch1No
        txtInItemMatch2No.Value = oWMSInItem.InItemMatch2No
        txtInItemMatch3No.Value = oWMSInItem.InItemMatch3No
        txtInItemHSCode.Value = oWMSInItem.InItemHSCode

        Dim oRs As ADODB.Recordset
        ' Single quotes in the cargo number are doubled for the SQL literal; for example A'1
        ' becomes A''1.
        oRs = G_objService.DB_ExecSelectSQL("SELECT CustomType FROM MTMaterial WHERE MaterialNo='" + Replace(mtInItemCargoNo.Value, "'", "''") + "'", False)
        If Not oRs.EOF Then
            ctCustomType.Value = oRs.Fields(0).Value
        End If

    End Sub

    ''' <summary>
    ''' Copies the controls back into the item, the reverse of ShowFrObj, plus a few fields that are
    ''' derived here rather than shown.
    ''' </summary>
    Private Sub SaveToObj()
        oWMSInItem.InItemColor = txtInItemColor.Value
        oWMSInItem.InItemCode = txtInItemCode.Value
        oWMSInItem.InItemCargoModel = txtInItemCargoModel.Value
        oWMSInItem.InItemPri = nmInItemPri.Value
        oWMSInItem.InItemAmount = nmInItemAmount.Value
        oWMSInItem.InItemCargoNo = mtInItemCargoNo.Value
        Dim oRs As ADODB.Recordset
        oRs = G_objService.DB_ExecSelectSQL("SELECT * FROM MTMaterial where MaterialNo='" + Replace(mtInItemCargoNo.Value, "'", "''") + "' ", False)
        ' The cargo name comes from the material's MaterialNameC; when no material matches, the
        ' item keeps the name it already had.
        If Not oRs.EOF Then
            oWMSInItem.InItemCargoName = G_objService.SB_MyTrim(oRs.Fields("MaterialNameC").Value)
        End If
        oWMSInItem.InItemNote = txtInItemNote.Value
        oWMSInItem.InItemLength = nmInItemLength.Value
        oWMSInItem.InItemWidth = nmInItemWidth.Value
        oWMSInItem.InItemHeight = nmInItemHeight.Value
        oWMSInItem.InItemVolumn = nmInItemVolumn.Value
        oWMSInItem.InItemWeight = nmInItemWeight.Value
        oWMSInItem.InItemTolWt = nmInItemTolWt.Value
        oWMSInItem.InItemTolVol = nmInItemTolVol.Value
        oWMSInItem.InPackageQty = nmInPackageQty.Value
        oWMSInItem.InItemQty = nmInItemQty.Value
        ' The custom quantity field always mirrors the entered quantity.
        oWMSInItem.InItemQtyCus1 = nmInItemQty.Value

        oWMSInItem.InItemLocation = txtInItemLocation.Value
        oWMSInItem.InQtyPerPackage = nmInQtyPrePackage.Value
        oWMSInItem.InItemNetWt = nmInItemNetWt.Value
        oWMSInItem.InItemCodeNo = txtInItemCodeNo.Value
        oWMSInItem.InItemStyleNo = txtInItemStyleNo.Value
        oWMSInItem.ItemLock = ctItemLock.Value
        oWMSInItem.ProductionDate = dtProductionDate.Value
        oWMSInItem.ExpiryDate = dtExpiryDate.Value
        oWMSInItem.InItemStatus = ctInItemStatus.Value
        oWMSInItem.OverDate = dtOverDate.Value
        oWMSInItem.OverPersonNo = mtOverPersonNo.Value
        oWMSInItem.OutPreItemQty = nmOutPreItemQty.Value
        oWMSInItem.InItemOutQty = nmInItemOutQty.Value
        oWMSInItem.InItemOutPkgQty = InItemOutPkgQty.Value
        oWMSInItem.InItemPCSPerPallet = nmInItemPCSPerPallet.Value
        oWMSInItem.PackageName = txtPackageName.Value
        ' The custom type comes from the control that ShowFrObj filled from the material table.
        oWMSInItem.CustomType = ctCustomType.Value
        oWMSInItem.InItemMatch1No = txtInItemMatch1No.Value
        oWMSInItem.InItemMatch2No = txtInItemMatch2No.Value
        oWMSInItem.InItemMatch3No = txtInItemMatch3No.Value
        oWMSInItem.InItemHSCode = txtInItemHSCode.Value
    End Sub

    ''' <summary>
    ''' Runs the page and object permission checks under 7500111, then loads the parent main record
    ''' using the ID saved in ViewState.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(7500111, oWMSInItem)
        PageChkPrvForm(7500111)
        '根据主项状态，锁定控件
        Dim oWMSInMain As WMSInMain
        oWMSInMain = New WMSInMain
        oWMSInMain.SetService(G_objService)
        If oWMSInMain.LoadFromDB(Me.ViewState("InMainID")) Then
            If oWMSInMain.InMainID > 0 Then
                ' A confirmed parent (ConfirmFlag = 1) locks the whole form, so its items cannot
                ' be edited.
                If oWMSInMain.ConfirmFlag = 1 Then
                    PageLockForm()
                End If
            End If
        End If
    End Sub

End Class
