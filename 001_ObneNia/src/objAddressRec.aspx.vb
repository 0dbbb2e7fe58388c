Imports System.Web.UI

Imports CalvoBex
Imports AWSvcMain


Partial Public Class TsObjAddressRec
    Inherits WelraVio.SysPageBase          '//该处必须设置，其它继承方式不灵

    '''<summary>
    '''mtLatestPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtLatestPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtLatestDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtLatestDate As Global.WelraVio.CustomControls.CtlDate

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置用户代码以初始化页面
        InitializeComponent()
    End Sub


#End Region
    ''' <summary>
    ''' Set on every request from the ObjNo request value; it goes into ViewState on first load and
    ''' is the ObjectNo of a new record.
    ''' </summary>
    Private strObjNo As String  '//ObjectNo or GroupNo
    ''' <summary>
    ''' When above 0 on a new record, that stored address is loaded as the starting values for the
    ''' form.
    ''' </summary>
    Private lObjAddressID As Integer = 0            '//如果已有latest，则根据ID打开
    ''' <summary>
    ''' A fresh object is built on each request, so Page_Load and the save handler both call
    ''' SetService before loading or saving it.
    ''' </summary>
    Public oTsObjAddress As New TsObjAddress

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        strObjNo = G_objService.SB_MyTrim(Request("ObjNo"))
        lObjAddressID = CInt(G_objService.SB_MyVal(Request("ObjAddressID")))
        If Not IsPostBack Then
            '//初始化窗体，首先传入参数在ViewState中验明正身
            ViewState("VS_MyKey") = strObjNo
            oTsObjAddress.SetService(G_objService)
            ' m_lKeyID above 0 means an existing record is being edited: load it by that ID and
            ' show it; otherwise a new record is prepared.
            If m_lKeyID > 0 Then  '//SysPageBase中定义，初始为0
                '    '//Key<>0就没有有效的保存，需要load
                If oTsObjAddress.LoadFromDB(m_lKeyID) = True Then
                    ShowFrObj()
                Else
                    ' The load error is both kept in m_strErrorMsg and written straight into the
                    ' response.
                    m_strErrorMsg = "Load Data Error!" & oTsObjAddress.ErrorMessage
                    Response.Write(oTsObjAddress.ErrorMessage)
                End If
            Else
                oTsObjAddress.ValidFlag = 1
                oTsObjAddress.ObjectNo = strObjNo
                ' Loading happens after the defaults are set, and the making date and person are
                ' set afterwards, so the form shows today and the current user.
                If lObjAddressID > 0 Then
                    oTsObjAddress.LoadFromDB(lObjAddressID)
                End If
                oTsObjAddress.MakingDate = Today
                oTsObjAddress.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()
                ' Set after ShowFrObj, so the form always opens with address type 3 whatever the
                ' loaded values were; contact, phone and mobile are locked.
                ctAddressType.Value = 3
                mtAddressContact.Locked = True
                txtAddressTel.Locked = True
                txtAddressMobile.Locked = True

            End If

        Else
        End If
        ' These settings run on postbacks as well as on first load.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        '    '//设置编辑检测，模号BaseNo+0~999，10进制+前缀1即可
        m_lInputChkIdx = 45894
        mtCityNo.SelPara = "CityNo"
        mtProvinceNo.SelPara = "ProvinceNo"
        mtAreaNo.SelPara = "AreaNo"
        mtObjectNo.SelPara = "ObjectNo"
        mtAddressContact.SelPara = "AddressContact"
        ' Limits the contact picker to contacts of this address; for a new record the key is 0.
        mtAddressContact.AttSQL = " And TsObjAddressContact.TsObjAddressID=" & m_lKeyID
        CtlTabExt1.FormPageIndex = 8000000  '//8000000~
        CtlTabExt1.TabPara(0) = m_lKeyID
        '    '//只读权限检测
        PrvCheck()

    End Sub


    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        oTsObjAddress.SetService(G_objService)
        ' Editing reloads the stored record before copying the form values, so only the fields
        ' SaveToObj sets are changed.
        If m_lKeyID > 0 Then  '//
            '//Key<>0才需要load，新增就不需要load
            If oTsObjAddress.LoadFromDB(m_lKeyID) Then
                SaveToObj()
                If oTsObjAddress.SaveToDB() Then
                    ' Existing records pass 1 to PageAfterSaveInit and new ones pass 0.
                    ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.C_SysObjStatusUpdateSavedBase
                    '    '//设置按钮状态，无效
                    PageAfterSaveInit(oTsObjAddress.ObjAddressID, "", 1)
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oTsObjAddress.ObjStatus) & _
                        "Save Data Error!" & oTsObjAddress.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oTsObjAddress.ErrorMessage _
                & "Key=" & m_lKeyID
            End If
        Else
            ' A new record is checked for duplicates on object, name, type and other note. ISNULL
            ' makes a stored NULL match empty input, so an empty note matches a row whose note is
            ' NULL.
            SaveToObj()
            Dim sql As String
            sql = "select * from TsObjAddress where ISNULL(ObjectNo,'')='" & Replace(mtObjectNo.Value, "'", "''") & "' and ISNULL(AddressName,'')='" & Replace(txtAddressName.Value, "'", "''") & "' and  ISNULL (AddressType,'')='" & Replace(Convert.ToString(ctAddressType.Value), "'", "''") & "' and ISNULL (OtherNote ,'')='" & Replace(txtOtherNote.Value, "'", "''") & "'"
            G_objService.Sys_WriteDebug("", sql)
            Dim dt As DataTable
            dt = G_objService.DB_ExecSelectSQLTable(sql, False)
            If dt.Rows.Count = 0 Then
                If oTsObjAddress.SaveToDB() Then
                    PageAfterSaveInit(oTsObjAddress.ObjAddressID, "", 0)
                Else
                    m_strErrorMsg = "Save Data Error!" & oTsObjAddress.ErrorMessage
                End If
            Else
                ' When a match exists, the alert is written and the handler returns without
                ' saving.
                Response.Write("<script>alert('" & "操作失败，插入数据已存在！" & "')</script>")
                Return

            End If

        End If

    End Sub
    ''' <summary>
    ''' Copies the record into the controls. SaveToObj does the reverse with the same field list, so
    ''' a field added to one should be added to the other.
    ''' </summary>
    Private Sub ShowFrObj()
        mtObjectNo.Value = oTsObjAddress.ObjectNo
        txtDeliverAddress.Value = oTsObjAddress.DeliverAddress
        ctAddressType.Value = oTsObjAddress.AddressType
        ctValidFlag.Value = oTsObjAddress.ValidFlag
        txtAddressTel.Value = oTsObjAddress.AddressTel
        txtAddressMobile.Value = oTsObjAddress.AddressMobile
        txtAddressName.Value = oTsObjAddress.AddressName
        mtAddressContact.Value = oTsObjAddress.AddressContact
        mtCityNo.Value = oTsObjAddress.CityNo
        mtProvinceNo.Value = oTsObjAddress.ProvinceNo
        mtAreaNo.Value = oTsObjAddress.AreaNo
        txtReCode.Value = oTsObjAddress.RemberCode
        txtAddressDesc.Value = oTsObjAddress.AddressDesc
        mtMakingPersonNo.Value = oTsObjAddress.MakingPersonNo
        dtMakingDate.Value = oTsObjAddress.MakingDate
        txtOtherNote.Value = oTsObjAddress.OtherNote
        ctShareType.Value = oTsObjAddress.ShareType
    End Sub

    ''' <summary>
    ''' The making person and date come back from their controls, so the values set when the page
    ''' first loaded are the ones saved.
    ''' </summary>
    Private Sub SaveToObj()
        oTsObjAddress.ObjectNo = mtObjectNo.Value
        oTsObjAddress.DeliverAddress = txtDeliverAddress.Value
        oTsObjAddress.AddressType = ctAddressType.Value
        oTsObjAddress.ValidFlag = ctValidFlag.Value
        oTsObjAddress.AddressTel = txtAddressTel.Value
        oTsObjAddress.AddressMobile = txtAddressMobile.Value
        oTsObjAddress.AddressName = txtAddressName.Value
        oTsObjAddress.AddressContact = mtAddressContact.Value
        oTsObjAddress.CityNo = mtCityNo.Value
        oTsObjAddress.ProvinceNo = mtProvinceNo.Value
        oTsObjAddress.AreaNo = mtAreaNo.Value
        oTsObjAddress.RemberCode = txtReCode.Value
        oTsObjAddress.AddressDesc = txtAddressDesc.Value
        oTsObjAddress.MakingPersonNo = mtMakingPersonNo.Value
        oTsObjAddress.MakingDate = dtMakingDate.Value
        oTsObjAddress.OtherNote = txtOtherNote.Value
        oTsObjAddress.ShareType = ctShareType.Value
    End Sub
    ''' <summary>
    ''' Runs the object-level check on the record, then the form-level check, both with 0, after the
    ''' controls have been filled.
    ''' </summary>
    Private Sub PrvCheck()
        '//权限如何检查？？？用统一格式
        '    '//模块无关性，先定义格式，再做定义
        PageChkPrvObject(0, oTsObjAddress)
        PageChkPrvForm(0)
    End Sub

End Class
