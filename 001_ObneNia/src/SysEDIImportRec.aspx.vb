''' <summary>
''' Edit page for one EDI import record; Save either updates an existing record or, for a new one,
''' reads the uploaded CSV, builds an inbound or outbound pre-order from its rows and redirects to
''' that pre-order.
''' </summary>
Public Class SysEDIImportRec
    Inherits WelraVio.SysPageBase


    ''' <summary>
    ''' A new page instance is built for every request, so this object starts empty each time and is
    ''' filled either by LoadFromDB or, on Save, from the controls through SaveToObj.
    ''' </summary>
    Public oSysEDIImport As New AWSvcMain.SysEDIImport


#Region " Web Form Designer Generated Code "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该方法调用
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bolRet As Boolean
        ' The service must be attached before any load or save call on the object below.
        oSysEDIImport.SetService(G_objService)

        ' Only the first request loads or defaults the object and fills the controls; postbacks
        ' skip this block.
        If (Not Page.IsPostBack) Then
            ' A positive key opens an existing import record; otherwise defaults are prepared for
            ' a new one.
            If (m_lKeyID > 0) Then
                'Edit data
                bolRet = oSysEDIImport.LoadFromDB(m_lKeyID, False)
                If (bolRet) Then
                    mtImportPersonNo.Value = oSysEDIImport.ImportPersonNo
                    ShowFrObj()
                Else
                    ' Keeps the message for the page and also writes the raw error to the
                    ' response.
                    m_strErrorMsg = "Load Data Error!" & oSysEDIImport.ErrorMessage
                    Response.Write(oSysEDIImport.ErrorMessage)
                End If
            Else
                'New data
                oSysEDIImport.MakingDate = Now
                oSysEDIImport.ImportDate = Now
                oSysEDIImport.MakingPersonNo = G_objService.LG_GetParaStr(ePass.ePdStaffNo)
                oSysEDIImport.ImportPersonNo = G_objService.LG_GetParaStr(ePass.ePdStaffNo)
                ' The EDI type comes from the query string; it later decides whether Save builds
                ' an inbound or outbound pre-order and which page is opened afterwards.
                oSysEDIImport.EDIType = CInt(G_objService.SB_MyVal(Request.Item("EDIType")))

                ShowFrObj()
            End If
        End If

        ' Button text and tooltip are read from the field caption table by numeric caption ID on
        ' every request, postbacks included.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008) '"显示"
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009) '"按此显示界面上的票据列表，并将返票据带回界面"

        ' Runs on every request after the controls are filled, so any lock it applies covers the
        ' values just shown.
        PrvCheck()

        ' Once the record points at a generated pre-order the form is read-only, except the file
        ' input, which is enabled again.
        If (oSysEDIImport.ImpDataID > 0) Then
            PageLockForm()
            SelectFile.Disabled = False
        End If

    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Dim strNextUrl As String
        If (m_lKeyID > 0) Then
            '   发生在Detail形式中
            If (oSysEDIImport.LoadFromDB(m_lKeyID, False)) Then
                ' Control values overwrite the freshly loaded record, and a chosen file is read
                ' and converted here too, before SaveToDB.
                SaveToObj()
                If (oSysEDIImport.SaveToDB()) Then
                    oSysEDIImport.ImportFlag = 1
                    Me.ViewState("VS_ObjStatus") = eObjStatus.eReadyStatus
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oSysEDIImport.ObjStatus) & "Save Data Error!" & oSysEDIImport.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSysEDIImport.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            '   发生在List Form中，产生一个新的明细 
            If Not IsFileValid() Then
                Exit Sub
            End If
            SaveToObj()
            If (oSysEDIImport.ImpDataID <= 0) Then
                m_strErrorMsg = "Save Data Error!" & m_strErrorMsg
                Exit Sub
            End If

            ' By this point CvtInCSV or CvtOutCSV has set ImpDataID to the new pre-order's main
            ' ID, provided at least one row matched a material.
            If (oSysEDIImport.SaveToDB()) Then
                ' Only the inbound type opens the inbound page; every other EDI type goes to the
                ' outbound page, matching the split in UplodaFile.
                If oSysEDIImport.EDIType = eEDIType.enmEDIInPre Then
                    strNextUrl = "~/WMS/WMSInPreMainUpRec.aspx?MainKey=" & oSysEDIImport.ImpDataID
                Else
                    strNextUrl = "~/WMS/WMSOutPreMainUpRec.aspx?MainKey=" & oSysEDIImport.ImpDataID
                End If
                Response.Redirect(strNextUrl)
                Response.End()
                '保存后，刷新页面，指向新的页面
                PageAfterSaveInit(Convert.ToString(oSysEDIImport.EDIImportID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oSysEDIImport.ErrorMessage
            End If

        End If

    End Sub

    ''' <summary>
    ''' Copies each object property into its control; SaveToObj does the reverse, and the two lists
    ''' must be kept in step.
    ''' </summary>
    Private Sub ShowFrObj()
        ctEDIType.Value = oSysEDIImport.EDIType
        ctEDIStatus.Value = oSysEDIImport.EDIStatus
        dtMakingDate.Value = oSysEDIImport.MakingDate
        mtMakingPersonNo.Value = oSysEDIImport.MakingPersonNo
        mtImportPersonNo.Value = oSysEDIImport.ImportPersonNo
        txtEDINote.Value = oSysEDIImport.EDINote
        ctImportFlag.Value = oSysEDIImport.ImportFlag
        dtImportDate.Value = oSysEDIImport.ImportDate
        txtImportNote.Value = oSysEDIImport.ImportNote
        txtEDIFileName.Value = oSysEDIImport.EDIFileName

    End Sub

    ''' <summary>
    ''' EDIType is read from its control before UplodaFile runs, because UplodaFile uses it to
    ''' choose the converter.
    ''' </summary>
    Private Sub SaveToObj()
        oSysEDIImport.EDIType = ctEDIType.Value
        oSysEDIImport.EDIStatus = ctEDIStatus.Value
        oSysEDIImport.MakingDate = dtMakingDate.Value
        oSysEDIImport.MakingPersonNo = mtMakingPersonNo.Value
        oSysEDIImport.EDINote = txtEDINote.Value
        oSysEDIImport.ImportDate = dtImportDate.Value
        oSysEDIImport.ImportPersonNo = mtImportPersonNo.Value
        oSysEDIImport.ImportNote = txtImportNote.Value
        oSysEDIImport.EDIFileName = txtEDIFileName.Value
        ' Only when a file was posted: the uploaded file's name replaces the typed one, and the
        ' record is flagged as imported so PrvCheck locks it on later loads.
        If UplodaFile() Then
            oSysEDIImport.ImportFlag = 1
            oSysEDIImport.EDIStatus = eEDIStatus.enmEDIImported
        End If

    End Sub

    ''' <summary>
    ''' Applies the page's permission checks to the object and the form, then locks the form when
    ''' the record is already imported, so a finished import is shown read-only.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(0, oSysEDIImport)
        PageChkPrvForm(0)
        If oSysEDIImport.EDIStatus = eEDIStatus.enmEDIImported Then
            PageLockForm()
        End If
    End Sub

    ''' <summary>
    ''' Returns False when no file was chosen, leaving EDIData untouched; otherwise stores the whole
    ''' file text and converts it.
    ''' </summary>
    Private Function UplodaFile() As Boolean
        Dim strFileName As String
        Dim objStreamR As System.IO.StreamReader
        Dim strTemp As String
        strFileName = SelectFile.PostedFile.FileName
        If strFileName.Length > 0 Then
            ' Keeps only the part after the last backslash: for "C:\edi\in.csv" the count is 3 and
            ' item 3 is "in.csv"; a bare name gives count 1 and stays as it is.
            strFileName = G_objService.SB_SeperateGetItem(strFileName, G_objService.SB_SeperateGetCount(strFileName, "\"), "\")
            ' Decodes with the system's default ANSI code page, not UTF-8, so names must be in
            ' that encoding to match MTMaterial.
            objStreamR = New System.IO.StreamReader(SelectFile.PostedFile.InputStream, System.Text.Encoding.Default)
            Try
                strTemp = objStreamR.ReadToEnd
            Finally
                objStreamR.Close()
            End Try

            oSysEDIImport.EDIData = strTemp
            oSysEDIImport.EDIFileName = strFileName
            If oSysEDIImport.EDIType = eEDIType.enmEDIInPre Then
                CvtInCSV(strTemp)
            Else
                CvtOutCSV(strTemp)
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only the name is checked: its last three characters, lowered, must be "csv", so "ORDER.CSV"
    ''' passes; the contents are not examined.
    ''' </summary>
    Private Function IsFileValid() As Boolean
        Dim strFileName As String
        strFileName = SelectFile.PostedFile.FileName
        If strFileName.Length > 0 Then
            strFileName = Trim(G_objService.SB_SeperateGetItem(strFileName, G_objService.SB_SeperateGetCount(strFileName, "\"), "\"))
            If LCase(Right(strFileName, 3)) = "csv" Then
                m_strErrorMsg = ""
                Return True
            Else
                m_strErrorMsg = "上传的文件类型必须为.CSV类型!"
                Return False
            End If
        Else
            m_strErrorMsg = "请选择上传的CSV文件!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Creates one inbound pre-order header, then one item per data row whose material name is
    ''' found; rows without a match are skipped and only reported in m_strErrorMsg.
    ''' </summary>
    Private Sub CvtInCSV(strCSV As String)
        Dim objWMSInPreMain As New Fennoza.AWWMSMain.WMSInPreMain
        Dim objWMSInPreItem As New Fennoza.AWWMSMain.WMSInPreItem
        Dim strCargo As String
        objWMSInPreMain.SetService(G_objService)
        objWMSInPreItem.SetService(G_objService)
        objWMSInPreMain.DepartmentNo = G_objService.LG_GetParaStr(ePass.ePdDeptNo)
        objWMSInPreMain.MakingDate = Now
        objWMSInPreMain.MakingPersonNo = G_objService.LG_GetParaStr(ePass.ePdStaffNo)
        objWMSInPreMain.WareHouseNo = G_objService.LG_GetParaStr(ePass.ePdCurrWarehouse)
        ' Rows are read only after the header is saved, since each item needs its InPreMainID; if
        ' the header save fails, nothing is imported and no message is set here.
        If objWMSInPreMain.SaveToDB Then
            Dim intTotalRows As Integer
            intTotalRows = G_objService.SB_SeperateGetCount(strCSV, vbCrLf)
            Dim intRowID As Integer
            ' Starts at 2 because the first line is taken as the column header row.
            For intRowID = 2 To intTotalRows
                '读取记录行
                Dim strRowCSV As String
                '将行拆分成字段
                strRowCSV = G_objService.SB_SeperateGetItem(strCSV, intRowID, vbCrLf)

                Dim intFieldsCount As Integer
                ' Splitting on double quotes makes every even-numbered piece the inside of a
                ' quoted field.
                intFieldsCount = G_objService.SB_SeperateGetCount(strRowCSV, """")
                Dim i As Integer
                '处理字段中可能存在逗号的情况
                Dim strNewRowCSV As String
                strNewRowCSV = ""
                ' Example: a,"b,c",d splits into a, / b,c / ,d; piece 2 becomes b@@@c and the
                ' rebuilt row is a,b@@@c,d, so a comma inside quotes no longer splits a field and
                ' the quotes are dropped.
                For i = 1 To intFieldsCount
                    If i Mod 2 = 0 Then
                        strNewRowCSV &= Replace(G_objService.SB_SeperateGetItem(strRowCSV, i, """"), ",", "@@@")
                    Else
                        '字符串拼接
                        strNewRowCSV &= G_objService.SB_SeperateGetItem(strRowCSV, i, """")
                    End If
                Next i
                ' Blank lines produce no item and no message.
                If (strRowCSV.Length > 0) Then

                    Dim strCargoSql As String
                    ' Column 1 must equal MaterialNameC exactly after trimming; single quotes are
                    ' doubled so a name containing them still forms valid SQL text.
                    strCargoSql = "SELECT * FROM MTMaterial where MaterialNameC='" & Replace(G_objService.SB_MyTrim(G_GetItem(G_objService, strNewRowCSV, 1, ",")), "'", "''") & "' "
                    Dim rsWMSIn As ADODB.Recordset
                    rsWMSIn = G_objService.DB_ExecSelectSQL(strCargoSql, False)
                    If (rsWMSIn.EOF) Then
                        ' The row number and message are appended with no separator, so several
                        ' missing rows run together in one message.
                        m_strErrorMsg &= intRowID.ToString
                        m_strErrorMsg &= "没有该货物，请先维护"
                    Else
                        ' One item object is reused for every row, so ClearData must run first to
                        ' drop the previous row's values.
                        objWMSInPreItem.ClearData(False)
                        objWMSInPreItem.InPreMainID = objWMSInPreMain.InPreMainID
                        ' Only a matched row sets ImpDataID, so a file with no matches leaves it
                        ' unchanged and the save stops with the row messages.
                        oSysEDIImport.ImpDataID = objWMSInPreMain.InPreMainID
                        objWMSInPreItem.InPreItemCargoNo = G_objService.SB_MyTrim(rsWMSIn.Fields("MaterialNo").Value)
                        objWMSInPreItem.InPreItemCargoName = G_objService.SB_MyTrim(rsWMSIn.Fields("MaterialNameC").Value)
                        objWMSInPreItem.InPreItemStyleNo = G_objService.SB_MyTrim(G_GetItem(G_objService, strNewRowCSV, 2, ","))
                        objWMSInPreItem.InPreItemCodeNo = G_objService.SB_MyTrim(G_GetItem(G_objService, strNewRowCSV, 3, ","))
                        objWMSInPreItem.InPreItemCode = G_GetItem(G_objService, strNewRowCSV, 4, ",")
                        objWMSInPreItem.InPreItemColor = G_GetItem(G_objService, strNewRowCSV, 5, ",")
                        objWMSInPreItem.InPreItemCargoModel = G_GetItem(G_objService, strNewRowCSV, 6, ",")
                        objWMSInPreItem.InPreQtyPerPackage = G_objService.SB_MyVal(G_GetItem(G_objService, strNewRowCSV, 7, ","))

                        ' The package count rounds up: 25 units in column 9 at 10 per package in
                        ' column 7 gives Ceiling(2.5) = 3.
                        If G_objService.SB_MyVal(G_GetItem(G_objService, strNewRowCSV, 7, ",")) > 0 Then
                            objWMSInPreItem.InPrePackageQty = Math.Ceiling(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strNewRowCSV, 9, ",")) / G_objService.SB_MyVal(G_GetItem(G_objService, strNewRowCSV, 7, ",")))
                        Else
                            objWMSInPreItem.InPrePackageQty = 0
                        End If
                        objWMSInPreItem.InPreItemQty = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strNewRowCSV, 9, ","))

                        Dim strPkgSql As String
                        strPkgSql = "SELECT * FROM WMSMTPackage where MaterialNo='" & Replace(G_objService.SB_MyTrim(rsWMSIn.Fields("MaterialNo").Value), "'", "''") & "'"
                        Dim rsWMSPkg As ADODB.Recordset
                        rsWMSPkg = G_objService.DB_ExecSelectSQL(strPkgSql, False)
                        If Not rsWMSPkg.EOF Then

                            objWMSInPreItem.InPreItemLength = G_objService.SB_MyVal(rsWMSPkg.Fields("LenCount").Value)
                            objWMSInPreItem.InPreItemWidth = G_objService.SB_MyVal(rsWMSPkg.Fields("WidCount").Value)
                            objWMSInPreItem.InPreItemHeight = G_objService.SB_MyVal(rsWMSPkg.Fields("HeiCount").Value)
                            ' Volume is filled only for a positive package volume; total volume is
                            ' packages times unit volume, e.g. 3 × 0.2 = 0.6.
                            If (rsWMSPkg.Fields("VOLCount").Value > 0) Then
                                objWMSInPreItem.InPreItemVolumn = G_objService.SB_MyVal(rsWMSPkg.Fields("VOLCount").Value)
                                objWMSInPreItem.InPreItemTolVol = Math.Ceiling(objWMSInPreItem.InPrePackageQty) * G_objService.SB_MyVal(rsWMSPkg.Fields("VOLCount").Value)
                            End If

                        End If
                        objWMSInPreItem.InPreItemNetWt = G_objService.SB_MyVal(G_GetItem(G_objService, strNewRowCSV, 15, ","))
                        objWMSInPreItem.InPreItemWeight = G_objService.SB_MyVal(G_GetItem(G_objService, strNewRowCSV, 16, ","))
                        ' Column 15 is net and 16 gross weight; the total uses gross weight per
                        ' package, e.g. 3 packages × 4.5 = 13.5.
                        objWMSInPreItem.InPreItemTolWt = objWMSInPreItem.InPreItemWeight * objWMSInPreItem.InPrePackageQty

                        ' Only the note column turns the @@@ marker back into commas; other quoted
                        ' fields that held commas keep @@@.
                        objWMSInPreItem.InPreItemNote = Replace(G_GetItem(G_objService, strNewRowCSV, 18, ","), "@@@", ",")
                        objWMSInPreItem.InPreItemPri = G_objService.SB_MyVal(G_GetItem(G_objService, strNewRowCSV, 19, ","))
                        ' Amount is the price in column 19 times the package count, not the item
                        ' quantity: 3 packages at 12 give 36.
                        objWMSInPreItem.InPreItemAmount = objWMSInPreItem.InPreItemPri * objWMSInPreItem.InPrePackageQty

                        ' Columns 8, 10 to 14, 17 and 20 are never read.
                        objWMSInPreItem.LocationNote = G_GetItem(G_objService, strNewRowCSV, 21, ",")

                        objWMSInPreItem.SaveToDB()
                        If (objWMSInPreItem.InPreItemCargoNo.Length > 0) Then
                            strCargo = objWMSInPreItem.InPreItemCargoNo
                        End If
                    End If
                End If
            Next intRowID
        End If
    End Sub

    ''' <summary>
    ''' Outbound counterpart of CvtInCSV, with a stricter material match, no package or weight
    ''' figures, and a last step that copies the first matched material's customer to the header.
    ''' </summary>
    Private Sub CvtOutCSV(strCSV As String)
        Dim strEDICargo As String = ""
        Dim objWMSOutPreMain As New Fennoza.AWWMSMain.WMSOutPreMain
        Dim objWMSOutPreItem As New Fennoza.AWWMSMain.WMSOutPreItem
        objWMSOutPreMain.SetService(G_objService)
        objWMSOutPreItem.SetService(G_objService)
        objWMSOutPreMain.MakingPersonNo = G_objService.LG_GetParaStr(ePass.ePdStaffNo)
        objWMSOutPreMain.DepartmentNo = G_objService.LG_GetParaStr(ePass.ePdDeptNo)
        objWMSOutPreMain.MakingDate = Now
        objWMSOutPreMain.OutPreMainDate = Now
        objWMSOutPreMain.OutPrePersonNo = G_objService.LG_GetParaStr(ePass.ePdStaffNo)
        objWMSOutPreMain.WareHouseNo = G_objService.LG_GetParaStr(ePass.ePdCurrWarehouse)
        ' Counts matched rows so that only the first matched material is kept for the customer
        ' lookup.
        Dim intDetailCount As Integer
        intDetailCount = 0
        If objWMSOutPreMain.SaveToDB() Then
            Dim intTotalRows As Integer
            intTotalRows = G_objService.SB_SeperateGetCount(strCSV, vbCrLf)
            Dim intRowID As Integer
            For intRowID = 2 To intTotalRows
                '读取记录行
                Dim strRowCSV As String
                '将行拆分成字段
                strRowCSV = G_objService.SB_SeperateGetItem(strCSV, intRowID, vbCrLf)

                Dim intFieldsCount As Integer
                intFieldsCount = G_objService.SB_SeperateGetCount(strRowCSV, """")
                Dim i As Integer
                '处理字段中可能存在逗号的情况
                Dim strNewRowCSV As String
                strNewRowCSV = ""
                For i = 1 To intFieldsCount
                    If i Mod 2 = 0 Then
                        strNewRowCSV &= Replace(G_objService.SB_SeperateGetItem(strRowCSV, i, """"), ",", "@@@")
                    Else
                        '字符串拼接
                        strNewRowCSV &= G_objService.SB_SeperateGetItem(strRowCSV, i, """")
                    End If
                Next i
                If (strRowCSV.Length > 0) Then
                    '根据APS上的商品信息唯一确定一个货物ID
                    Dim strCargoSql As String
                    Dim rsWMSIn As ADODB.Recordset
                    ' A row matches only when name, style (column 2), standard code (column 3) and
                    ' UnitPrice all equal the CSV values, with the price taken from column 7 as a
                    ' number.
                    strCargoSql = "SELECT * FROM MTMaterial where MaterialNameC='" & Replace(G_objService.SB_MyTrim(G_GetItem(G_objService, strNewRowCSV, 1, ",")), "'", "''") & "' "
                    strCargoSql &= "and StyleName='" & Replace(G_objService.SB_MyTrim(G_GetItem(G_objService, strNewRowCSV, 2, ",")), "'", "''") & "' "
                    strCargoSql &= "and StandarCode='" & Replace(G_objService.SB_MyTrim(G_GetItem(G_objService, strNewRowCSV, 3, ",")), "'", "''") & "' "
                    strCargoSql &= "and UnitPrice=" & G_objService.SB_MyVal(G_GetItem(G_objService, strNewRowCSV, 7, ","))
                    rsWMSIn = G_objService.DB_ExecSelectSQL(strCargoSql, False)
                    If (rsWMSIn.EOF) Then
                        m_strErrorMsg &= intRowID.ToString
                        m_strErrorMsg &= "没有该货物，请先维护"
                    Else
                        objWMSOutPreItem.ClearData(False)

                        objWMSOutPreItem.OutPreMainID = objWMSOutPreMain.OutPreMainID
                        oSysEDIImport.ImpDataID = objWMSOutPreMain.OutPreMainID
                        objWMSOutPreItem.OutPreItemCargoNo = G_objService.SB_MyTrim(rsWMSIn.Fields("MaterialNo").Value)
                        objWMSOutPreItem.OutPreItemCargoName = G_objService.SB_MyTrim(rsWMSIn.Fields("MaterialNameC").Value)
                        ' Unlike the lookup, style and code are stored as read, without trimming.
                        objWMSOutPreItem.OutPreItemStyleNo = G_GetItem(G_objService, strNewRowCSV, 2, ",")
                        objWMSOutPreItem.OutPreItemCodeNo = G_GetItem(G_objService, strNewRowCSV, 3, ",")
                        objWMSOutPreItem.OutPreItemCode = G_GetItem(G_objService, strNewRowCSV, 4, ",")
                        objWMSOutPreItem.OutPreItemColor = G_GetItem(G_objService, strNewRowCSV, 5, ",")
                        objWMSOutPreItem.OutPreItemCargoModel = G_GetItem(G_objService, strNewRowCSV, 6, ",")
                        ' Column 7 serves both as UnitPrice in the lookup above and as the
                        ' quantity per package stored here.
                        objWMSOutPreItem.OutPreQtyPerPackage = G_GetItem(G_objService, strNewRowCSV, 7, ",")
                        objWMSOutPreItem.OutPreItemQty = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strNewRowCSV, 9, ","))
                        ' A new outbound item starts with nothing made ready.
                        objWMSOutPreItem.ReadyItemQty = 0
                        objWMSOutPreItem.ReadyPkgQty = 0

                        objWMSOutPreItem.SaveToDB()
                        intDetailCount += 1
                        ' Keeps the material number of the first matched row only; later rows
                        ' never change the header's customer.
                        If objWMSOutPreItem.OutPreItemCargoNo.Length > 0 And intDetailCount = 1 Then
                            strEDICargo = objWMSOutPreItem.OutPreItemCargoNo
                        End If

                    End If
                End If
            Next intRowID
            ' Empty when no row matched, and then the header's customer is left as saved.
            If strEDICargo.Length > 0 Then
                Dim objCargo As New Fennoza.AWWMSMain.MTMaterial
                objCargo.SetService(G_objService)
                If objCargo.LoadFromDB(strEDICargo) Then
                    If objCargo.CustomerNo.Length > 0 Then
                        ' The item's OutPreMainID equals the header's ID here, because every
                        ' matched row set it and a non-empty strEDICargo means at least one row
                        ' matched.
                        G_objService.DB_ExecUpdateSQL("Update WMSOutPreMain Set PreOutCustomerNo='" & Replace(objCargo.CustomerNo, "'", "''") & "' Where OutPreMainID=" & objWMSOutPreItem.OutPreMainID.ToString, False)
                    End If
                    '如果仅有一个货物，不用点击显示明细按钮，直接将商品、客户信息返回到主单中
                End If
            End If
        End If
    End Sub

End Class
