Imports ADODB
Imports WelraVio
Imports CalvoBex.SysConst
Imports Fennoza.SysInterface
Imports Fennoza.AWSysPrevlige
''' <summary>
''' Edits one SysPrvAllDetail row, chosen by the MainKey request value, and pushes the change to
''' linked permission details. On first load it fills the relation type and value from that row. It
''' keeps the row's PreviligeID in view state, because page fields are rebuilt on each request and
''' only view state carries the value to the postback. Saving updates the row and copies the same
''' settings to the linked SysPreviligeDetail rows. It then rebuilds the form index list for that
''' PreviligeID through SysPrvAllDetail.MakeAllPrvstrFormIdxs.
''' </summary>
Public Class SysUserGroupOtherSetRec
    Inherits SysPageBase
    Private Sub InitializeComponent()

    End Sub

    Protected WithEvents cRelationType As CustomControls.CtlConst
    Protected WithEvents txtMyValue As CustomControls.CtlText
    ''' <summary>
    ''' Read from MainKey on every request, postbacks included, so the save handler can use it
    ''' without view state.
    ''' </summary>
    Private lPrvAllDetailID As Integer
    Public lPreviligeID As Integer
    Public lPrvAllItemID As Integer
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        lPrvAllDetailID = G_objService.SB_MyVal(Request.Item("MainKey"))
        If IsPostBack = False Then

            If m_lKeyID > 0 Then
                Dim objRst As Recordset
                Dim strSQL As String
                strSQL = "SELECT * FROM SysPrvAllDetail WHERE PrvAllDetailID=" & lPrvAllDetailID
                objRst = G_objService.DB_ExecSelectSQL(strSQL, False)

                Me.cRelationType.Value = G_objService.SB_MyVal(objRst.Fields("RelationType").Value)
                Me.txtMyValue.Value = G_objService.SB_MyTrim(objRst.Fields("MyValue").Value)
                lPreviligeID = G_objService.SB_MyVal(objRst.Fields("PreviligeID").Value)
                If lPreviligeID > 0 Then
                    Me.ViewState("PreviligeID") = lPreviligeID
                End If
                lPrvAllItemID = G_objService.SB_MyVal(objRst.Fields("PrvAllItemID").Value)
                If lPrvAllItemID > 0 Then
                    Me.ViewState("PreviligeID") = lPreviligeID
                End If
                objRst.Close()

            Else

            End If

        Else


        End If
        ' The button caption and tooltip are looked up by caption number on every request,
        ' postbacks included.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim strSQL As String
        Dim lRelationType As Integer = G_objService.SB_MyVal(Me.cRelationType.Value)
        ' An empty value leaves MyValue untouched and only RelationType changes; otherwise
        ' apostrophes are doubled for the SQL literal, so O'Neil is written as O''Neil.
        If Me.txtMyValue.Value = "" Then
            strSQL = "Update SysPrvAllDetail Set RelationType=" & lRelationType & " WHERE PrvAllDetailID=" & lPrvAllDetailID
        Else
            strSQL = "Update SysPrvAllDetail Set RelationType=" & lRelationType & ",MyValue='" & Replace(Me.txtMyValue.Value, "'", "''") & "' WHERE PrvAllDetailID=" & lPrvAllDetailID
        End If
        ' Propagation and the index rebuild run only when the row update reports success.
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            If Me.txtMyValue.Value = "" Then
                Dim strTemp As String
                ' Copies RelationType to every SysPreviligeDetail whose PrvDetailID matches a
                ' PrvOutID listed under this detail in SysPrvAllDetailSub, limited to the
                ' PreviligeID kept in view state; the result of this update is not checked.
                strTemp = "Update SysPreviligeDetail Set RelationType=" & lRelationType
                strTemp = strTemp & " from SysPreviligeDetail,SysPrvAllDetailSub,SysPrvAllDetail WHERE SysPrvAllDetail.PrvAllDetailID=SysPrvAllDetailSub.PrvAllDetailID and SysPreviligeDetail.PrvDetailID=SysPrvAllDetailSub.PrvOutID and SysPreviligeDetail.PreviligeID=" & Me.ViewState("PreviligeID") & " and SysPrvAllDetailSub.PrvAllDetailID=" & lPrvAllDetailID
                G_objService.DB_ExecUpdateSQL(strTemp, False)
            Else
                ' Same propagation as above, also copying MyValue with the same apostrophe
                ' doubling.
                Dim strTemp As String
                strTemp = "Update SysPreviligeDetail Set RelationType=" & lRelationType
                strTemp = strTemp & ",MyValue='" & Replace(Me.txtMyValue.Value, "'", "''") & "'"
                strTemp = strTemp & " from SysPreviligeDetail,SysPrvAllDetailSub,SysPrvAllDetail WHERE SysPrvAllDetail.PrvAllDetailID=SysPrvAllDetailSub.PrvAllDetailID and SysPreviligeDetail.PrvDetailID=SysPrvAllDetailSub.PrvOutID and SysPreviligeDetail.PreviligeID=" & Me.ViewState("PreviligeID") & " and SysPrvAllDetailSub.PrvAllDetailID=" & lPrvAllDetailID
                G_objService.DB_ExecUpdateSQL(strTemp, False)
            End If

            Dim objDB As Fennoza.AWSysPrevlige.SysPrvAllDetail
            objDB = New Fennoza.AWSysPrevlige.SysPrvAllDetail
            objDB.SetService(G_objService)
            Dim stronets As String = ""
            Dim objRst As Recordset
            ' Collects FormListIndex and ItemType of the valid sub items of type 0 or 1 for this
            ' PreviligeID, ordered by FormListIndex, which fixes the order of pairs in the list.
            objRst = G_objService.DB_ExecSelectSQL("Select FormListIndex,ItemType from SysPrvAllDetail,SysPrvAllItem,SysPrvAllItemSub Where SysPrvAllDetail.PrvAllItemID=SysPrvAllItem.PrvAllItemID and SysPrvAllItem.PrvAllItemID=SysPrvAllItemSub.PrvAllItemID And SysPrvAllItemSub.SubValidFlag=1 And (ItemType=0 Or ItemType=1) And PreviligeID=" & Me.ViewState("PreviligeID") & " Order By FormListIndex", False)
            While Not objRst.EOF
                ' Each row adds an index,type pair followed by a comma: rows (3,0) and (5,1) give
                ' 3,0,5,1, plus a trailing comma.
                stronets = stronets & G_objService.SB_MyTrim(objRst.Fields("FormListIndex").Value) & "," & G_objService.SB_MyTrim(objRst.Fields("ItemType").Value) & ","
                objRst.MoveNext()
            End While
            objRst.Close()
            If stronets.Length > 0 Then
                ' Drops the trailing comma; when no rows are found the rebuild is skipped
                ' entirely.
                stronets = Microsoft.VisualBasic.Left(stronets, stronets.Length - 1)
                objDB.MakeAllPrvstrFormIdxs(stronets, Me.ViewState("PreviligeID"))
            End If
        End If
        ' The message is set whether or not the update succeeded.
        Me.m_strErrorMsg = G_objService.DB_GetFieldCaption(50261600)
    End Sub
End Class
