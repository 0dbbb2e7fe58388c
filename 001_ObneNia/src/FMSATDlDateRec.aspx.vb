Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports WelraVio.SysGlobal
Imports DorneZo
Imports LanleTec
Imports AWFinMain
Partial Public Class FMSATDlDateRec
    Inherits WelraVio.SysPageBase

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Whole-bill service that loads each bill, takes the new departure date, saves it and then
    ''' runs shipping; both service objects need SetService before any database call.
    ''' </summary>
    Protected oOBL As New DorneZo.SvcCBWholeBill
    Protected oHBL As New DorneZo.SvcCBPartBill
    ''' <summary>
    ''' Comma-separated bill IDs from the MainKey query value, read again on every request including
    ''' postbacks, so the save handler sees the same list.
    ''' </summary>
    Public strMainKey As String
    ''' <summary>
    ''' Mode from the type query value: 1 edits whole bills, and any other value, including a
    ''' missing one, runs house-bill processing on first load.
    ''' </summary>
    Public ltype As Integer
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: This call is required by the ASP.NET Web Form Designer.
        'Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        strMainKey = G_objService.SB_MyTrim(Request("MainKey"))
        ltype = G_objService.SB_MyVal(Request("type"))
        oOBL.SetService(G_objService)
        oHBL.SetService(G_objService)
        If Not IsPostBack Then
            If Len(strMainKey) > 0 Then
                If ltype = 1 Then '操作单票运单
                    If oOBL.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strMainKey, 1, ","))) Then
                        ' Fills the date field with the bill's stored departure date, so the user
                        ' edits from the current value.
                        Me.dtATDDate.Value = oOBL.Obj_OrderBill.ATDDate
                    End If
                Else  '操作分单
                    Dim oRs As ADODB.Recordset
                    Dim strSql As String, strError As String = ""
                    Dim lngHBillID As Integer
                    ' Each ID is checked for house bill rows with ChFlag=0; finding any alerts the
                    ' user, closes the dialog and leaves Page_Load before the button captions
                    ' below are set.
                    For ii As Integer = 1 To G_objService.SB_SeperateGetCount(strMainKey, ",")
                        lngHBillID = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strMainKey, ii, ","))

                        strSql = " select HBillID from SvcHBill where OrderBillID='" & lngHBillID & "' and ChFlag=0 "
                        oRs = G_objService.DB_ExecSelectSQL(strSql, False)
                        If Not oRs.EOF Then
                            For jj As Integer = 1 To G_objService.SB_SeperateGetCount(G_objService.SB_MyTrim(oRs.Fields("HBillID").Value), ",")
                                Dim lngHoBillID = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(G_objService.SB_MyTrim(oRs.Fields("HBillID").Value), jj, ","))
                                Response.Write("<script>alert('ID=" & lngHoBillID & "请先将分单进行抽单操作！" & oHBL.ErrorMessage & "'); parent.G_DialogClose();</script>")
                            Next
                            Exit Sub
                        End If
                        ' Reached only when no such house bill row exists for the ID; failures are
                        ' gathered into strError.
                        If oHBL.Obj_HBill.OpDrawSheet(lngHBillID) = False Then
                            strError = strError & "ID=" & lngHBillID & "操作错误！" & oHBL.ErrorMessage & "<BR>"
                        End If
                    Next
                    If Len(strError) > 0 Then m_strErrorMsg = strError

                End If


            Else

            End If
        Else

        End If
        ' Caption and tooltip come from the caption table by key on every request, postbacks
        ' included.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

    End Sub
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim iFBillID As Integer
        oOBL.SetService(G_objService)
        ' Val reads only the leading number, so for "12,15" the check sees 12, and any positive
        ' first ID lets the loop run.
        If Val(strMainKey) > 0 Then
            For ii As Integer = 1 To G_objService.SB_SeperateGetCount(strMainKey, ",")
                iFBillID = Val(G_objService.SB_SeperateGetItem(strMainKey, ii, ","))
                If oOBL.LoadFromDB(iFBillID) Then
                    oOBL.Obj_OrderBill.ATDDate = dtATDDate.Value
                    ' 1900-01-01 is taken as no date; the alert ends the handler, but bills saved
                    ' in earlier iterations keep their new date.
                    If oOBL.Obj_OrderBill.ATDDate = CDate("1900-01-01") Then
                        Response.Write("<script>alert('日期不能为空!'); parent.G_DialogClose();</script>")
                        Exit Sub
                    End If
                    ' A failed save appends its message and the loop goes on to the next ID.
                    If oOBL.SaveToDB() = False Then
                        m_strErrorMsg = m_strErrorMsg & " " & oOBL.ErrorMessage
                    End If
                    If oOBL.DoShipping(iFBillID) = False Then '修改提单信息
                        m_strErrorMsg = m_strErrorMsg & " " & oOBL.ErrorMessage
                    End If
                End If
            Next
        End If
        ' Success is reported only when no save or shipping error was gathered above.
        If Len(m_strErrorMsg) = 0 Then
            Response.Write("<script>alert('Save Successfully!'); parent.G_DialogClose();</script>")
        End If
    End Sub
End Class
