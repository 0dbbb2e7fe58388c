' Shows and saves a single pallet record in a web form. Page_Load binds the TrkPallet object to
' the service and order. On the first request it either loads the record named by m_lKeyID or
' starts a new one, then copies it into the controls through ShowFrObj. On save the record is
' reloaded, overwritten from the controls by SaveToObj and written back, so ShowFrObj and
' SaveToObj must list the same fields in both directions.
Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports ADODB
Imports Newtonsoft.Json
Imports ObneNia.AWConst
Imports WelraVio

Imports Fennoza.AWBaseClass.CtlBase
Imports Fennoza.AWBaseClass.WebSvrBase
Imports Fennoza.AWTruckMain

Public Class TMSPalletRec
    Inherits SysPageBase
    ''' <summary>
    ''' Built fresh on each request and not carried across a postback, which is why the save handler
    ''' reloads the record before writing.
    ''' </summary>
    Public oPallet As New TrkPallet
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oPallet.SetService(G_objService)
        ' Set on every request, postbacks included, and Page_Load runs before the click handler,
        ' so a new pallet saved by BtnSave already carries the order ID from the query string.
        oPallet.OrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))

        If Not IsPostBack Then '第一次打开的时候。
            If m_lKeyID > 0 Then
                '根据主键调用库里的Load方法。
                If oPallet.LoadFromDB(m_lKeyID) = True Then '读取数据
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oPallet.ErrorMessage
                End If
            Else
                ' A key of zero or less means a new record; only the making date gets a default.
                oPallet.MakingDate = Now() '新建
                ShowFrObj()
            End If
        Else '回发代码

        End If
        ' Runs on postbacks too, but the record is loaded only on the first request, so on a
        ' postback the tab gets whatever pallet ID the unloaded object holds.
        ctlTab1.FormPageIndex =30011
        ctlTab1.TabPara(0) = oPallet.TrkPalletID
        ctlTab1.TabPara(1) = oPallet.OrderBillID
        m_lInputChkIdx =40010
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' Reloading first means any properties SaveToObj does not set keep their stored values
        ' when the form fields are copied over them.
        If m_lKeyID > 0 Then
            '根据主键调用库里的Load方法。
            If oPallet.LoadFromDB(m_lKeyID) = True Then '读取数据
                SaveToObj()
                If oPallet.SaveToDB() = True Then
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.OSTAT_FROMDB
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oPallet.ObjStatus) & "Save Data Error!" & oPallet.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oPallet.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            SaveToObj()
            If oPallet.SaveToDB() = True Then
                ' A new record gets its ID from SaveToDB, and that ID is passed on to
                ' PageAfterSaveInit.
                PageAfterSaveInit(CStr(oPallet.TrkPalletID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oPallet.ErrorMessage
            End If
        End If

    End Sub

    Private Sub ShowFrObj()
        txtPalletFlowCode.Value = oPallet.PalletFlowCode
        txtPalletBarCode.Value = oPallet.PalletBarCode
        txtPalletCode.Value = oPallet.PalletCode
        txtLocationNo.Value = oPallet.LocationNo
        nmPalletPcsQty.Value = oPallet.PalletPcsQty
        txtPalletCargoNames.Value = oPallet.PalletCargoNames
        dtMakingDate.Value = oPallet.MakingDate
        mtMakingPersonNo.Value = oPallet.MakingPersonNo
        nmPalletWTQty.Value = oPallet.PalletWTQty
        ctCheckFlag.Value = oPallet.CheckFlag
        dtCheckDate.Value = oPallet.CheckDate
        mtCheckPersonNo.Value = oPallet.CheckPersonNo
        nmPalletVolQty.Value = oPallet.PalletVolQty
        ctOverFlag.Value = oPallet.OverFlag
        dtOverDate.Value = oPallet.OverDate
        mtOverPersonNo.Value = oPallet.OverPersonNo
    End Sub

    Private Sub SaveToObj()
        oPallet.PalletFlowCode = txtPalletFlowCode.Value
        oPallet.PalletBarCode = txtPalletBarCode.Value
        oPallet.PalletCode = txtPalletCode.Value
        oPallet.LocationNo = txtLocationNo.Value
        oPallet.PalletPcsQty = nmPalletPcsQty.Value
        oPallet.PalletCargoNames = txtPalletCargoNames.Value
        oPallet.MakingDate = dtMakingDate.Value
        oPallet.MakingPersonNo = mtMakingPersonNo.Value
        oPallet.PalletWTQty = nmPalletWTQty.Value
        oPallet.CheckFlag = ctCheckFlag.Value
        oPallet.CheckDate = dtCheckDate.Value
        oPallet.CheckPersonNo = mtCheckPersonNo.Value
        oPallet.PalletVolQty = nmPalletVolQty.Value
        oPallet.OverFlag = ctOverFlag.Value
        oPallet.OverDate = dtOverDate.Value
        oPallet.OverPersonNo = mtOverPersonNo.Value
    End Sub

End Class
