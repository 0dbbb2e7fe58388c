Imports CalvoBex.SysConst
Imports ADODB
Imports WelraVio
Imports AWSvcMain
Imports Fennoza.AWTruckMain

Partial Public Class TMSMTWorkBinRec
    Inherits SysPageBase
    ''' <summary>
    ''' Key of the record being edited. An empty value makes the save button insert a new type
    ''' instead of reloading and updating an existing one.
    ''' </summary>
    Public strKey As String

    ''' <summary>
    ''' Header business object. ShowFrObj copies it to the form and SaveToObj copies the form back,
    ''' so both must list the same fields.
    ''' </summary>
    Public oContainertype As New AWSvcMain.MTContainerType
    ''' <summary>
    ''' Holds one material-to-container row, which SaveEditGridData fills from a single grid row
    ''' before saving.
    ''' </summary>
    Public oTsMatContainer As New TsMatContainer

    ''' <summary>
    ''' Wires Page_Load to the Load event by hand, since no Handles clause is used for it.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Reads the container type code from MainKey (empty for a new type). The first request shows the
    ''' stored type and its material rows; a postback leaves the posted values for the save.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oContainertype.SetService(G_objService)
        oTsMatContainer.SetService(G_objService)
        strKey = G_objService.SB_MyTrim(Request("MainKey"))
        If Not IsPostBack Then
            If strKey.Length > 0 Then
                If oContainertype.LoadFromDB(strKey) Then
                    txtContainerTypeNo.Locked = True
                Else
                    m_strErrorMsg = "Load Data Error!" & oContainertype.ErrorMessage
                End If
            End If
            ' A new type shows the blank object too, so the number boxes post 0 rather than empty.
            Call ShowFrObj()
            Call ShowEditGridData()
            Call PrvCheck()
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    ''' <summary>
    ''' An edit reloads the stored record first, so SaveToObj overwrites the loaded fields before
    ''' SaveToDB. The material grid is saved only after the header save succeeds, and any failure
    ''' leaves its text in m_strErrorMsg.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        If strKey.Length > 0 Then
            If oContainertype.LoadFromDB(strKey) Then
                Call SaveToObj()

                If oContainertype.SaveToDB Then
                    Call SaveEditGridData()
                    ' Records the persisted state in ViewState so it survives the postback.
                    ViewState("VS_ObjStatus") = SysObjStatusConstants.objPersisted
                Else
                    m_strErrorMsg = "objStatus=" & CStr(oContainertype.ObjStatus) & "Save Data Error!" & oContainertype.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oContainertype.ErrorMessage & "Key=" & Convert.ToString(strKey)
            End If
        Else
            ' New records get ConInnerType 2 before the form is copied. SaveToObj never sets that
            ' field, so the value reaches SaveToDB unchanged.
            oContainertype.ConInnerType = 2
            Call SaveToObj()
            If oContainertype.SaveToDB Then
                ' After an insert the page is reinitialised with the new ContainerTypeNo, and the
                ' code box is locked so the key stays fixed on later saves.
                Call PageAfterSaveInit(oContainertype.ContainerTypeNo, "", 0)
                txtContainerTypeNo.Locked = True
            Else
                m_strErrorMsg = "Save Data Error!" & oContainertype.ErrorMessage
            End If

        End If
    End Sub

    ''' <summary>
    ''' Copies every header field of oContainertype into its control, so it is only meaningful after
    ''' the object has been loaded.
    ''' </summary>
    Private Sub ShowFrObj()
        txtContainerTypeNo.Value = oContainertype.ContainerTypeNo
        txtRemberCode.Value = oContainertype.RemberCode
        ctValidFlag.Value = oContainertype.ValidFlag
        txtContainerTypeNameC.Value = oContainertype.ContainerTypeNameC
        txtStandarCode.Value = oContainertype.StandarCode
        nmConCapacity.Value = oContainertype.ConCapacity
        nmConMaxWT.Value = oContainertype.ConMaxWT
        nmConWeight.Value = oContainertype.ConWeight
        nmConLength.Value = oContainertype.ConLength
        nmConWidth.Value = oContainertype.ConWidth
        nmConHeight.Value = oContainertype.ConHeight
        txtOuterLen.Value = oContainertype.OuterLen
        txtOuterWid.Value = oContainertype.OuterWid
        txtOuterHei.Value = oContainertype.OuterHei
        txtNote.Value = oContainertype.Note
        mtFatherNo.Value = oContainertype.FatherNo

    End Sub
    ''' <summary>
    ''' Reverse of ShowFrObj. It must run before SaveToDB, because SaveToDB writes whatever the
    ''' object currently holds.
    ''' </summary>
    Private Sub SaveToObj()
        oContainertype.ContainerTypeNo = txtContainerTypeNo.Value
        oContainertype.RemberCode = txtRemberCode.Value
        oContainertype.ValidFlag = ctValidFlag.Value
        oContainertype.ContainerTypeNameC = txtContainerTypeNameC.Value
        oContainertype.StandarCode = txtStandarCode.Value
        oContainertype.ConCapacity = nmConCapacity.Value
        oContainertype.ConMaxWT = nmConMaxWT.Value
        oContainertype.ConWeight = nmConWeight.Value
        oContainertype.ConLength = nmConLength.Value
        oContainertype.ConWidth = nmConWidth.Value
        oContainertype.ConHeight = nmConHeight.Value
        oContainertype.OuterLen = txtOuterLen.Value
        oContainertype.OuterWid = txtOuterWid.Value
        oContainertype.OuterHei = txtOuterHei.Value
        oContainertype.Note = txtNote.Value
        oContainertype.FatherNo = mtFatherNo.Value

    End Sub

    ''' <summary>
    ''' Fills the grid with the TsMatContainer rows whose ContainerTypeNo equals strKey, then
    ''' appends one blank row for entry.
    ''' </summary>
    Private Sub ShowEditGridData()

        Dim strSQL As String
        Dim rcsConChange As ADODB.Recordset

        ' Doubling single quotes keeps strKey inside the SQL literal, so a key of A'B is sent as
        ' A''B.
        strSQL = "SELECT  *  FROM   TsMatContainer" & " WHERE ContainerTypeNo ='" & Replace(strKey, "'", "''") & "'"
        rcsConChange = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rcsConChange.EOF = False Then
            ' MoveLast before reading RecordCount makes the count available, and MoveFirst then
            ' rewinds. With 3 rows, grid rows 0 to 2 are filled and AddRow leaves row 3 blank.
            rcsConChange.MoveLast()
            Dim cnt As Integer = rcsConChange.RecordCount

            rcsConChange.MoveFirst()
            For i As Integer = 0 To cnt - 1

                CtlGridEdit1.AddRow()
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("MaterialNo")) = G_objService.SB_MyTrim(rcsConChange.Fields("MaterialNo").Value)
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("ConQty")) = G_objService.SB_MyVal(rcsConChange.Fields("ConQty").Value)
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("ContainerTypeNo")) = G_objService.SB_MyTrim(rcsConChange.Fields("ContainerTypeNo").Value)
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("ValidFlag")) = G_objService.SB_MyVal(rcsConChange.Fields("ValidFlag").Value)
                CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("ConditionType")) = G_objService.SB_MyVal(rcsConChange.Fields("ConditionType").Value)
                rcsConChange.MoveNext()

            Next
            CtlGridEdit1.AddRow()
        Else
            ' With no matching rows, the grid shows a single new row.
            CtlGridEdit1.NewRowCount = 1
        End If
    End Sub
    Private Sub SaveEditGridData()
        ' Only the last grid row is read, which is the blank row appended at load or after the
        ' previous save. Earlier rows are not written here.
        Dim gridRowIdx As Integer = CtlGridEdit1.Rows - 1
        ' Each value is copied only when the grid has that column, because CvtColNameToIdx gives a
        ' negative index otherwise.
        If CtlGridEdit1.CvtColNameToIdx("MaterialNo") >= 0 Then oTsMatContainer.MaterialNo = G_objService.SB_MyTrim(CtlGridEdit1.CellData(gridRowIdx, CtlGridEdit1.CvtColNameToIdx("MaterialNo")))

        If CtlGridEdit1.CvtColNameToIdx("ConQty") >= 0 Then oTsMatContainer.ConQty = G_objService.SB_MyVal(CtlGridEdit1.CellData(gridRowIdx, CtlGridEdit1.CvtColNameToIdx("ConQty")))

        If CtlGridEdit1.CvtColNameToIdx("ContainerTypeNo") >= 0 Then oTsMatContainer.ContainerTypeNo = G_objService.SB_MyTrim(CtlGridEdit1.CellData(gridRowIdx, CtlGridEdit1.CvtColNameToIdx("ContainerTypeNo")))

        If CtlGridEdit1.CvtColNameToIdx("ValidFlag") >= 0 Then oTsMatContainer.ValidFlag = CtlGridEdit1.CellData(gridRowIdx, CtlGridEdit1.CvtColNameToIdx("ValidFlag"))

        If CtlGridEdit1.CvtColNameToIdx("ConditionType") >= 0 Then oTsMatContainer.ConditionType = CtlGridEdit1.CellData(gridRowIdx, CtlGridEdit1.CvtColNameToIdx("ConditionType"))

        ' Every saved row is stamped with the current time and the person number read from
        ' parameter 101.
        oTsMatContainer.MakingDate = Now()
        oTsMatContainer.MakingPersonNo = G_objService.LG_GetParaStr(101)


        ' A row is saved only when its ContainerTypeNo cell is non-empty. A fresh row is then
        ' added so the next save reads a new last row.
        If CtlGridEdit1.CellData(gridRowIdx, CtlGridEdit1.CvtColNameToIdx("ContainerTypeNo")).ToString.Length > 0 Then
            If oTsMatContainer.SaveToDB() Then
                CtlGridEdit1.AddRow()
            Else
                m_strErrorMsg = "Save Grid Data Error!"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the page permission checks on the container object and then on the form, both with
    ''' argument 0.
    ''' </summary>
    Private Sub PrvCheck()
        Call PageChkPrvObject(0, oContainertype)
        Call PageChkPrvForm(0)

    End Sub

End Class
