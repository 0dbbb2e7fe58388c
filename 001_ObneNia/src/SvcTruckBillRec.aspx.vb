Option Strict On
Option Explicit On

Imports CalvoBex
Imports WelraVio
Imports WelraVio.AWSysEnvironment
Imports System.Web.UI.Page
Imports WelraVio.TreeViewControls
Imports System.Web.UI.WebControls
Imports System.Web
Imports CalvoBex.SysObjStatus
Imports CalvoBex.SysConst
Imports Newtonsoft.Json
Imports AWLogisticsAppInfo
Partial Public Class SvcTruckBillRec
    Inherits SysPageBase

    ''' <summary>
    ''' Saves a haulage order from the page through the one business object held in oSvcTruckBill. A
    ''' positive key means an existing order, which is reloaded, overlaid with page values and
    ''' written back. A new order is written directly, then the page is reinitialised with its new
    ''' ID. Failures set m_strErrorMsg and do not throw.
    ''' </summary>
    Dim oSvcTruckBill As New AWSvcMain.SvcTruckBill    ' 定义业务对象

#Region "自动生成的对象和事件"

    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oSvcTruckBill to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oSvcTruckBill.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oSvcTruckBill.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oSvcTruckBill.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub

#End Region

#Region "Event = Page_Load 页面加载"

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Dim bResult As Boolean

        If m_lKeyID > 0 Then
            bResult = oSvcTruckBill.LoadFromDB(m_lKeyID)
            If bResult Then
                ' Copying the page values after LoadFromDB lays them over the stored record
                ' instead of letting the load replace them.
                Call SaveToObj()
                bResult = oSvcTruckBill.SaveToDBTMS()
                If bResult Then
                    ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.EditCancel
                Else
                    ' ObjStatus goes into the message so a failed update shows the state the
                    ' object was in.
                    m_strErrorMsg = "objStatus=" + Convert.ToString(oSvcTruckBill.ObjStatus) + "Save Data Error!" + oSvcTruckBill.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" + oSvcTruckBill.ErrorMessage + "Key=" & m_lKeyID
            End If
        Else
            Call SaveToObj()
            bResult = oSvcTruckBill.SaveToDBTMS()
            If bResult Then
                ' A new order's TruckBillID is only read after SaveToDBTMS succeeds, so the page
                ' is reinitialised with the saved key.
                Call PageAfterSaveInit(CStr(oSvcTruckBill.TruckBillID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" + oSvcTruckBill.ErrorMessage
            End If
        End If
    End Sub

#End Region

#Region "Function = ShowFrObj 在界面上显示数据信息"

    '1. 用对象数据显示到WEB上 
    Private Sub ShowFrObj()
    End Sub

#End Region

#Region "Function - SaveToObj 将界面上的值缓存到对象中"

    '2. 将WEB界面值填充到逻辑业务对象中
    Private Sub SaveToObj()

    End Sub

#End Region

#Region "Function - PrvCheck 检查对象权限是否能浏览"

    Private Sub PrvCheck()
        Call PageChkPrvObject(0, oSvcTruckBill)
    End Sub

#End Region
End Class
