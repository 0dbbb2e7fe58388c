Imports System.Web.UI.WebControls
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports CalvoBex
Imports Fennoza.AWSysPrevlige
Imports System.Web.UI.HtmlControls

''' <summary>
''' Binds the form's controls to one SysFlowNo object, copying values into it before saving and out
''' of it after loading.
''' </summary>
Public Class SysFlowNoRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Created once per page instance, so each request starts with a new object; Page_Load must
    ''' give it the service before any LoadFromDB or SaveToDB call.
    ''' </summary>
    Public oSysFlowNo As New Fennoza.AWSysPrevlige.SysFlowNo

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该调用是 Web 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    '保存/显示首页
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Page_Load runs before postback click events, so the object already has its service when
        ' BtnSave_ServerClick loads or saves.
        oSysFlowNo.SetService(G_objService)
        'show begin page
        If Not Page.IsPostBack Then
            ' A positive key means an existing record is being edited. Otherwise the form shows a
            ' new record whose SetDate is the current time and whose other values are the object's
            ' own defaults.
            If m_lKeyID > 0 Then
                nmFlowNoIndex.Locked = True '主键锁定
                ' If loading fails, the controls stay unfilled and the object's error text is kept
                ' in m_strErrorMsg and also written straight into the response.
                If (oSysFlowNo.LoadFromDB(m_lKeyID)) Then ShowFrObj() Else Me.m_strErrorMsg = "Load Data Error!" & oSysFlowNo.ErrorMessage : Response.Write(oSysFlowNo.ErrorMessage)
            Else
                oSysFlowNo.SetDate = Now
                ShowFrObj()
            End If
        Else

        End If

        ' Captions are set on every request, postbacks included, so the button text never depends
        ' on view state.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        ' On first display the object-level check sees the loaded record. On a postback it runs
        ' before the click handler has loaded anything.
        PrvCheck()
    End Sub

    ''' <summary>
    ''' Copies the ten part-order selectors into the object. From the first negative selector
    ''' onward, every slot is forced to -1, so a constant marker ends the sequence.
    ''' </summary>
    Private Sub ChickConst()
        Const FlowIndex_Const = -1 '定值标记为"-1"

        '排序
        Dim iFlowIndex1 As Integer = ctFlowIndex1.Value
        Dim iFlowIndex2 As Integer = ctFlowIndex2.Value
        Dim iFlowIndex3 As Integer = ctFlowIndex3.Value
        Dim iFlowIndex4 As Integer = ctFlowIndex4.Value
        Dim iFlowIndex5 As Integer = ctFlowIndex5.Value
        Dim iFlowIndex6 As Integer = ctFlowIndex6.Value
        Dim iFlowIndex7 As Integer = ctFlowIndex7.Value
        Dim iFlowIndex8 As Integer = ctFlowIndex8.Value
        Dim iFlowIndex9 As Integer = ctFlowIndex9.Value
        Dim iFlowIndex10 As Integer = ctFlowIndex10.Value
        Dim lsFlowIndexArr(9) As Integer
        lsFlowIndexArr(0) = iFlowIndex1
        lsFlowIndexArr(1) = iFlowIndex2
        lsFlowIndexArr(2) = iFlowIndex3
        lsFlowIndexArr(3) = iFlowIndex4
        lsFlowIndexArr(4) = iFlowIndex5
        lsFlowIndexArr(5) = iFlowIndex6
        lsFlowIndexArr(6) = iFlowIndex7
        lsFlowIndexArr(7) = iFlowIndex8
        lsFlowIndexArr(8) = iFlowIndex9
        lsFlowIndexArr(9) = iFlowIndex10
        ' Example: selectors 2, 1, -1, 3, 4, … become 2, 1, -1, -1, -1, …, so the 3 and 4 after
        ' the marker are dropped. If no selector is negative, all ten are copied unchanged.
        For i As Integer = 0 To lsFlowIndexArr.Length - 1
            If lsFlowIndexArr(i) < 0 Then
                For j As Integer = i To lsFlowIndexArr.Length - 1
                    lsFlowIndexArr(j) = FlowIndex_Const
                Next
                Exit For
            End If
        Next

        oSysFlowNo.FlowIndex1 = lsFlowIndexArr(0)
        oSysFlowNo.FlowIndex2 = lsFlowIndexArr(1)
        oSysFlowNo.FlowIndex3 = lsFlowIndexArr(2)
        oSysFlowNo.FlowIndex4 = lsFlowIndexArr(3)
        oSysFlowNo.FlowIndex5 = lsFlowIndexArr(4)
        oSysFlowNo.FlowIndex6 = lsFlowIndexArr(5)
        oSysFlowNo.FlowIndex7 = lsFlowIndexArr(6)
        oSysFlowNo.FlowIndex8 = lsFlowIndexArr(7)
        oSysFlowNo.FlowIndex9 = lsFlowIndexArr(8)
        oSysFlowNo.FlowIndex10 = lsFlowIndexArr(9)
    End Sub

    '保存单据
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim bResult As Boolean
        ' For an edit, the stored record is reloaded first and only then overwritten with the form
        ' values. The save therefore starts from the database row rather than a blank object.
        If m_lKeyID > 0 Then
            bResult = oSysFlowNo.LoadFromDB(m_lKeyID)
            If bResult Then
                SaveToObj()
                bResult = oSysFlowNo.SaveToDB()
                ' On success the view state is marked saved. On failure the message also carries
                ' ObjStatus to help trace the object's state.
                If bResult Then ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusSaved Else m_strErrorMsg = "objStatus=" & Convert.ToString(oSysFlowNo.ObjStatus) & "Save Data Error!" & oSysFlowNo.ErrorMessage
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSysFlowNo.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' The form is copied into the object first, so the duplicate check below tests the
            ' index that was entered.
            SaveToObj()
            '判断是否重复添加
            If GetBizType(oSysFlowNo.FlowNoIndex).Length > 0 Then
                Response.Write("<script>alert('该索引号已存在')</script>")
                Return
            End If
            bResult = oSysFlowNo.SaveToDB()
            If bResult Then PageAfterSaveInit("" & oSysFlowNo.FlowNoIndex, "", 0) Else m_strErrorMsg = "Save Data Error!" & oSysFlowNo.ErrorMessage
            ' The key field is locked whether or not the save succeeded.
            nmFlowNoIndex.Locked = True '主键锁定
        End If
    End Sub

    ''' <summary>
    ''' The reverse of SaveToObj: it copies every stored value, including all ten FlowIndex slots,
    ''' into the controls.
    ''' </summary>
    Private Sub ShowFrObj()
        nmFlowNoIndex.Value = oSysFlowNo.FlowNoIndex
        txtConstHead1.Value = oSysFlowNo.ConstHead1
        txtConstHead2.Value = oSysFlowNo.ConstHead2
        txtConstHead3.Value = oSysFlowNo.ConstHead3
        txtFlowNoLength.Value = oSysFlowNo.FlowNoLength
        txtDescription.Value = oSysFlowNo.Description
        ctIntervalType.Value = oSysFlowNo.IntervalType
        dtSetDate.Value = oSysFlowNo.SetDate
        ctDateFormatType.Value = oSysFlowNo.DateFormatType
        dtLatestDate.Value = oSysFlowNo.LatestDate
        nmCurrentCount.Value = oSysFlowNo.CurrentCount
        ctFlowIndex1.Value = oSysFlowNo.FlowIndex1
        ctFlowIndex2.Value = oSysFlowNo.FlowIndex2
        ctFlowIndex3.Value = oSysFlowNo.FlowIndex3
        ctFlowIndex4.Value = oSysFlowNo.FlowIndex4
        ctFlowIndex5.Value = oSysFlowNo.FlowIndex5
        ctFlowIndex6.Value = oSysFlowNo.FlowIndex6
        ctFlowIndex7.Value = oSysFlowNo.FlowIndex7
        ctValidFlag.Value = oSysFlowNo.ValidFlag
        ctFlowIndex8.Value = oSysFlowNo.FlowIndex8
        ctFlowIndex9.Value = oSysFlowNo.FlowIndex9
        ctFlowIndex10.Value = oSysFlowNo.FlowIndex10
        nmStepCount.Value = oSysFlowNo.StepCount
        ctBackFlag.Value = oSysFlowNo.BackFlag
    End Sub

    Private Sub SaveToObj()
        ' This must run here, because SaveToObj itself never assigns the FlowIndex fields;
        ' ChickConst sets them.
        Call ChickConst()
        oSysFlowNo.FlowNoIndex = nmFlowNoIndex.Value
        oSysFlowNo.ConstHead1 = txtConstHead1.Value
        oSysFlowNo.ConstHead2 = txtConstHead2.Value
        oSysFlowNo.ConstHead3 = txtConstHead3.Value
        oSysFlowNo.FlowNoLength = txtFlowNoLength.Value
        oSysFlowNo.Description = txtDescription.Value
        oSysFlowNo.IntervalType = ctIntervalType.Value
        oSysFlowNo.SetDate = dtSetDate.Value
        oSysFlowNo.DateFormatType = ctDateFormatType.Value
        oSysFlowNo.LatestDate = dtLatestDate.Value
        oSysFlowNo.CurrentCount = nmCurrentCount.Value
        oSysFlowNo.ValidFlag = ctValidFlag.Value
        oSysFlowNo.StepCount = nmStepCount.Value
        oSysFlowNo.BackFlag = ctBackFlag.Value
    End Sub


    '权限检查
    Private Sub PrvCheck()
        ' The object-level check comes first and the form-level check second, both with 0 as the
        ' first argument.
        Call PageChkPrvObject(0, oSysFlowNo)
        Call PageChkPrvForm(0)
    End Sub

    ''' <summary>
    ''' Single quotes in the index are doubled so it stays one SQL string literal. The function
    ''' returns the first column of the first matching row, or an empty string when there is none.
    ''' </summary>
    Public Function GetBizType(ByVal strFlowNoIndex As String) As String
        Dim strResult As String = ""
        Dim strSQL As String = " select FlowNoIndex " & _
         " from SysFlowNo where  FlowNoIndex='" & _
         Replace(strFlowNoIndex, "'", "''") & "'"
        Dim rsTemp As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rsTemp.EOF Then
            strResult = rsTemp.Fields(0).Value
        End If
        Return strResult
    End Function


End Class
