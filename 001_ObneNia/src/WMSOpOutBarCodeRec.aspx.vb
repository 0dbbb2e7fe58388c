''' <summary>
''' Page for barcode outbound allocation. With a key, it reloads one WMSInItemDtl record, shows its
''' barcode and saves an edited barcode. Without a key, the textbox holds many barcodes, and each
''' unused one is linked to the outbound pre-item given by OutPreItemID. The click handler splits
''' the text, looks up each barcode by SQL, and updates matching records through oWMSInItemDtl. It
''' then puts a report of missing, already-used and failed barcodes into the same textbox and locks
''' the form. The privilege check runs on every request.
''' </summary>
Public Class WMSOpOutBarCodeRec
    Inherits WelraVio.SysPageBase

    '出货预计单项目ID
    Public lOutPreItemID As Integer = -1

    ''' <summary>
    ''' One instance serves the whole page; the batch loop reloads this same object for each barcode
    ''' in turn.
    ''' </summary>
    Public oWMSInItemDtl As New Fennoza.AWWMSMain.WMSInItemDtl
    Public oOutPreItem As New Fennoza.AWWMSMain.WMSOutPreItem

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 ASP.NET Web 窗体设计器所必需的
        'Web 窗体设计器修改它。
        '不要使用代码编辑器修改它。
        InitializeComponent()

        m_bCheckLogin = True
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oWMSInItemDtl.SetService(G_objService)
        lOutPreItemID = G_objService.SB_MyVal(Request("OutPreItemID"))

        ' Only the first request fills the textbox, so a postback keeps what the user typed.
        If Not Page.IsPostBack Then
            If m_lKeyID > 0 Then

                If oWMSInItemDtl.LoadFromDB(m_lKeyID) Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oWMSInItemDtl.ErrorMessage
                    Response.Write(oWMSInItemDtl.ErrorMessage)
                    '显示加载错误信息
                End If

            Else
                '第一次打开默认显示的内容
                ShowFrObj()
            End If
        Else

        End If

        ' Runs on postbacks as well, after any load.
        PrvCheck()
    End Sub

    ''' <summary>
    ''' A positive m_lKeyID selects single-record editing; otherwise the textbox is read as a list
    ''' of barcodes to assign to lOutPreItemID.
    ''' </summary>
    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        If m_lKeyID > 0 Then
            If oWMSInItemDtl.LoadFromDB(m_lKeyID) Then
                SaveToObj()
                If oWMSInItemDtl.SaveToDB() Then
                    '保存ok，可以控制后续动作
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.VS_DBStored
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oWMSInItemDtl.ObjStatus) & _
                                    "Save Data Error!" & oWMSInItemDtl.ErrorMessage
                    '显示保存错误信息
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oWMSInItemDtl.ErrorMessage & "Key=" & m_lKeyID
                '显示加载错误信息
            End If

        Else
            oOutPreItem.SetService(G_objService)
            If oOutPreItem.LoadFromDB(lOutPreItemID) Then
                '如果没有ID值是新增，否则要Load数据
                Dim i As Integer = 0
                ' Each list starts as a single space, and the checks after the loop compare
                ' against " " to tell whether anything was appended.
                Dim str条形码上没有的 As String = " "
                Dim str条形码已经出过的 As String = " "
                Dim str条形码正常配出 As String = " "
                Dim str错误信息 As String = " "
                Dim str保存失败的 As String = " "
                ' Line breaks become commas, so pasted lines and comma lists split the same way:
                ' "A1" CRLF "B2,C3" becomes "A1,B2,C3", which gives three items.
                Dim strTempBarcode As String = Replace(txtDtlBarCode.Value, vbCrLf, ",")
                For i = 1 To G_objService.SB_SeperateGetCount(G_objService.SB_MyTrim(strTempBarcode), ",") '一定要循环的

                    Dim strTempItem As String = G_objService.SB_MyTrim(G_objService.SB_SeperateGetItem(G_objService.SB_MyTrim(strTempBarcode), i, ","))

                    ' Blank items, such as the one between two adjacent commas, are skipped.
                    If strTempItem.Length > 0 Then   'Temp中有更新的记录保存
                        ' Single quotes are doubled so the barcode stays inside the SQL string
                        ' literal.
                        Dim strSQL As String = "Select ItemDtlID,DtlBarCode,OutPreItemID,OutItemID  From WMSInItemDtl Where DtlBarCode='" & Replace(strTempItem, "'", "''") & "'"
                        Dim MyTable As ADODB.Recordset

                        MyTable = G_objService.DB_ExecSelectSQL(strSQL, False)
                        If Not MyTable.EOF Then
                            ' A barcode is assignable only when both OutPreItemID and OutItemID
                            ' are below 1; any other value puts it in the already-used list.
                            If MyTable.Fields("OutPreItemID").Value < 1 And MyTable.Fields("OutItemID").Value < 1 Then '为0证明出库单没有使用过这个配货按钮，这是第一条。
                                oWMSInItemDtl.SetService(G_objService)
                                If oWMSInItemDtl.LoadFromDB(MyTable.Fields("ItemDtlID").Value) Then
                                    oWMSInItemDtl.OutPreItemID = lOutPreItemID
                                    oWMSInItemDtl.OutPreMainID = oOutPreItem.OutPreMainID
                                    oWMSInItemDtl.DtlOutPreDate = Now()
                                    If Not oWMSInItemDtl.SaveToDB() Then
                                        str保存失败的 = str保存失败的 & vbCrLf & strTempItem
                                    End If
                                End If
                            Else
                                str条形码已经出过的 = str条形码已经出过的 & vbCrLf & strTempItem
                            End If
                        Else
                            str条形码上没有的 = str条形码上没有的 & vbCrLf & strTempItem
                        End If
                    End If

                Next

                ' When every barcode succeeds, str错误信息 stays " " and the success text is shown; in
                ' both cases the report replaces the input and the form is locked.
                If str条形码上没有的 <> " " Then str错误信息 = "不存在的条形码:" & str条形码上没有的

                If str条形码已经出过的 <> " " Then str错误信息 = str错误信息 & vbCrLf & "已出条形码:" & str条形码已经出过的

                If str保存失败的 <> " " Then str错误信息 = str错误信息 & vbCrLf & "保存失败条形码:" & str保存失败的

                If str错误信息 <> " " Then
                    txtDtlBarCode.Value = str错误信息
                    PageLockForm()
                Else
                    txtDtlBarCode.Value = "新增条形码成功!"
                    PageLockForm()
                End If

            End If
        End If

        Return


    End Sub

    Private Sub ShowFrObj()
        txtDtlBarCode.Value = oWMSInItemDtl.DtlBarCode
        Return
    End Sub

    ''' <summary>
    ''' The opposite of ShowFrObj: copies the textbox back into DtlBarCode before SaveToDB.
    ''' </summary>
    Private Sub SaveToObj()
        oWMSInItemDtl.DtlBarCode = txtDtlBarCode.Value
        Return
    End Sub

    Private Sub PrvCheck()
        PageChkPrvObject(0, oWMSInItemDtl)
        PageChkPrvForm(0)
    End Sub
End Class
