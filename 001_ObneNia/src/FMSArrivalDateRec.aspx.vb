Imports DorneZo

''' <summary>
''' Records the actual arrival date on every master bill listed in the comma-separated MainKey.
''' </summary>
Public Class FMSArrivalDateRec
    Inherits WelraVio.SysPageBase
    Private designerPlaceholderDeclaration As System.Object
    Protected oOBL As New SvcCBWholeBill
    Protected oHBL As New SvcCBPartBill

    Public strMainKey As String
    ''' <summary>
    ''' A type of 1 skips the house bill check on first display.
    ''' </summary>
    Public ltype As Integer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        strMainKey = G_objService.SB_MyTrim(Request("MainKey"))
        ltype = G_objService.SB_MyVal(Request("type"))
        Dim i As Integer
        ' Both bill objects need the service before any LoadFromDB call, and a new page instance
        ' is created on every request.
        oOBL.SetService(G_objService)
        oHBL.SetService(G_objService)
        If Not IsPostBack Then
            If Strings.Len(strMainKey) > 0 Then
                ' Only item 0 of the list is loaded to decide the air or sea type.
                oOBL.LoadFromDB(G_objService.SB_SeperateGetItem(strMainKey, 0, ","))
                If ltype = 1 Then
                Else
                    If oOBL.Obj_OrderBill.AirSeaType = 0 Then

                        ' For sea bills (AirSeaType 0), each item from position 1 up to the count
                        ' is checked for house bills with ChFlag 0 that belong to it.
                        For i = 1 To G_objService.SB_SeperateGetCount(strMainKey, ",")

                            Dim lHBLID As Integer = G_objService.SB_SeperateGetItem(strMainKey, i, ",")

                            Dim OHBLrs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(" select HBillID from SvcHBill where OrderBillID='" & lHBLID & "' and ChFlag=0 ", False)
                            If OHBLrs.EOF = False Then
                                ' The first house bill found shows its ID in an alert and closes
                                ' the dialog. Exit Sub then leaves Page_Load, so the button
                                ' caption lines below are skipped.
                                For k = 1 To G_objService.SB_SeperateGetCount(G_objService.SB_MyTrim(OHBLrs.Fields("HBillID").Value), ",")
                                    Dim HBLID As Integer = G_objService.SB_SeperateGetItem(G_objService.SB_MyTrim(OHBLrs.Fields("HBillID").Value), k, ",")
                                    Response.Write("<script>alert('ID=" & HBLID & "请先将分单进行抽单操作！" & oHBL.ErrorMessage & "'); parent.G_DialogClose();</script>")
                                    OHBLrs.Close()
                                    Exit Sub
                                Next
                            End If
                            OHBLrs.Close()

                        Next
                    End If
                End If

            Else
            End If
        Else
        End If


        ' The button caption and tooltip are both read from the caption table by their numbers.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    ''' <summary>
    ''' For each listed ID, loads the master bill, sets ATADate from the date picker and saves it.
    ''' Save errors are appended to m_strErrorMsg.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim i As Integer
        Dim lOBLID As Integer
        Dim nn As Integer
        oOBL.SetService(G_objService)

        If Strings.Len(strMainKey) > 0 Then
            For i = 1 To G_objService.SB_SeperateGetCount(strMainKey, ",")
                ' Val turns the item into a number, and text that is not numeric gives 0.
                lOBLID = Val(G_objService.SB_SeperateGetItem(strMainKey, i, ","))

                If oOBL.LoadFromDB(lOBLID) Then

                    oOBL.Obj_OrderBill.ATADate = dtATADate.Value

                    If oOBL.SaveToDB() = False Then
                        m_strErrorMsg = m_strErrorMsg & " " & oOBL.ErrorMessage
                    End If
                End If

                ' ArrivalChk runs for every ID, even when LoadFromDB failed. Its error replaces
                ' m_strErrorMsg instead of being appended to it.
                If oOBL.ArrivalChk(lOBLID) = False Then
                    m_strErrorMsg = oOBL.ErrorMessage
                End If
            Next
        Else
        End If


        ' After the loop, the collected error is shown if there is one; otherwise the success message.
        If Strings.Len(m_strErrorMsg) > 0 Then
            Response.Write("<script>alert('" & Replace(m_strErrorMsg, "'", "\'") & "');</script>")
        Else
            Response.Write("<script>alert('Save Successfully!'); parent.G_DialogClose();</script>")
        End If
    End Sub
End Class
