' Builds printed output from an XML template plus an XML data document, producing PDF through an
' ExportPDF object, Word through ExpWord, or Excel by filling an .xls workbook. MakeLoadTemplet
' fills the per-kind lists (fields, lines, rects, pictures, grids) and m_TempletPaper. Each Make*
' call then loads data into m_ArrApp and the grid DataTables, applies default fonts and
' application values, runs CaculateAllField to anchor grid-related items and count pages, and
' draws each page's items that IsDraw selects. SetService must come first because every attribute
' parse goes through G_objService; PicPath must be set before MakeLoadTemplet because picture
' sizes are measured during load.
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing

Imports System.IO
Imports System.Xml
Imports Fennoza.AWSysPDF
Imports CalvoBex
Imports AWSysExpWord

Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Windows
Imports System.Windows.Forms
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel

Public Class CBaseTemplet

    ''' <summary>
    ''' Stays Nothing until SetService accepts a connected service. Every SB_MyVal,
    ''' SB_SeperateGetItem and Sys_WriteDebug call in the class dereferences it, so any load or
    ''' output before that throws.
    ''' </summary>
    Private G_objService As SysServer
    ''' <summary>
    ''' Only the catch blocks of MakeLoadTemplet and SubLoadData write this. Errors in the drawing
    ''' and Excel routines go to Sys_WriteDebug and leave this unchanged.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' P/Invoke declaration of the gdi32 GetDeviceCaps export, which queries a capability index of
    ''' a device context handle.
    ''' </summary>
    Public Declare Function GetDeviceCaps Lib "gdi32.dll" (ByVal hDc As IntPtr, ByVal funct As Integer) As Integer

    ''' <summary>
    ''' Accepts the service only when DB_IsConnect reports a connection. Otherwise it returns False
    ''' and keeps whatever service was stored before, which may still be Nothing.
    ''' </summary>
    Public Function SetService(objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the last message stored by a failed XML load. A later successful call does not clear
    ''' it, so check the Boolean result before reading this.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public m_lSysPrtFileID As Integer = -1

    ''' <summary>
    ''' Assigned only by MakeToPDF. The PDF drawing routines and both page routines call into it, so
    ''' they need MakeToPDF to have run first. WithEvents wires its GridNewPage event to
    ''' oPDF_GridNewPage.
    ''' </summary>
    Private WithEvents oPDF As Fennoza.AWSysPDF.ExportPDF

    ''' <summary>
    ''' Holds the paper size, margins, default font, minimum pages and m_iTotalPage.
    ''' SubLoadTempletPaper fills it from TempletInfo, and CaculateAllField overwrites m_iTotalPage
    ''' on every output call.
    ''' </summary>
    Friend m_TempletPaper As New CBasePaper
    ''' <summary>
    ''' Each list holds one kind of template item in the order of its Field/LineRect/Picture/Grid
    ''' node index. Position matters: loaders add placeholders for missing nodes so that indexes
    ''' stay aligned.
    ''' </summary>
    Friend m_Lines As New ArrayList
    Friend m_Rects As New ArrayList
    Friend m_ConstFields As New ArrayList
    ''' <summary>
    ''' SubPrcAfterLoadTemplet overwrites the caption and value of entry i with row i of m_ArrApp,
    ''' so its order must match the DataApp order of the data XML.
    ''' </summary>
    Friend m_OutsideFields As New ArrayList
    Friend m_InsideFields As New ArrayList
    Friend m_TotalFields As New ArrayList
    Friend m_ColumnFields As New ArrayList
    Friend m_CopyFields As New ArrayList
    Friend m_Pictures As New ArrayList
    Friend m_Headers As New ArrayList
    ''' <summary>
    ''' Folder for template pictures, joined to file names with a backslash. It is read while
    ''' loading the template and again while drawing.
    ''' </summary>
    Friend m_strPicPath As String = ""
    Public Property PicPath() As String
        Get
            PicPath = m_strPicPath
        End Get
        Set(ByVal Value As String)
            m_strPicPath = Value
        End Set
    End Property


    ''' <summary>
    ''' 装载模板XML
    ''' </summary>
    ''' <param name="strXMLTemplet">装载模板</param>
    Public Function MakeLoadTemplet(ByVal strXMLTemplet As String) As Boolean
        ' Parses the template text with a fresh XmlDocument. The template lists themselves are
        ' only cleared section by section inside the loaders.
        Dim oXMLDoc As New XmlDocument
        Dim oXMLRoot As XmlNode

        ' Any exception during parsing, including failed Boolean conversions of grid attributes
        ' and image decoding in SubLoadTempletPic, ends here with False and an ErrorMessage. Items
        ' already added stay in the lists.
        Try
            oXMLDoc.LoadXml(strXMLTemplet)
            ' Selects the document element only if it is named XMLPrint. With any other root,
            ' nothing is loaded and the function still returns True.
            oXMLRoot = oXMLDoc.SelectSingleNode("XMLPrint")
            If Not oXMLRoot Is Nothing Then
                SubLoadTemplet(oXMLRoot)
            End If
            MakeLoadTemplet = True
        Catch ex As Exception
            strErrorMsg = "装载模板XML错误!" + ex.Message
            Return False
        End Try
    End Function


    Public Function MakePaperSize()
        ' Converts paper width and length from tenths of a millimetre to millimetres before
        ' handing them to SubCvtMM2Metrix. For example, a width of 2100 becomes 210. The result is
        ' returned untyped under Option Strict Off.
        Dim rcMetrix As New iTextSharp.text.Rectangle(0, 0, SubCvtMM2Metrix(m_TempletPaper.m_iPaperWidth / 10), SubCvtMM2Metrix(m_TempletPaper.m_iPaperLength / 10))

        Return rcMetrix
    End Function


    ''' <summary>
    ''' 输出PDF
    ''' </summary>
    ''' <param name="oMyPDF">PDF类</param>
    ''' <param name="strXMLData">打印的XML</param>
    Public Function MakeToPDF(ByVal oMyPDF As Fennoza.AWSysPDF.ExportPDF, ByVal strXMLData As String) As Boolean

        ' Stored in the field so that SubMakePage, SubMakePDFPics and SubMakePDFFields can draw
        ' without taking the exporter as a parameter.
        Me.oPDF = oMyPDF

        ' Data must load before SubPrcAfterLoadTemplet, because that step copies the freshly
        ' loaded m_ArrApp rows into the outside fields.
        If SubLoadData(strXMLData) = False Then
            Return False
        End If

        ' Fills zero-height fonts with the template default and copies the application captions
        ' and values into the outside fields before anything is measured.
        SubPrcAfterLoadTemplet()

        ' Gives constant fields their page-1 text before layout. SubMakePage recomputes them for
        ' each page it draws.
        SubResetConstValue(1)
        ' True makes each grid measure its height for PDF. This call also sets
        ' m_TempletPaper.m_iTotalPage, which bounds the page loop below.
        CaculateAllField(True)

        Dim lPage As Integer
        Dim bOK As Boolean

        ' Pages that IsPagePrint rejects are skipped without an AddPage call, so the PDF can have
        ' fewer pages than m_iTotalPage.
        For lPage = 1 To m_TempletPaper.m_iTotalPage
            If IsPagePrint(lPage) = True Then
                SubMakePage(lPage)
            End If
        Next
        ' Returns True once the loop finishes. Exceptions inside the field and layout routines are
        ' logged there and not reported here.
        Return True

    End Function

    ''' <summary>
    ''' 输出Word
    ''' </summary>
    Public Function MakeToWord(ByVal oMemory As System.IO.MemoryStream, ByVal strXMLData As String) As Boolean

        ' Same preparation as MakeToPDF, except that the grids are built with MakeGridData instead
        ' of being measured for PDF.
        If SubLoadData(strXMLData) = False Then
            Return False
        End If

        SubPrcAfterLoadTemplet()

        SubResetConstValue(1)
        CaculateAllField(False)

        Dim oExpWord As New ExpWord
        oExpWord.MakeDoc(oMemory, "c:\testwordshape8.docx")
        ' Orientation 0 passes True to SetPaperSize. SubLoadTempletPaper stores 1 whenever the
        ' template gives 0, so a loaded TempletInfo reaches the False branch.
        If m_TempletPaper.m_iOrientation = 0 Then
            ' Paper dimensions are converted from tenths of a millimetre to millimetres, as in
            ' MakePaperSize.
            oExpWord.SetPaperSize(m_TempletPaper.m_iPaperWidth / 10, m_TempletPaper.m_iPaperLength / 10, True)
        Else
            oExpWord.SetPaperSize(m_TempletPaper.m_iPaperWidth / 10, m_TempletPaper.m_iPaperLength / 10, False)
        End If
        ' Only page 1 is laid out through SubMakePageWord. That routine takes its page-break path
        ' only for pages other than 1.
        SubMakePageWord(oExpWord, 1)

        oExpWord.MakeNewPage()
        oExpWord.AddLine(0, 0, 0, 50, 60)
        oExpWord.AddGrid("", 0, 0, 0, 0)

        oExpWord.MakeEnd()
        Return True

    End Function

    ''' <summary>
    ''' Loads each template section from the Templet element. Every loader clears its list only when
    ''' its own section exists, so a template lacking a section keeps the list from a previous load.
    ''' The Boolean result is not read by MakeLoadTemplet.
    ''' </summary>
    Private Function SubLoadTemplet(ByVal oXML As XmlNode) As Boolean
        Dim oRoot As XmlNode

        oRoot = oXML.SelectSingleNode("Templet")
        If Not oRoot Is Nothing Then
            ' Paper settings come first so that the default font in G_DefSysFont exists before
            ' SubPrcAfterLoadTemplet needs it.
            SubLoadTempletPaper(oRoot)
            ' Pictures are sized from files under m_strPicPath during this call, so PicPath must
            ' be set beforehand.
            SubLoadTempletPic(oRoot, "Pictures", m_Pictures)
            SubLoadTempletField(oRoot, "FDApps", m_OutsideFields)
            SubLoadTempletField(oRoot, "FDSyss", m_ConstFields)
            SubLoadTempletField(oRoot, "FDCons", m_InsideFields)
            SubLoadTempletField(oRoot, "FDCpys", m_CopyFields)
            SubLoadTempletField(oRoot, "FDTals", m_TotalFields)
            SubLoadTempletField(oRoot, "FDCols", m_ColumnFields)
            ' Lines and rects share one loader and the same LineRect node naming and attribute
            ' layout.
            SubLoadTempletLineRect(oRoot, "Lines", m_Lines)
            SubLoadTempletLineRect(oRoot, "Rects", m_Rects)
            ' Grids are loaded last. Each grid builds its DataTable columns here, and
            ' SubLoadDataGrid later fills them with rows.
            SubLoadTempletGrid(oRoot)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs after data loading on every output call. Any field or grid font whose height is 0 takes
    ''' the paper's default font, and outside fields take captions and values from m_ArrApp by
    ''' position.
    ''' </summary>
    Private Sub SubPrcAfterLoadTemplet()
        Dim i As Integer
        Dim oField1 As CBaseField
        Dim oField2 As CBaseField
        Dim oField3 As CBaseField
        Dim oField4 As CBaseField
        Dim oField5 As CBaseField
        Dim oField6 As CBaseField
        Dim oGrid As CBaseGrid
        Dim lAppValueIdx As Integer

        For i = 0 To m_ConstFields.Count - 1
            oField1 = CType(m_ConstFields(i), CBaseField)
            ' A zero lfHeight appears when the StdFont attribute was missing, because
            ' SubSysReadFont then returns a default LogFont.
            If oField1.m_Font.lfHeight = 0 Then
                oField1.m_Font = m_TempletPaper.G_DefSysFont
            End If
        Next

        ' m_ArrApp has two columns, so half its element count is its row count. For example,
        ' m_ArrApp(2,1) has 6 elements, giving 3 rows.
        lAppValueIdx = CInt(m_ArrApp.Length / 2)
        For i = 0 To m_OutsideFields.Count - 1
            oField2 = CType(m_OutsideFields(i), CBaseField)
            If oField2.m_Font.lfHeight = 0 Then
                oField2.m_Font = m_TempletPaper.G_DefSysFont
            End If
            ' Outside fields beyond the number of app rows keep the caption and value read from
            ' the template.
            If i < lAppValueIdx Then
                ' Column 0 of m_ArrApp is the caption and column 1 is the value, as split from
                ' StdVal by SubLoadDataApp.
                oField2.m_strCaption = m_ArrApp(i, 0)
                oField2.m_strValue = m_ArrApp(i, 1)
                ' Keeps a second copy of the value in m_strValueBack alongside m_strValue.
                oField2.m_strValueBack = oField2.m_strValue
            End If
        Next

        For i = 0 To m_InsideFields.Count - 1
            oField3 = CType(m_InsideFields(i), CBaseField)
            If oField3.m_Font.lfHeight = 0 Then
                oField3.m_Font = m_TempletPaper.G_DefSysFont
            End If
        Next

        For i = 0 To m_TotalFields.Count - 1
            oField4 = CType(m_TotalFields(i), CBaseField)
            If oField4.m_Font.lfHeight = 0 Then
                oField4.m_Font = m_TempletPaper.G_DefSysFont
            End If
        Next

        For i = 0 To m_ColumnFields.Count - 1
            oField5 = CType(m_ColumnFields(i), CBaseField)
            If oField5.m_Font.lfHeight = 0 Then
                oField5.m_Font = m_TempletPaper.G_DefSysFont
            End If
        Next

        For i = 0 To m_CopyFields.Count - 1
            oField6 = CType(m_CopyFields(i), CBaseField)
            If oField6.m_Font.lfHeight = 0 Then
                oField6.m_Font = m_TempletPaper.G_DefSysFont
            End If
        Next

        ' Grids have separate data and header fonts, and each is defaulted independently.
        For i = 0 To m_Headers.Count - 1
            oGrid = CType(m_Headers(i), CBaseGrid)
            If oGrid.m_DataFont.lfHeight = 0 Then
                oGrid.m_DataFont = m_TempletPaper.G_DefSysFont
            End If
            If oGrid.m_HeaderFont.lfHeight = 0 Then
                oGrid.m_HeaderFont = m_TempletPaper.G_DefSysFont
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads TempletInfo into m_TempletPaper. Numbers pass through SB_MyVal and the title name
    ''' through SB_MyTrim. If the node is absent, the paper keeps its previous values.
    ''' </summary>
    Private Function SubLoadTempletPaper(ByVal oRoot As XmlNode) As Boolean
        Dim oNode As XmlNode

        oNode = oRoot.SelectSingleNode("TempletInfo")
        If Not oNode Is Nothing Then
            m_TempletPaper.m_strTempletName = SubSysReadAttr(oNode, "InnerName")
            m_TempletPaper.m_lVersion = G_objService.SB_MyVal(SubSysReadAttr(oNode, "Version"))
            m_TempletPaper.m_iPaperSize = G_objService.SB_MyVal(SubSysReadAttr(oNode, "PaperSize"))
            m_TempletPaper.m_iOrientation = G_objService.SB_MyVal(SubSysReadAttr(oNode, "Orient"))
            ' A zero orientation, whether written out or missing, is stored as 1.
            If m_TempletPaper.m_iOrientation = 0 Then
                m_TempletPaper.m_iOrientation = 1
            End If
            m_TempletPaper.m_iPaperLength = G_objService.SB_MyVal(SubSysReadAttr(oNode, "PaperLen"))
            m_TempletPaper.m_iPaperWidth = G_objService.SB_MyVal(SubSysReadAttr(oNode, "PaperWid"))
            ' The margin is read as a Rectangle. Layout code later uses its Top and Math.Abs of
            ' its Bottom as the top and bottom margins.
            m_TempletPaper.m_rcMargin = SubSysReadRect(oNode, "MarginRect")
            m_TempletPaper.m_lTitleID = G_objService.SB_MyVal(SubSysReadAttr(oNode, "TitleID"))
            m_TempletPaper.m_strTitleName = G_objService.SB_MyTrim(SubSysReadAttr(oNode, "TitleName"))
            m_TempletPaper.m_lReadOnly = G_objService.SB_MyVal(SubSysReadAttr(oNode, "ReadOnly"))
            m_TempletPaper.m_iMinPages = G_objService.SB_MyVal(SubSysReadAttr(oNode, "MinPages"))
            ' This font is the fallback that SubPrcAfterLoadTemplet gives to every field or grid
            ' whose own font height is 0.
            m_TempletPaper.G_DefSysFont = SubSysReadFont(oNode, "StdFont")
        End If
    End Function


    ''' <summary>
    ''' Loads one field section (strName) into oArray. StdCnt on the section node gives the count,
    ''' and children are named Field0, Field1, and so on. The list is cleared first only when the
    ''' section exists.
    ''' </summary>
    Private Function SubLoadTempletField(ByVal oRoot As XmlNode, ByVal strName As String, ByVal oArray As ArrayList) As Boolean
        Dim oNode As XmlNode
        Dim oFieldRoot As XmlNode
        Dim i As Integer
        Dim oField As CBaseField
        Dim lCount As Integer
        Dim strValueFD As String

        oNode = oRoot.SelectSingleNode(strName)
        If Not oNode Is Nothing Then
            oArray.Clear()
            ' A missing or non-numeric StdCnt gives whatever SB_MyVal returns for it. A count of 0
            ' or less makes the loop run zero times.
            lCount = G_objService.SB_MyVal(SubSysReadAttr(oNode, "StdCnt"))
            For i = 0 To lCount - 1
                oFieldRoot = oNode.SelectSingleNode("Field" + CStr(i))
                ' A CBaseField is added even when its FieldN node is missing. The placeholder
                ' keeps its defaults so that later indexes still line up with m_ArrApp rows.
                oField = New CBaseField
                If Not oFieldRoot Is Nothing Then
                    oField.m_Font = SubSysReadFont(oFieldRoot, "StdFont")
                    oField.m_rcRect = SubSysReadRect(oFieldRoot, "StdRect")
                    oField.m_strCaption = SubSysReadAttr(oFieldRoot, "StdCap")
                    oField.m_strValue = SubSysReadAttr(oFieldRoot, "Value")
                    ' Flags are True only for a parsed value of exactly 1. Any other number,
                    ' including 2, gives False.
                    oField.m_bRelateTable = IIf(G_objService.SB_MyVal(SubSysReadAttr(oFieldRoot, "StdPosFlg")) = 1, True, False)
                    oField.m_lRelateIdx = G_objService.SB_MyVal(SubSysReadAttr(oFieldRoot, "StdPosIdx"))
                    oField.m_lRelateTop = G_objService.SB_MyVal(SubSysReadAttr(oFieldRoot, "StdPosTop"))
                    ' Only FDCons values turn the two-character sequence @@ into a CR+LF line
                    ' break.
                    If strName = "FDCons" Then
                        oField.m_strValue = Replace(oField.m_strValue, "@@", vbCrLf)
                    End If

                    ' FD is a comma list read by position: 1 visible, 2 page type, 3 date/text
                    ' format, 4 auto height, 5 auto width, 6 colour, 7 barcode kind, 8 constant
                    ' type, 9 grid index, 10 column index.
                    strValueFD = SubSysReadAttr(oFieldRoot, "FD")
                    oField.m_bVisible = IIf(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueFD, 1, ",")) = 1, True, False)
                    oField.m_iPageType = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueFD, 2, ","))
                    oField.m_lDTFormat = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueFD, 3, ","))
                    oField.m_bAutoHeight = IIf(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueFD, 4, ",")) = 1, True, False)
                    oField.m_bAutoWidth = IIf(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueFD, 5, ",")) = 1, True, False)
                    ' The colour is a single packed integer passed to Color.FromArgb. For example,
                    ' 0 gives a fully transparent black.
                    oField.m_lColor = Color.FromArgb(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueFD, 6, ",")))
                    oField.m_lBarCode = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueFD, 7, ","))
                    ' m_conType later selects the text that SubGetConstFieldString produces for
                    ' constant fields on each page.
                    oField.m_conType = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueFD, 8, ","))
                    oField.m_lGridIndex = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueFD, 9, ","))
                    oField.m_lColIndex = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueFD, 10, ","))

                    ' AttFD is a second comma list: 1 watermark flag, 2 QR size, 3 barcode type. A
                    ' missing attribute leaves all three at the parsed value of empty items.
                    strValueFD = SubSysReadAttr(oFieldRoot, "AttFD")
                    oField.m_bWaterMark = IIf(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueFD, 1, ",")) = 1, True, False)
                    oField.m_lQRSize = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueFD, 2, ","))
                    oField.m_lBarCodeType = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueFD, 3, ","))

                    ' A QR size of 0 becomes 1, so AddQRCode never receives 0 from a loaded field.
                    If oField.m_lQRSize = 0 Then oField.m_lQRSize = 1
                End If
                oArray.Add(oField)
            Next
        End If
    End Function


    ''' <summary>
    ''' Loads the Grids section into m_Headers. Grid0, Grid1, and so on each give grid settings and
    ''' a Columns child whose Column0, Column1, and so on define printed columns and the matching
    ''' DataTable columns.
    ''' </summary>
    Private Function SubLoadTempletGrid(ByVal oRoot As XmlNode) As Boolean
        Dim oNode As XmlNode
        Dim oGridRoot As XmlNode
        Dim oColsRoot As XmlNode
        Dim oColRoot As XmlNode
        Dim i, k As Integer
        Dim oHeader As CBaseGrid
        Dim lCount As Integer
        Dim strValueGD As String
        Dim lColCount As Integer
        Dim oColOne As CBaseGridCol

        oNode = oRoot.SelectSingleNode("Grids")
        If Not oNode Is Nothing Then
            m_Headers.Clear()
            lCount = G_objService.SB_MyVal(SubSysReadAttr(oNode, "StdCnt"))
            For i = 0 To lCount - 1
                oGridRoot = oNode.SelectSingleNode("Grid" + CStr(i))
                oHeader = New CBaseGrid
                If Not oGridRoot Is Nothing Then
                    ' These two attributes are assigned as strings to Boolean members and
                    ' converted implicitly under Option Strict Off. Text that cannot convert
                    ' throws, which fails MakeLoadTemplet.
                    oHeader.m_bPrintHeader = SubSysReadAttr(oGridRoot, "IsPrintHeader")  '是否打印表头
                    oHeader.m_bSameCaption = SubSysReadAttr(oGridRoot, "IsSame")
                    oHeader.m_HeaderFont = SubSysReadFont(oGridRoot, "HeaderFont")
                    oHeader.m_DataFont = SubSysReadFont(oGridRoot, "DataFont")
                    oHeader.m_strColsOrderBy = SubSysReadAttr(oGridRoot, "ColsOB")
                    oHeader.m_strColsGroupBy = SubSysReadAttr(oGridRoot, "ColsGB")
                    oHeader.m_strColsSubTotal = SubSysReadAttr(oGridRoot, "ColsST")

                    ' These positioning values make a grid follow another grid. CaculateAllField
                    ' processes such grids in the order set by m_lRelateOrderIdx.
                    oHeader.m_bRelateTable = IIf(G_objService.SB_MyVal(SubSysReadAttr(oGridRoot, "StdPosFlg")) = 1, True, False)
                    oHeader.m_lRelateIdx = G_objService.SB_MyVal(SubSysReadAttr(oGridRoot, "StdPosIdx"))
                    oHeader.m_lRelateTop = G_objService.SB_MyVal(SubSysReadAttr(oGridRoot, "StdPosTop"))
                    oHeader.m_lRelateOrderIdx = G_objService.SB_MyVal(SubSysReadAttr(oGridRoot, "StdPosOdr"))

                    ' GD is read at positions 1 to 8, 10 and 12 to 14. Positions 9 and 11 are not
                    ' read here.
                    strValueGD = SubSysReadAttr(oGridRoot, "GD")
                    oHeader.m_bEveryPage = IIf(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 1, ",")) = 1, True, False)
                    oHeader.m_iHeaderLeft = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 2, ","))
                    oHeader.m_iHeaderTop = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 3, ","))
                    oHeader.m_bOutside = IIf(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 4, ",")) = 1, True, False)
                    oHeader.m_iColCount = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 5, ","))
                    oHeader.m_iRowCount = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 6, ","))
                    oHeader.m_iRowHeight = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 7, ","))
                    oHeader.m_iGroupShowType = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 8, ","))
                    oHeader.m_lDataLineType = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 10, ","))
                    oHeader.m_lGridLineWidth = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 12, ","))
                    ' Unlike the IIf flags, which need exactly 1, grid lines print for any
                    ' non-zero value.
                    oHeader.m_bPrintGridLine = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 13, ",")) <> 0
                    oHeader.m_iPageType = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 14, ","))

                    oColsRoot = oGridRoot.SelectSingleNode("Columns")
                    If Not oColsRoot Is Nothing Then
                        lColCount = G_objService.SB_MyVal(SubSysReadAttr(oColsRoot, "StdCnt"))
                        For k = 0 To lColCount - 1
                            oColOne = New CBaseGridCol
                            ' As with fields, a missing ColumnK node still adds a column with
                            ' default settings.
                            oColRoot = oColsRoot.SelectSingleNode("Column" + CStr(k))
                            If Not oColRoot Is Nothing Then
                                oColOne.m_strPrintCaption = SubSysReadAttr(oColRoot, "PrintCaption")
                                oColOne.m_strTotalRowCaption = SubSysReadAttr(oColRoot, "TRow")
                                strValueGD = SubSysReadAttr(oColRoot, "COL")

                                oColOne.m_bVisible = IIf(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 1, ",")) = 1, True, False)
                                oColOne.m_lDTFormat = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 2, ","))
                                oColOne.m_iShowFormat = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 3, ","))
                                oColOne.m_DataIndex = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 4, ","))
                                oColOne.m_lWidth = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 5, ","))
                                oColOne.m_iColType = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 6, ","))
                                oColOne.m_bTotal = IIf(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 7, ",")) = 1, True, False)
                                oColOne.m_bSameRemove = IIf(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 8, ",")) = 1, True, False)
                                oColOne.m_bBarCode = IIf(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueGD, 9, ",")) = 1, True, False)

                                ' A grid becomes visible once any of its columns is visible. A
                                ' grid with no visible column keeps its default m_bVisible and is
                                ' skipped by layout and drawing.
                                If oColOne.m_bVisible = True Then
                                    oHeader.m_bVisible = True
                                End If
                            End If
                            ' Every column, including a placeholder, adds both an entry in
                            ' m_ArrCols and a DataTable column named COLk. Column k of the data
                            ' therefore always lands in COLk.
                            oHeader.m_ArrCols.Add(oColOne)
                            oHeader.m_oDataTable.Columns.Add("COL" + CStr(k))
                        Next
                    End If
                End If
                m_Headers.Add(oHeader)
            Next
        End If
    End Function

    ''' <summary>
    ''' Shared loader for the Lines and Rects sections. Children are named LineRect0, LineRect1, and
    ''' so on, and each becomes a CBaseLineRect with position, relation to a grid and drawing style.
    ''' </summary>
    Private Function SubLoadTempletLineRect(ByVal oRoot As XmlNode, ByVal strName As String, ByVal oArray As ArrayList) As Boolean
        Dim oNode As XmlNode
        Dim oLRRoot As XmlNode
        Dim i As Integer
        Dim oLineRect As CBaseLineRect
        Dim strValueLR As String
        Dim lCount As Integer

        oNode = oRoot.SelectSingleNode(strName)
        If Not oNode Is Nothing Then
            oArray.Clear()
            lCount = G_objService.SB_MyVal(SubSysReadAttr(oNode, "StdCnt"))
            For i = 0 To lCount - 1
                oLRRoot = oNode.SelectSingleNode("LineRect" + CStr(i))
                oLineRect = New CBaseLineRect
                If Not oLRRoot Is Nothing Then

                    oLineRect.m_rcRect = SubSysReadRect(oLRRoot, "StdRect")
                    oLineRect.m_bRelateTable = IIf(G_objService.SB_MyVal(SubSysReadAttr(oLRRoot, "StdPosFlg")) = 1, True, False)
                    oLineRect.m_lRelateIdx = G_objService.SB_MyVal(SubSysReadAttr(oLRRoot, "StdPosIdx"))
                    oLineRect.m_lRelateTop = G_objService.SB_MyVal(SubSysReadAttr(oLRRoot, "StdPosTop"))

                    strValueLR = SubSysReadAttr(oLRRoot, "LR")
                    ' LR positions: 1 visible, 2 page type, 3 border width, 4 line type, 5 main
                    ' type, 6 sub value, 7 packed colour, 8 fill type.
                    oLineRect.m_bVisible = IIf(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueLR, 1, ",")) = 1, True, False)
                    oLineRect.m_iPageType = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueLR, 2, ","))
                    oLineRect.m_lBorderWidth = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueLR, 3, ","))
                    oLineRect.m_lLineType = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueLR, 4, ","))
                    oLineRect.m_lMainType = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueLR, 5, ","))
                    oLineRect.m_lSubValue = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueLR, 6, ","))
                    oLineRect.m_lRectColor = Color.FromArgb(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueLR, 7, ",")))
                    oLineRect.m_lFillType = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValueLR, 8, ","))

                End If
                oArray.Add(oLineRect)
            Next
        End If
    End Function

    ''' <summary>
    ''' Loads Picture0, Picture1, and so on. Each picture's size is measured from the image file at
    ''' load time, converted from pixels to tenths of a millimetre.
    ''' </summary>
    Private Function SubLoadTempletPic(ByVal oRoot As XmlNode, ByVal strName As String, ByVal oArray As ArrayList) As Boolean
        Dim oNode As XmlNode
        Dim oFieldRoot As XmlNode
        Dim i As Integer
        Dim oField As CBasePicture
        Dim lCount As Integer
        Dim strFileName As String
        Dim imgFile As System.Drawing.Image
        Dim oFstrm As FileStream

        oNode = oRoot.SelectSingleNode(strName)
        If Not oNode Is Nothing Then
            oArray.Clear()
            lCount = G_objService.SB_MyVal(SubSysReadAttr(oNode, "StdCnt"))
            For i = 0 To lCount - 1
                oFieldRoot = oNode.SelectSingleNode("Picture" + CStr(i))
                oField = New CBasePicture
                If Not oFieldRoot Is Nothing Then

                    ' Visibility here is any non-zero StdIsVis, while fields and lines require
                    ' exactly 1.
                    oField.m_bVisible = G_objService.SB_MyVal(SubSysReadAttr(oFieldRoot, "StdIsVis")) <> 0
                    ' StdIsEpg becomes the page type that IsDraw interprets: 0 for a grid-related
                    ' page, 1 for every page, 2 for the last page, and 10 plus n for page n.
                    oField.m_iPageType = G_objService.SB_MyVal(SubSysReadAttr(oFieldRoot, "StdIsEpg"))

                    oField.m_iPicLeft = G_objService.SB_MyVal(SubSysReadAttr(oFieldRoot, "PicLeft"))
                    oField.m_iPicTop = G_objService.SB_MyVal(SubSysReadAttr(oFieldRoot, "PicTop"))
                    oField.m_fPicZoom = G_objService.SB_MyVal(SubSysReadAttr(oFieldRoot, "PicZoom"))
                    oField.m_strFileName = G_objService.SB_MyTrim(SubSysReadAttr(oFieldRoot, "FileName"))
                    oField.m_bCvtDep = G_objService.SB_MyVal(SubSysReadAttr(oFieldRoot, "CvtDep")) <> 0

                    oField.m_bRelateTable = IIf(G_objService.SB_MyVal(SubSysReadAttr(oFieldRoot, "StdPosFlg")) = 1, True, False)
                    oField.m_lRelateIdx = G_objService.SB_MyVal(SubSysReadAttr(oFieldRoot, "StdPosIdx"))
                    oField.m_lRelateTop = G_objService.SB_MyVal(SubSysReadAttr(oFieldRoot, "StdPosTop"))

                    ' When CvtDep is set and service parameter 100 is non-empty, the file name is
                    ' prefixed with that parameter and an underscore. For example, parameter X and
                    ' logo.png give X_logo.png. SubMakePDFPics later uses this prefixed name.
                    If oField.m_bCvtDep = True And G_objService.LG_GetParaStr(100).Length > 0 Then
                        oField.m_strFileName = G_objService.LG_GetParaStr(100) + "_" + oField.m_strFileName
                    End If
                    strFileName = m_strPicPath + "\" + oField.m_strFileName

                    ' If the file is missing, the picture keeps its default size, which
                    ' CaculateAllField uses as its height when placing it below a grid.
                    If IO.File.Exists(strFileName) = True Then
                        oFstrm = New FileStream(strFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                        imgFile = System.Drawing.Image.FromStream(oFstrm)
                        ' Height and width come from the image's pixel size through SubCvtPix2MM
                        ' and are rounded by CInt.
                        oField.m_lPicHei = CInt(SubCvtPix2MM(imgFile.Height))
                        oField.m_lPicWid = CInt(SubCvtPix2MM(imgFile.Width))

                    End If
                End If
                oArray.Add(oField)
            Next
        End If
    End Function

    Private Sub SubClearDate()

    End Sub

    ''' <summary>
    ''' Parses the data XML and reads RealDatas: application values first, then grid rows. A missing
    ''' root or RealDatas still returns True and leaves the earlier data in place.
    ''' </summary>
    Private Function SubLoadData(ByVal strXML As String) As Boolean
        Dim oXMLDoc As New XmlDocument
        Dim oXMLRoot As XmlNode
        Dim oDataRoot As XmlNode

        Try
            oXMLDoc.LoadXml(strXML)
            oXMLRoot = oXMLDoc.SelectSingleNode("XMLPrint")
            If Not oXMLRoot Is Nothing Then
                oDataRoot = oXMLRoot.SelectSingleNode("RealDatas")
                If Not oDataRoot Is Nothing Then
                    SubLoadDataApp(oDataRoot)
                    SubLoadDataGrid(oDataRoot)
                End If
            End If
            SubLoadData = True
        Catch ex As Exception
            ' Parse errors, and any exception from the two data loaders, return False with
            ' ErrorMessage set. MakeToPDF, MakeToWord and MakeToExcel then stop.
            strErrorMsg = "装载数据XML错误!" + ex.Message
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 装载用户自定义字段
    ''' </summary>
    Private Function SubLoadDataApp(ByVal oRoot As XmlNode) As Boolean
        ' Loads DTApps into m_ArrApp as caption/value pairs. Without a DTApps node, m_ArrApp keeps
        ' its previous contents; initially those are two rows of Nothing.
        Dim oNode As XmlNode
        Dim i As Integer
        Dim lCount As Integer
        Dim strValueApp As String

        oNode = oRoot.SelectSingleNode("DTApps")
        If Not oNode Is Nothing Then
            lCount = G_objService.SB_MyVal(SubSysReadAttr(oNode, "StdCnt"))
            ' A count of 0 still allocates one row, so m_ArrApp always has at least one row after
            ' a DTApps node is seen.
            If lCount = 0 Then lCount = 1
            ' ReDim without Preserve discards any previous rows. Row count is lCount and there are
            ' two columns.
            ReDim m_ArrApp(lCount - 1, 1)
            For i = 0 To lCount - 1
                ' The parameter oRoot is reused as the loop node. Each DataApp i fills row i, and
                ' a missing node gives an empty caption and value.
                oRoot = oNode.SelectSingleNode("DataApp" + CStr(i))
                If Not oRoot Is Nothing Then
                    strValueApp = SubSysReadAttr(oRoot, "StdVal")
                    ' StdVal holds caption and value separated by |!|. For example, Title|!|Report
                    ' gives the caption Title and the value Report.
                    m_ArrApp(i, 0) = G_objService.SB_SeperateGetItem(strValueApp, 1, "|!|")
                    m_ArrApp(i, 1) = G_objService.SB_SeperateGetItem(strValueApp, 2, "|!|")
                Else
                    m_ArrApp(i, 0) = ""
                    m_ArrApp(i, 1) = ""
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Appends data rows from DTGrds/DataGrd i to m_Headers(i).m_oDataTable. Each DataRow r holds
    ''' its cells in StdVal separated by |!|. Existing rows are not cleared here, so a second load
    ''' on the same instance adds to them.
    ''' </summary>
    Private Function SubLoadDataGrid(ByVal oRoot As XmlNode) As Boolean
        Dim oNode As XmlNode
        Dim i, c, r, lColCount, lRowCount, lGridCount As Integer
        Dim oGrdRoot, oColRoot, oRowRoot As XmlNode
        Dim oGrid As CBaseGrid
        Dim oRow As DataRow
        Dim strValueData As String


        oNode = oRoot.SelectSingleNode("DTGrds")
        If Not oNode Is Nothing Then
            lGridCount = G_objService.SB_MyVal(SubSysReadAttr(oNode, "StdCnt"))
            ' Reset once before the loop. A DataGrd without DTCols reuses the column count of the
            ' previous grid.
            lColCount = 0
            For i = 0 To lGridCount - 1
                oGrdRoot = oNode.SelectSingleNode("DataGrd" + CStr(i))
                If Not oGrdRoot Is Nothing Then
                    oColRoot = oGrdRoot.SelectSingleNode("DTCols")
                    If Not oColRoot Is Nothing Then
                        lColCount = G_objService.SB_MyVal(SubSysReadAttr(oColRoot, "StdCnt"))
                    End If
                    oRowRoot = oGrdRoot.SelectSingleNode("DTRows")
                    If Not oRowRoot Is Nothing Then
                        ' Data grids beyond the number of template grids are ignored.
                        If i < m_Headers.Count Then
                            oGrid = CType(m_Headers(i), CBaseGrid)
                            lRowCount = G_objService.SB_MyVal(SubSysReadAttr(oRowRoot, "StdCnt"))
                            For r = 0 To lRowCount - 1
                                oRoot = oRowRoot.SelectSingleNode("DataRow" + CStr(r))
                                If Not oRoot Is Nothing Then
                                    oRow = oGrid.m_oDataTable.NewRow
                                    strValueData = SubSysReadAttr(oRoot, "StdVal")
                                    ' Cells are 1-based in StdVal and go into DataTable column
                                    ' c-1. Cells beyond the template's column count are dropped,
                                    ' and missing trailing cells stay DBNull.
                                    For c = 1 To lColCount
                                        If c <= oGrid.m_oDataTable.Columns.Count Then
                                            oRow(c - 1) = G_objService.SB_SeperateGetItem(strValueData, c, "|!|")
                                        End If
                                    Next
                                    oGrid.m_oDataTable.Rows.Add(oRow)
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns the attribute text, or an empty string when the attribute is absent. Callers rely on
    ''' this and pass the result straight to SB_MyVal or SB_SeperateGetItem.
    ''' </summary>
    Private Function SubSysReadAttr(ByVal oNode As XmlNode, ByVal strName As String) As String
        Dim oAttr As XmlAttribute
        oAttr = oNode.Attributes(strName)
        If Not oAttr Is Nothing Then
            SubSysReadAttr = oAttr.Value
        Else
            SubSysReadAttr = ""
        End If
    End Function

    ''' <summary>
    ''' Parses x,y,width,height from a comma list into a Rectangle. A missing attribute gives an
    ''' all-zero rectangle.
    ''' </summary>
    Private Function SubSysReadRect(ByVal oNode As XmlNode, ByVal strName As String) As Rectangle
        Dim strValue As String
        Dim oAttr As XmlAttribute
        Dim rcRect As New Rectangle(0, 0, 0, 0)

        oAttr = oNode.Attributes(strName)
        If Not oAttr Is Nothing Then
            strValue = oAttr.Value
            rcRect.X = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValue, 1, ","))
            rcRect.Y = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValue, 2, ","))
            ' The width is made non-negative with Math.Abs. The height keeps its sign.
            rcRect.Width = Math.Abs(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValue, 3, ",")))
            rcRect.Height = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValue, 4, ","))
        End If
        SubSysReadRect = rcRect
    End Function


    ''' <summary>
    ''' Parses face,height,orientation,weight,italic,underline,strikeout,charset from a comma list.
    ''' A missing attribute returns the default LogFont with lfHeight 0, which triggers the
    ''' default-font substitution in SubPrcAfterLoadTemplet.
    ''' </summary>
    Private Function SubSysReadFont(ByVal oNode As XmlNode, ByVal strName As String) As LogFont
        Dim strValue As String
        Dim oAttr As XmlAttribute
        Dim oLogFont As LogFont

        oAttr = oNode.Attributes(strName)
        If Not oAttr Is Nothing Then
            strValue = oAttr.Value
            oLogFont.lfFaceName = G_objService.SB_MyTrim(G_objService.SB_SeperateGetItem(strValue, 1, ","))
            oLogFont.lfHeight = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValue, 2, ","))
            oLogFont.lfOrientation = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValue, 3, ","))
            oLogFont.lfWeight = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValue, 4, ","))
            oLogFont.lfItalic = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValue, 5, ","))
            oLogFont.lfUnderline = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValue, 6, ","))
            oLogFont.lfStrikeOut = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValue, 7, ","))
            oLogFont.lfCharSet = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strValue, 8, ","))
        End If
        SubSysReadFont = oLogFont
    End Function

    ''' <summary>
    ''' Draws each picture that IsDraw selects for lPage, reopening its file under m_strPicPath.
    ''' Missing files are skipped without error.
    ''' </summary>
    Private Sub SubMakePDFPics(ByVal lPage As Integer)
        Dim i As Integer
        Dim oPic As CBasePicture
        Dim bOK As Boolean = False
        Dim strFileName As String
        Dim oFstream As System.IO.FileStream

        For i = 0 To m_Pictures.Count - 1
            oPic = CType(m_Pictures(i), CBasePicture)
            bOK = False

            bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oPic.m_bVisible, oPic.m_iPageType, oPic.m_lRelatePage)
            If bOK = True Then
                strFileName = m_strPicPath + "\" + oPic.m_strFileName
                If IO.File.Exists(strFileName) = True Then
                    oFstream = New FileStream(strFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                    ' Positions are converted from tenths of a millimetre to millimetres. The zoom
                    ' is multiplied by the fixed factor 1.5345 before being passed on.
                    oPDF.AddPicture(oPic.m_iPicLeft / 10, oPic.m_iPicTop / 10, oPic.m_fPicZoom * 1.5345, oFstream)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Applies the same per-page selection and file lookup as SubMakePDFPics and sends each picture
    ''' through oPDF.AddPicture.
    ''' </summary>
    Private Sub SubMakeWordPics(ByVal lPage As Integer)
        Dim i As Integer
        Dim oPic As CBasePicture
        Dim bOK As Boolean = False
        Dim strFileName As String
        Dim oFstream As System.IO.FileStream

        For i = 0 To m_Pictures.Count - 1
            oPic = CType(m_Pictures(i), CBasePicture)
            bOK = False

            bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oPic.m_bVisible, oPic.m_iPageType, oPic.m_lRelatePage)
            If bOK = True Then
                strFileName = m_strPicPath + "\" + oPic.m_strFileName
                If IO.File.Exists(strFileName) = True Then
                    oFstream = New FileStream(strFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                    oPDF.AddPicture(oPic.m_iPicLeft / 10, oPic.m_iPicTop / 10, oPic.m_fPicZoom * 1.5345, oFstream)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws one PDF page's non-grid items in a fixed order: rects, lines, then the inside,
    ''' constant, copy, outside, total and column fields. A single Try wraps everything, so an
    ''' exception on one item skips all later items on that page and is only logged.
    ''' </summary>
    Private Sub SubMakePDFFields(ByVal lPage As Integer)
        Dim i As Integer
        Dim oRect As CBaseLineRect
        Dim oLine As CBaseLineRect
        Dim oField As CBaseField
        Dim bOK As Boolean = True
        Try

            For i = 0 To m_Rects.Count - 1
                oRect = CType(m_Rects(i), CBaseLineRect)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oRect.m_bVisible, oRect.m_iPageType, oRect.m_lRelatePage)
                If bOK = True Then
                    ' Border width is scaled by 0.3 and coordinates are converted from tenths of a
                    ' millimetre to millimetres. For example, width 2 and Left 150 give 0.6 and
                    ' 15.
                    oPDF.AddRect(0.3 * oRect.m_lBorderWidth, oRect.m_rcRect.Left / 10, oRect.m_rcRect.Top / 10, oRect.m_rcRect.Width / 10, oRect.m_rcRect.Height / 10)
                End If
            Next

            For i = 0 To m_Lines.Count - 1
                oLine = CType(m_Lines(i), CBaseLineRect)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oLine.m_bVisible, oLine.m_iPageType, oLine.m_lRelatePage)
                If bOK = True Then
                    ' A line runs from the rectangle's Left/Top corner to its Right/Bottom corner,
                    ' so Width and Height are offsets of the far end and a zero height gives a
                    ' horizontal line.
                    oPDF.AddLine(0.3 * oLine.m_lBorderWidth, oLine.m_rcRect.Left / 10, oLine.m_rcRect.Top / 10, oLine.m_rcRect.Right / 10, oLine.m_rcRect.Bottom / 10, oLine.m_lRectColor.ToArgb)
                End If
            Next

            For i = 0 To m_InsideFields.Count - 1
                oField = CType(m_InsideFields(i), CBaseField)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oField.m_bVisible, oField.m_iPageType, oField.m_lRelatePage)

                If bOK = True Then
                    ' A positive font height sets the exporter's current size to tenths. For
                    ' example, 105 gives 10.5. A zero height leaves the size from the previous
                    ' item in place.
                    If oField.m_Font.lfHeight > 0 Then
                        oPDF.FontSize = oField.m_Font.lfHeight / 10
                    End If
                    ' m_lBarCode 0 draws text, 1 draws a barcode in the field box, and any other
                    ' value draws a QR code at the top-left with m_lQRSize.
                    If oField.m_lBarCode = 0 Then
                        If oField.m_bWaterMark = False Then
                            ' Auto-width text is drawn as a single run at the top-left. Otherwise
                            ' AddMultiText wraps it inside the field box using m_lDTFormat.
                            If oField.m_bAutoWidth = True Then
                                oPDF.AddText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_strValue, oField.m_Font.lfHeight, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb)
                            Else
                                ' Inside, outside, total and column fields get their box enlarged
                                ' by 2 mm in each direction. Constant and copy fields use the
                                ' exact box. Every field's top is raised by 1 mm.
                                oPDF.AddMultiText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10 + 2, oField.m_rcRect.Height / 10 + 2, oField.m_strValue, oField.m_lDTFormat, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb, oField.m_Font.lfWeight)
                            End If
                        Else
                            ' Watermark text goes through AddMarkText instead of the normal text
                            ' calls.
                            oPDF.AddMarkText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_strValue, oField.m_Font.lfHeight, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb)
                        End If
                    ElseIf oField.m_lBarCode = 1 Then
                        oPDF.AddBarCode(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10 + 2, oField.m_rcRect.Height / 10 + 2, False, oField.m_strValue)
                    Else
                        oPDF.AddQRCode(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_lQRSize, oField.m_strValue)
                    End If
                End If
            Next

            ' Constant fields are drawn with the per-page values SubResetConstValue wrote just
            ' before this routine ran.
            For i = 0 To m_ConstFields.Count - 1
                oField = CType(m_ConstFields(i), CBaseField)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oField.m_bVisible, oField.m_iPageType, oField.m_lRelatePage)

                If bOK = True Then
                    If oField.m_Font.lfHeight > 0 Then
                        oPDF.FontSize = oField.m_Font.lfHeight / 10
                    End If
                    If oField.m_lBarCode = 0 Then
                        If oField.m_bWaterMark = False Then
                            If oField.m_bAutoWidth = True Then
                                oPDF.AddText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_strValue, oField.m_Font.lfHeight, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb)
                            Else
                                oPDF.AddMultiText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10, oField.m_rcRect.Height / 10, oField.m_strValue, oField.m_lDTFormat, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb, oField.m_Font.lfWeight)
                            End If
                        Else
                            oPDF.AddMarkText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_strValue, oField.m_Font.lfHeight, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb)
                        End If
                    ElseIf oField.m_lBarCode = 1 Then
                        oPDF.AddBarCode(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10, oField.m_rcRect.Height / 10, False, oField.m_strValue)
                    Else
                        oPDF.AddQRCode(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_lQRSize, oField.m_strValue)
                    End If
                End If
            Next

            ' Copy fields follow the same dispatch as constant fields, with the exact box size.
            For i = 0 To m_CopyFields.Count - 1
                oField = CType(m_CopyFields(i), CBaseField)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oField.m_bVisible, oField.m_iPageType, oField.m_lRelatePage)

                If bOK = True Then
                    If oField.m_Font.lfHeight > 0 Then
                        oPDF.FontSize = oField.m_Font.lfHeight / 10
                    End If
                    If oField.m_lBarCode = 0 Then
                        If oField.m_bWaterMark = False Then
                            If oField.m_bAutoWidth = True Then
                                oPDF.AddText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_strValue, oField.m_Font.lfHeight, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb)
                            Else
                                oPDF.AddMultiText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10, oField.m_rcRect.Height / 10, oField.m_strValue, oField.m_lDTFormat, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb, oField.m_Font.lfWeight)
                            End If
                        Else
                            oPDF.AddMarkText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_strValue, oField.m_Font.lfHeight, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb)
                        End If
                    ElseIf oField.m_lBarCode = 1 Then
                        oPDF.AddBarCode(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10, oField.m_rcRect.Height / 10, False, oField.m_strValue)
                    Else
                        oPDF.AddQRCode(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_lQRSize, oField.m_strValue)
                    End If
                End If
            Next

            ' Outside fields hold the application values copied in by SubPrcAfterLoadTemplet.
            For i = 0 To m_OutsideFields.Count - 1
                oField = CType(m_OutsideFields(i), CBaseField)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oField.m_bVisible, oField.m_iPageType, oField.m_lRelatePage)

                If bOK = True Then
                    If oField.m_Font.lfHeight > 0 Then
                        oPDF.FontSize = oField.m_Font.lfHeight / 10
                    End If
                    If oField.m_lBarCode = 0 Then
                        If oField.m_bWaterMark = False Then
                            If oField.m_bAutoWidth = True Then
                                oPDF.AddText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_strValue, oField.m_Font.lfHeight, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb)
                            Else
                                oPDF.AddMultiText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10 + 2, oField.m_rcRect.Height / 10 + 2, oField.m_strValue, oField.m_lDTFormat, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb, oField.m_Font.lfWeight)
                            End If
                        Else
                            oPDF.AddMarkText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_strValue, oField.m_Font.lfHeight, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb)
                        End If
                    ElseIf oField.m_lBarCode = 1 Then
                        oPDF.AddBarCode(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10 + 2, oField.m_rcRect.Height / 10 + 2, False, oField.m_strValue)
                    Else
                        oPDF.AddQRCode(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_lQRSize, oField.m_strValue)
                    End If
                End If
            Next

            ' Total fields use the enlarged box like inside fields.
            For i = 0 To m_TotalFields.Count - 1
                oField = CType(m_TotalFields(i), CBaseField)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oField.m_bVisible, oField.m_iPageType, oField.m_lRelatePage)

                If bOK = True Then
                    If oField.m_Font.lfHeight > 0 Then
                        oPDF.FontSize = oField.m_Font.lfHeight / 10
                    End If
                    If oField.m_lBarCode = 0 Then
                        If oField.m_bWaterMark = False Then
                            If oField.m_bAutoWidth = True Then
                                oPDF.AddText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_strValue, oField.m_Font.lfHeight, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb)
                            Else
                                oPDF.AddMultiText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10 + 2, oField.m_rcRect.Height / 10 + 2, oField.m_strValue, oField.m_lDTFormat, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb, oField.m_Font.lfWeight)
                            End If
                        Else
                            oPDF.AddMarkText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_strValue, oField.m_Font.lfHeight, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb)
                        End If
                    ElseIf oField.m_lBarCode = 1 Then
                        oPDF.AddBarCode(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10 + 2, oField.m_rcRect.Height / 10 + 2, False, oField.m_strValue)
                    Else
                        oPDF.AddQRCode(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_lQRSize, oField.m_strValue)
                    End If
                End If
            Next

            ' Column fields are handled the same way as total fields.
            For i = 0 To m_ColumnFields.Count - 1
                oField = CType(m_ColumnFields(i), CBaseField)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oField.m_bVisible, oField.m_iPageType, oField.m_lRelatePage)

                If bOK = True Then
                    If oField.m_Font.lfHeight > 0 Then
                        oPDF.FontSize = oField.m_Font.lfHeight / 10
                    End If
                    If oField.m_lBarCode = 0 Then
                        If oField.m_bWaterMark = False Then
                            If oField.m_bAutoWidth = True Then
                                oPDF.AddText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_strValue, oField.m_Font.lfHeight, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb)
                            Else
                                oPDF.AddMultiText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10 + 2, oField.m_rcRect.Height / 10 + 2, oField.m_strValue, oField.m_lDTFormat, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb, oField.m_Font.lfWeight)
                            End If
                        Else
                            oPDF.AddMarkText(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_strValue, oField.m_Font.lfHeight, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb)
                        End If
                    ElseIf oField.m_lBarCode = 1 Then
                        oPDF.AddBarCode(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10 + 2, oField.m_rcRect.Height / 10 + 2, False, oField.m_strValue)
                    Else
                        oPDF.AddQRCode(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_lQRSize, oField.m_strValue)
                    End If
                End If
            Next

        Catch ex As Exception
            ' The failure is recorded in the debug log and the caller continues with the grids for
            ' that page.
            G_objService.Sys_WriteDebug("SubMakePDFFields", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 输出Word
    ''' </summary>
    Private Sub SubMakeWordFields(ByVal oExpWord As ExpWord, ByVal lPage As Integer)
        Dim i As Integer
        Dim oRect As CBaseLineRect
        Dim oLine As CBaseLineRect
        Dim oField As CBaseField
        Dim bOK As Boolean = True
        Try

            ' Word counterpart of SubMakePDFFields. Rects and lines are drawn the same way, but
            ' every field becomes one AddField box enlarged by 0.3 mm, and no font-size, watermark
            ' or auto-width handling is applied.
            For i = 0 To m_Rects.Count - 1
                oRect = CType(m_Rects(i), CBaseLineRect)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oRect.m_bVisible, oRect.m_iPageType, oRect.m_lRelatePage)
                If bOK = True Then

                    oExpWord.AddRect(0.3 * oRect.m_lBorderWidth, oRect.m_rcRect.Left / 10, oRect.m_rcRect.Top / 10, oRect.m_rcRect.Width / 10, oRect.m_rcRect.Height / 10)
                End If
            Next

            For i = 0 To m_Lines.Count - 1
                oLine = CType(m_Lines(i), CBaseLineRect)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oLine.m_bVisible, oLine.m_iPageType, oLine.m_lRelatePage)
                If bOK = True Then
                    ' Same endpoint convention as the PDF line: Left/Top to Right/Bottom, with no
                    ' colour argument.
                    oExpWord.AddLine(0.3 * oLine.m_lBorderWidth, oLine.m_rcRect.Left / 10, oLine.m_rcRect.Top / 10, oLine.m_rcRect.Right / 10, oLine.m_rcRect.Bottom / 10)
                End If
            Next

            For i = 0 To m_InsideFields.Count - 1
                oField = CType(m_InsideFields(i), CBaseField)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oField.m_bVisible, oField.m_iPageType, oField.m_lRelatePage)

                If bOK = True Then

                    ' Inside fields are written only when m_lBarCode is 0. Barcode and QR kinds
                    ' produce nothing in Word output.
                    If oField.m_lBarCode = 0 Then
                        oExpWord.AddField(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10 + 0.3, oField.m_rcRect.Height / 10 + 0.3, oField.m_strValue, oField.m_lDTFormat, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb, oField.m_Font.lfWeight)
                    ElseIf oField.m_lBarCode = 1 Then
                    End If
                End If
            Next

            ' Constant, copy, outside, total and column fields are written as text whatever their
            ' barcode setting.
            For i = 0 To m_ConstFields.Count - 1
                oField = CType(m_ConstFields(i), CBaseField)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oField.m_bVisible, oField.m_iPageType, oField.m_lRelatePage)
                If bOK = True Then
                    oExpWord.AddField(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10 + 0.3, oField.m_rcRect.Height / 10 + 0.3, oField.m_strValue, oField.m_lDTFormat, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb, oField.m_Font.lfWeight)
                End If
            Next

            For i = 0 To m_CopyFields.Count - 1
                oField = CType(m_CopyFields(i), CBaseField)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oField.m_bVisible, oField.m_iPageType, oField.m_lRelatePage)
                If bOK = True Then
                    oExpWord.AddField(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10 + 0.3, oField.m_rcRect.Height / 10 + 0.3, oField.m_strValue, oField.m_lDTFormat, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb, oField.m_Font.lfWeight)
                End If
            Next

            For i = 0 To m_OutsideFields.Count - 1
                oField = CType(m_OutsideFields(i), CBaseField)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oField.m_bVisible, oField.m_iPageType, oField.m_lRelatePage)
                If bOK = True Then
                    oExpWord.AddField(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10 + 0.3, oField.m_rcRect.Height / 10 + 0.3, oField.m_strValue, oField.m_lDTFormat, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb, oField.m_Font.lfWeight)
                End If
            Next

            For i = 0 To m_TotalFields.Count - 1
                oField = CType(m_TotalFields(i), CBaseField)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oField.m_bVisible, oField.m_iPageType, oField.m_lRelatePage)
                If bOK = True Then
                    oExpWord.AddField(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10 + 0.3, oField.m_rcRect.Height / 10 + 0.3, oField.m_strValue, oField.m_lDTFormat, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb, oField.m_Font.lfWeight)
                End If
            Next

            For i = 0 To m_ColumnFields.Count - 1
                oField = CType(m_ColumnFields(i), CBaseField)
                bOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oField.m_bVisible, oField.m_iPageType, oField.m_lRelatePage)
                If bOK = True Then
                    oExpWord.AddField(oField.m_rcRect.Left / 10, oField.m_rcRect.Top / 10 - 1, oField.m_rcRect.Width / 10 + 0.3, oField.m_rcRect.Height / 10 + 0.3, oField.m_strValue, oField.m_lDTFormat, oField.m_Font.lfHeight / 10, oField.m_Font.lfFaceName, oField.m_lColor.ToArgb, oField.m_Font.lfWeight)
                End If
            Next

        Catch ex As Exception
            G_objService.Sys_WriteDebug("SubMakePDFFields", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes every constant field's text for lCurrPage through SubGetConstFieldString, using
    ''' the paper settings. MakeToPDF calls it before layout and again for each page drawn.
    ''' </summary>
    Private Sub SubResetConstValue(ByVal lCurrPage As Integer)
        Dim i As Integer
        Dim oField As CBaseField
        For i = 0 To m_ConstFields.Count - 1
            oField = CType(m_ConstFields(i), CBaseField)
            oField.m_strValue = SubGetConstFieldString(G_objService, oField.m_conType, m_TempletPaper, lCurrPage)
        Next
    End Sub

    ''' <summary>
    ''' Handler for the exporter's GridNewPage event. Its body does no work.
    ''' </summary>
    Private Sub oPDF_GridNewPage(ByVal lPage As Integer) Handles oPDF.GridNewPage
    End Sub

    ''' <summary>
    ''' 计算所有位置
    ''' </summary>
    Private Sub CaculateAllField(ByVal bPDF As Boolean)
        ' Lays out everything that depends on grid size. Grids are first sized, then paged:
        ' unrelated grids before related ones. Items tied to a grid are then moved below that
        ' grid's bottom and given a page. Finally the total page count is set. Exceptions are
        ' logged and leave m_iTotalPage as last set.
        Dim i As Integer
        Dim j As Integer
        Dim oGrid As CBaseGrid
        Dim oGrid2 As CBaseGrid
        Dim oGrid3 As CBaseGrid
        Dim oRect As CBaseLineRect
        Dim dBottom As Single
        Dim lHei As Integer, lStartPage As Integer
        Dim oLine As CBaseLineRect
        Dim oField As CBaseField
        Dim oField2 As CBaseField
        Dim oField3 As CBaseField
        Dim oField4 As CBaseField
        Dim oColField As CBaseField
        Dim lWid As Integer
        Dim oPic As CBasePicture

        Try
            ' bPDF True measures row heights for PDF. False builds the grid data for Word output.
            ' Invisible grids are not prepared.
            For i = 0 To m_Headers.Count - 1
                oGrid = CType(m_Headers(i), CBaseGrid)
                If oGrid.m_bVisible = True Then
                    If bPDF = True Then
                        oGrid.MakeCaculateHeight(m_TempletPaper)
                    Else
                        oGrid.MakeGridData()
                    End If
                End If
            Next

            ' Grids not tied to another grid are paged first, so their bottom and page values
            ' exist when related grids are paged.
            For i = 0 To m_Headers.Count - 1
                oGrid = CType(m_Headers(i), CBaseGrid)
                If oGrid.m_bRelateTable = False And oGrid.m_bVisible = True Then
                    oGrid.MakeCaculatePage(m_TempletPaper, m_Headers)
                End If
            Next

            ' Related grids are paged in ascending m_lRelateOrderIdx from 0 to Count-1. A grid
            ' whose order index falls outside that range is never paged.
            For i = 0 To m_Headers.Count - 1
                For j = 0 To m_Headers.Count - 1
                    oGrid2 = CType(m_Headers(j), CBaseGrid)
                    If oGrid2.m_lRelateOrderIdx = i Then
                        If oGrid2.m_bRelateTable = True And oGrid2.m_bVisible = True Then
                            oGrid2.MakeCaculatePage(m_TempletPaper, m_Headers)
                        End If
                    End If
                Next
            Next

            ' Each rect tied to a valid grid index is placed relative to that grid's m_dBottom.
            ' The page index is m_iGridPages plus the grid's m_lRelatePage minus 1, or one page
            ' later when the rect does not fit.
            For i = 0 To m_Rects.Count - 1
                oRect = CType(m_Rects(i), CBaseLineRect)
                If oRect.m_bRelateTable = True And oRect.m_lRelateIdx >= 0 And oRect.m_lRelateIdx < m_Headers.Count Then
                    lHei = oRect.m_rcRect.Height
                    oGrid2 = CType(m_Headers(oRect.m_lRelateIdx), CBaseGrid)
                    dBottom = oGrid2.m_dBottom
                    lStartPage = oGrid2.m_iGridPages
                    ' Worked case with paper length 2970 and bottom margin 100: grid bottom 2500,
                    ' offset 50 and height 300 give 2950, which is within 2970, so Y becomes 2550
                    ' on the grid's last page.
                    If dBottom + oRect.m_lRelateTop + lHei + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                        oRect.m_rcRect.Y = dBottom + oRect.m_lRelateTop
                        oRect.m_rcRect.Height = lHei
                        oRect.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1
                    Else
                        ' With height 400 the total 3050 overflows. The offset alone still fits,
                        ' since 2650 is within 2970, so the rect goes to the top margin of the
                        ' next page.
                        If dBottom + oRect.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                            oRect.m_rcRect.Y = m_TempletPaper.m_rcMargin.Top
                            oRect.m_rcRect.Height = lHei
                            oRect.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        Else
                            ' When even the offset overflows, Y is the overflow amount. For
                            ' example, grid bottom 2900, offset 50 and height 400 give
                            ' 2900+50+400+100-2970 = 480 on the next page.
                            oRect.m_rcRect.Y = dBottom + oRect.m_lRelateTop + lHei + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) - m_TempletPaper.m_iPaperLength
                            oRect.m_rcRect.Height = lHei
                            oRect.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        End If
                    End If
                End If
            Next

            ' Lines are placed by the same rules as rects, with the line's rectangle height used
            ' for the fit test.
            For i = 0 To m_Lines.Count - 1
                oLine = CType(m_Lines(i), CBaseLineRect)
                If oLine.m_bRelateTable = True And oLine.m_lRelateIdx >= 0 And oLine.m_lRelateIdx < m_Headers.Count Then
                    lHei = oLine.m_rcRect.Height
                    oGrid3 = CType(m_Headers(oLine.m_lRelateIdx), CBaseGrid)
                    dBottom = oGrid3.m_dBottom
                    lStartPage = oGrid3.m_iGridPages
                    If dBottom + oLine.m_lRelateTop + lHei + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                        oLine.m_rcRect.Y = dBottom + oLine.m_lRelateTop
                        oLine.m_rcRect.Height = lHei
                        oLine.m_lRelatePage = lStartPage + oGrid3.m_lRelatePage - 1
                    Else
                        If dBottom + oLine.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                            oLine.m_rcRect.Y = m_TempletPaper.m_rcMargin.Top
                            oLine.m_rcRect.Height = lHei
                            oLine.m_lRelatePage = lStartPage + oGrid3.m_lRelatePage - 1 + 1
                        Else
                            ' In the line overflow case, the absolute top margin is added to the
                            ' overflow amount, which the rect case does not add.
                            oLine.m_rcRect.Y = Math.Abs(m_TempletPaper.m_rcMargin.Top) + dBottom + oLine.m_lRelateTop + lHei + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) - m_TempletPaper.m_iPaperLength
                            oLine.m_rcRect.Height = lHei
                            oLine.m_lRelatePage = lStartPage + oGrid3.m_lRelatePage - 1 + 1
                        End If
                    End If
                End If
            Next

            '内部变量
            For i = 0 To m_InsideFields.Count - 1
                ' For fields the fit test leaves out the field height. A field is placed right
                ' below the grid whenever bottom plus offset plus bottom margin is within the
                ' paper length.
                oField = CType(m_InsideFields(i), CBaseField)
                If oField.m_bRelateTable = True And oField.m_lRelateIdx >= 0 And oField.m_lRelateIdx < m_Headers.Count Then
                    lHei = oField.m_rcRect.Height
                    oGrid2 = CType(m_Headers(oField.m_lRelateIdx), CBaseGrid)
                    dBottom = oGrid2.m_dBottom
                    lStartPage = oGrid2.m_iGridPages
                    If dBottom + oField.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                        oField.m_rcRect.Y = dBottom + oField.m_lRelateTop
                        oField.m_rcRect.Height = lHei
                        oField.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1
                    Else
                        If dBottom + oField.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                            oField.m_rcRect.Y = m_TempletPaper.m_rcMargin.Top
                            oField.m_rcRect.Height = lHei
                            oField.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        Else
                            ' In the overflow case, Y is the top margin plus the amount by which
                            ' bottom, offset and bottom margin exceed the paper length.
                            oField.m_rcRect.Y = Math.Abs(m_TempletPaper.m_rcMargin.Top) + dBottom + oField.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) - m_TempletPaper.m_iPaperLength
                            oField.m_rcRect.Height = lHei
                            oField.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        End If
                    End If
                End If
            Next

            '固定字段
            For i = 0 To m_ConstFields.Count - 1
                ' Constant fields are placed by the same rules as inside fields.
                oField2 = CType(m_ConstFields(i), CBaseField)
                If oField2.m_bRelateTable = True And oField2.m_lRelateIdx >= 0 And oField2.m_lRelateIdx < m_Headers.Count Then
                    lHei = oField2.m_rcRect.Height
                    oGrid2 = CType(m_Headers(oField2.m_lRelateIdx), CBaseGrid)
                    dBottom = oGrid2.m_dBottom
                    lStartPage = oGrid2.m_iGridPages
                    If dBottom + oField2.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                        oField2.m_rcRect.Y = dBottom + oField2.m_lRelateTop
                        oField2.m_rcRect.Height = lHei
                        oField2.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1
                    Else
                        If dBottom + oField2.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                            oField2.m_rcRect.Y = m_TempletPaper.m_rcMargin.Top
                            oField2.m_rcRect.Height = lHei
                            oField2.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        Else
                            oField2.m_rcRect.Y = Math.Abs(m_TempletPaper.m_rcMargin.Top) + dBottom + oField2.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) - m_TempletPaper.m_iPaperLength
                            oField2.m_rcRect.Height = lHei
                            oField2.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        End If
                    End If
                End If
            Next


            ' Copy fields are placed by the same rules as inside fields.
            For i = 0 To m_CopyFields.Count - 1
                oField3 = CType(m_CopyFields(i), CBaseField)
                If oField3.m_bRelateTable = True And oField3.m_lRelateIdx >= 0 And oField3.m_lRelateIdx < m_Headers.Count Then
                    lHei = oField3.m_rcRect.Height
                    oGrid2 = CType(m_Headers(oField3.m_lRelateIdx), CBaseGrid)
                    dBottom = oGrid2.m_dBottom
                    lStartPage = oGrid2.m_iGridPages
                    If dBottom + oField3.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                        oField3.m_rcRect.Y = dBottom + oField3.m_lRelateTop
                        oField3.m_rcRect.Height = lHei
                        oField3.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1
                    Else
                        If dBottom + oField3.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                            oField3.m_rcRect.Y = m_TempletPaper.m_rcMargin.Top
                            oField3.m_rcRect.Height = lHei
                            oField3.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        Else
                            oField3.m_rcRect.Y = Math.Abs(m_TempletPaper.m_rcMargin.Top) + dBottom + oField3.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) - m_TempletPaper.m_iPaperLength
                            oField3.m_rcRect.Height = lHei
                            oField3.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        End If
                    End If
                End If
            Next

            '主表头外部自定义变量
            For i = 0 To m_OutsideFields.Count - 1
                ' Outside fields are placed by the same rules as inside fields.
                oField4 = CType(m_OutsideFields(i), CBaseField)
                If oField4.m_bRelateTable = True And oField4.m_lRelateIdx >= 0 And oField4.m_lRelateIdx < m_Headers.Count Then
                    lHei = oField4.m_rcRect.Height
                    oGrid2 = CType(m_Headers(oField4.m_lRelateIdx), CBaseGrid)
                    dBottom = oGrid2.m_dBottom
                    lStartPage = oGrid2.m_iGridPages
                    If dBottom + oField4.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                        oField4.m_rcRect.Y = dBottom + oField4.m_lRelateTop
                        oField4.m_rcRect.Height = lHei
                        oField4.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1
                    Else
                        If dBottom + oField4.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                            oField4.m_rcRect.Y = m_TempletPaper.m_rcMargin.Top
                            oField4.m_rcRect.Height = lHei
                            oField4.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        Else
                            oField4.m_rcRect.Y = Math.Abs(m_TempletPaper.m_rcMargin.Top) + dBottom + oField4.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) - m_TempletPaper.m_iPaperLength
                            oField4.m_rcRect.Height = lHei
                            oField4.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        End If
                    End If
                End If
            Next

            ' Total fields are placed by the same rules as inside fields.
            For i = 0 To m_TotalFields.Count - 1
                oColField = CType(m_TotalFields(i), CBaseField)
                If oColField.m_bRelateTable = True And oColField.m_lRelateIdx >= 0 And oColField.m_lRelateIdx < m_Headers.Count Then
                    lHei = oColField.m_rcRect.Height
                    oGrid2 = CType(m_Headers(oColField.m_lRelateIdx), CBaseGrid)
                    dBottom = oGrid2.m_dBottom
                    lStartPage = oGrid2.m_iGridPages
                    If dBottom + oColField.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                        oColField.m_rcRect.Y = dBottom + oColField.m_lRelateTop
                        oColField.m_rcRect.Height = lHei
                        oColField.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1
                    Else
                        If dBottom + oColField.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                            oColField.m_rcRect.Y = m_TempletPaper.m_rcMargin.Top
                            oColField.m_rcRect.Height = lHei
                            oColField.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        Else
                            oColField.m_rcRect.Y = Math.Abs(m_TempletPaper.m_rcMargin.Top) + dBottom + oColField.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) - m_TempletPaper.m_iPaperLength
                            oColField.m_rcRect.Height = lHei
                            oColField.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        End If
                    End If
                End If
            Next

            ' Column fields are placed by the same rules as inside fields.
            For i = 0 To m_ColumnFields.Count - 1
                oColField = CType(m_ColumnFields(i), CBaseField)
                If oColField.m_bRelateTable = True And oColField.m_lRelateIdx >= 0 And oColField.m_lRelateIdx < m_Headers.Count Then
                    lHei = oColField.m_rcRect.Height
                    oGrid2 = CType(m_Headers(oColField.m_lRelateIdx), CBaseGrid)
                    dBottom = oGrid2.m_dBottom
                    lStartPage = oGrid2.m_iGridPages
                    If dBottom + oColField.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                        oColField.m_rcRect.Y = dBottom + oColField.m_lRelateTop
                        oColField.m_rcRect.Height = lHei
                        oColField.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1
                    Else
                        If dBottom + oColField.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                            oColField.m_rcRect.Y = m_TempletPaper.m_rcMargin.Top
                            oColField.m_rcRect.Height = lHei
                            oColField.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        Else
                            oColField.m_rcRect.Y = Math.Abs(m_TempletPaper.m_rcMargin.Top) + dBottom + oColField.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) - m_TempletPaper.m_iPaperLength
                            oColField.m_rcRect.Height = lHei
                            oColField.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        End If
                    End If
                End If
            Next


            For i = 0 To m_Pictures.Count - 1
                oPic = CType(m_Pictures(i), CBasePicture)
                If oPic.m_bRelateTable = True And oPic.m_lRelateIdx >= 0 And oPic.m_lRelateIdx < m_Headers.Count Then
                    ' For pictures the measured image height m_lPicHei takes part in the fit test,
                    ' and only the top is moved. The rect example applies with this height.
                    lWid = oPic.m_lPicHei
                    oGrid2 = CType(m_Headers(oPic.m_lRelateIdx), CBaseGrid)
                    dBottom = oGrid2.m_dBottom
                    lStartPage = oGrid2.m_iGridPages
                    If dBottom + oPic.m_lRelateTop + lWid + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                        oPic.m_iPicTop = dBottom + oPic.m_lRelateTop

                        oPic.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1
                    Else
                        If dBottom + oPic.m_lRelateTop + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) <= m_TempletPaper.m_iPaperLength Then
                            oPic.m_iPicTop = m_TempletPaper.m_rcMargin.Top

                            oPic.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        Else
                            oPic.m_iPicTop = dBottom + oPic.m_lRelateTop + lWid + Math.Abs(m_TempletPaper.m_rcMargin.Bottom) - m_TempletPaper.m_iPaperLength

                            oPic.m_lRelatePage = lStartPage + oGrid2.m_lRelatePage - 1 + 1
                        End If
                    End If
                End If
            Next

            ' The computed count is raised to at least 1 and then to m_iMinPages. For example, 2
            ' pages with MinPages 3 give 3.
            m_TempletPaper.m_iTotalPage = SubCaculateTotalPage()
            If m_TempletPaper.m_iTotalPage < 1 Then m_TempletPaper.m_iTotalPage = 1
            If m_TempletPaper.m_iMinPages > m_TempletPaper.m_iTotalPage Then m_TempletPaper.m_iTotalPage = m_TempletPaper.m_iMinPages
        Catch ex As Exception
            G_objService.Sys_WriteDebug("CaculateAllField", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether MakeToPDF emits a page. With fewer than two minimum pages, or for page 1,
    ''' every page prints. Otherwise a page prints when a visible copy, outside, total or column
    ''' field drawn on it has text, or a visible grid puts a row on it.
    ''' </summary>
    Private Function IsPagePrint(ByVal lPage As Integer) As Boolean
        Dim i, j As Integer
        Dim oCFD As CBaseField
        Dim oAFD As CBaseField
        Dim oTFD As CBaseField
        Dim oFD As CBaseField
        Dim IsOK As Boolean
        Dim oGrid As CBaseGrid
        Dim oRowPage() As Integer

        ' A template with MinPages 0 or 1 prints every page up to m_iTotalPage.
        If m_TempletPaper.m_iMinPages < 2 Then
            IsPagePrint = True
            Return IsPagePrint
        End If

        If lPage = 1 Then
            IsPagePrint = True
            Return IsPagePrint
        End If

        IsOK = True

        ' Constant and inside fields are not consulted, so a page holding only those is skipped
        ' when MinPages is 2 or more.
        For i = 0 To m_CopyFields.Count - 1
            oCFD = CType(m_CopyFields(i), CBaseField)
            IsOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oCFD.m_bVisible, oCFD.m_iPageType, oCFD.m_lRelatePage)
            If IsOK = True And oCFD.m_strValue.Length > 0 Then
                IsPagePrint = True
                Return IsPagePrint
            End If
        Next

        '只要有一个可见外部自定字段不为空，就可打印
        For i = 0 To m_OutsideFields.Count - 1
            oAFD = CType(m_OutsideFields(i), CBaseField)
            IsOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oAFD.m_bVisible, oAFD.m_iPageType, oAFD.m_lRelatePage)
            If IsOK = True And oAFD.m_strValue.Length > 0 Then
                IsPagePrint = True
                Return IsPagePrint
            End If
        Next

        '只要有一个可见合计字段不为空，就可打印
        For i = 0 To m_TotalFields.Count - 1
            oTFD = CType(m_TotalFields(i), CBaseField)
            IsOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oTFD.m_bVisible, oTFD.m_iPageType, oTFD.m_lRelatePage)
            If IsOK = True And oTFD.m_strValue.Length > 0 Then
                IsPagePrint = True
                Return IsPagePrint
            End If
        Next

        For i = 0 To m_ColumnFields.Count - 1
            oFD = CType(m_ColumnFields(i), CBaseField)
            IsOK = IsDraw(m_TempletPaper.m_iTotalPage, lPage, oFD.m_bVisible, oFD.m_iPageType, oFD.m_lRelatePage)
            If IsOK = True And oFD.m_strValue.Length > 0 Then
                IsPagePrint = True
                Return IsPagePrint
            End If
        Next

        '只要有一个可见表格的分布表中在该页出现了数据，就可打印
        For i = 0 To m_Headers.Count - 1
            ' oArrRowPage lists the page number of each grid row. Any entry equal to lPage makes
            ' the page printable.
            oGrid = CType(m_Headers(i), CBaseGrid)
            If oGrid.m_bVisible = True Then
                oRowPage = oGrid.oArrRowPage
                For j = 0 To oRowPage.Length - 1
                    If oRowPage(j) = lPage Then
                        IsPagePrint = True
                        Return IsPagePrint
                    End If
                Next
            End If
        Next

        IsPagePrint = False
    End Function

    ''' <summary>
    ''' 计算总页数
    ''' </summary>
    Private Function SubCaculateTotalPage() As Integer
        ' Takes the highest page any visible grid or grid-related item reaches. Items use
        ' m_lRelatePage plus 1 because their page index is 0-based, as IsDraw's lRelatePage + 1
        ' test shows.
        Dim i As Integer
        Dim lnwTotalPage As Integer = 1
        Try
            For i = 0 To m_Headers.Count - 1
                Dim oGrid As CBaseGrid = CType(m_Headers(i), CBaseGrid)
                If oGrid.m_bVisible = True Then
                    ' Only m_iGridPages is compared, but the stored value adds the grid's
                    ' m_lRelatePage. For example, a count of 1 with grid pages 3 and relate page 1
                    ' becomes 4, and a later grid with pages 2 leaves it at 4.
                    If lnwTotalPage < oGrid.m_iGridPages Then lnwTotalPage = oGrid.m_iGridPages + oGrid.m_lRelatePage
                End If
            Next

            For i = 0 To m_Rects.Count - 1
                Dim oRect As CBaseLineRect = CType(m_Rects(i), CBaseLineRect)
                If oRect.m_bVisible = True Then
                    ' A visible rect whose relate page is 2 makes the count at least 3.
                    If lnwTotalPage < oRect.m_lRelatePage + 1 Then lnwTotalPage = oRect.m_lRelatePage + 1
                End If
            Next

            For i = 0 To m_Lines.Count - 1
                Dim oLine As CBaseLineRect = CType(m_Lines(i), CBaseLineRect)
                If oLine.m_bVisible = True Then
                    If lnwTotalPage < oLine.m_lRelatePage + 1 Then lnwTotalPage = oLine.m_lRelatePage + 1
                End If
            Next

            For i = 0 To m_InsideFields.Count - 1
                Dim oField As CBaseField = CType(m_InsideFields(i), CBaseField)
            Next

            For i = 0 To m_ConstFields.Count - 1
                Dim oField As CBaseField = CType(m_ConstFields(i), CBaseField)
                If oField.m_bVisible = True Then
                    If lnwTotalPage < oField.m_lRelatePage + 1 Then lnwTotalPage = oField.m_lRelatePage + 1
                End If
            Next

            For i = 0 To m_CopyFields.Count - 1
                Dim oField As CBaseField = CType(m_CopyFields(i), CBaseField)
                If oField.m_bVisible = True Then
                    If lnwTotalPage < oField.m_lRelatePage + 1 Then lnwTotalPage = oField.m_lRelatePage + 1
                End If
            Next


            For i = 0 To m_OutsideFields.Count - 1
                Dim oField As CBaseField = CType(m_OutsideFields(i), CBaseField)
                If oField.m_bVisible = True Then
                    If lnwTotalPage < oField.m_lRelatePage + 1 Then lnwTotalPage = oField.m_lRelatePage + 1
                End If
            Next

            For i = 0 To m_TotalFields.Count - 1
                Dim oField As CBaseField = CType(m_TotalFields(i), CBaseField)
                If oField.m_bVisible = True Then
                    If lnwTotalPage < oField.m_lRelatePage + 1 Then lnwTotalPage = oField.m_lRelatePage + 1
                End If
            Next

            For i = 0 To m_ColumnFields.Count - 1
                Dim oField As CBaseField = CType(m_ColumnFields(i), CBaseField)
                If oField.m_bVisible = True Then
                    If lnwTotalPage < oField.m_lRelatePage + 1 Then lnwTotalPage = oField.m_lRelatePage + 1
                End If
            Next

            SubCaculateTotalPage = lnwTotalPage
        Catch ex As Exception
            G_objService.Sys_WriteDebug("CaculateTotalPage", ex.Message)
            ' On any exception the count falls back to 1, which CaculateAllField may then raise to
            ' MinPages.
            SubCaculateTotalPage = 1
        End Try
    End Function

    ''' <summary>
    ''' Decides whether an item appears on page iPage. Invisible items never draw. Otherwise
    ''' iPageType chooses the rule: 0 for the item's related page, 1 for every page, 2 for the last
    ''' page, and any other value for one fixed page.
    ''' </summary>
    Private Function IsDraw(ByVal iTotalPage As Integer, ByVal iPage As Integer, ByVal bVisible As Boolean, ByVal iPageType As Integer, ByVal lRelatePage As Integer) As Boolean
        If bVisible = False Then
            IsDraw = False
            Return False
        End If
        Select Case iPageType
            '指定页
            Case 0
                ' lRelatePage is 0-based. For example, 0 draws on page 1 and 2 draws on page 3.
                If iPage = lRelatePage + 1 Then
                    IsDraw = True
                    Return IsDraw
                End If
            '所有页
            Case 1
                IsDraw = True
                Return IsDraw
            '最后页
            Case 2
                ' The last page is iTotalPage as passed in, normally m_TempletPaper.m_iTotalPage
                ' from CaculateAllField.
                If iPage = iTotalPage Then
                    IsDraw = True
                    Return IsDraw
                End If
            '第几页
            Case Else
                ' Values of 10 or more encode a fixed page as 10 plus n. For example, 13 draws
                ' only on page 3. Values 3 to 10 or negative values map to page 0 or below and
                ' never match.
                If iPage = iPageType - 10 Then
                    IsDraw = True
                    Return IsDraw
                End If
        End Select
        IsDraw = False
        Return IsDraw
    End Function

    ''' <summary>
    ''' Draws one PDF page: page break, per-page constant values, pictures, fields, then every
    ''' visible grid's rows for that page. Pictures and fields are issued before the grids.
    ''' </summary>
    Private Sub SubMakePage(ByVal lPageIdx As Integer)
        Dim i As Integer
        Dim oGrid As CBaseGrid
        Dim imaColAlign() As Integer
        Dim imaRowAlign() As Integer
        Dim rcaColWid() As Single
        Dim oTable As DataTable
        Dim dBegin As Single

        ' Only pages after the first call AddPage, so page 1 is drawn onto the page oPDF already
        ' holds.
        If lPageIdx <> 1 Then
            oPDF.AddPage()
        End If

        ' Constant values must be refreshed before SubMakePDFFields so that page-dependent text
        ' matches lPageIdx.
        SubResetConstValue(lPageIdx)
        SubMakePDFPics(lPageIdx)
        SubMakePDFFields(lPageIdx)

        For i = 0 To m_Headers.Count - 1
            oGrid = CType(m_Headers(i), CBaseGrid)
            If oGrid.m_bVisible = True Then
                oTable = oGrid.oDataRet
                ' Column widths and alignments are requested for the column count of oDataRet, the
                ' table actually drawn, not for m_oDataTable.
                rcaColWid = oGrid.MakeGetParaWid(oTable.Columns.Count)
                imaColAlign = oGrid.MakeGetParaAlign(oTable.Columns.Count)
                imaRowAlign = oGrid.oArrRowPage
                dBegin = oGrid.m_iHeaderTop / 10
                ' On pages after the grid's start page the grid continues from the top margin. For
                ' example, with m_lRelatePage 1 the grid starts page 2 at m_iHeaderTop and page 3
                ' at the margin.
                If lPageIdx > 1 And lPageIdx > oGrid.m_lRelatePage + 1 Then dBegin = m_TempletPaper.m_rcMargin.Top / 10
                ' Positions go in millimetres and font heights in tenths. The exporter receives
                ' lPageIdx and oArrRowPage so it can pick the rows belonging to this page.
                oPDF.AddGridNew(lPageIdx, oGrid.m_iHeaderLeft / 10, dBegin, rcaColWid, imaColAlign, oGrid.m_lRelatePage, oGrid.oArrRowPage, oTable, oGrid.m_bPrintGridLine, oGrid.m_DataFont.lfHeight / 10, oGrid.m_bPrintHeader, oGrid.m_HeaderFont.lfHeight / 10)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 输出Word
    ''' </summary>
    Private Sub SubMakePageWord(ByVal oExpWord As ExpWord, ByVal lPageIdx As Integer)
        ' Word counterpart of SubMakePage. No pictures are drawn, and widths are converted to
        ' Double because ExpWord.AddGrid takes a Double array.
        Dim i, j As Integer
        Dim oGrid As CBaseGrid
        Dim imaColAlign() As Integer
        Dim imaRowAlign() As Integer
        Dim rcaColWid() As Single
        Dim rcaColWid2() As Double
        Dim oTable As DataTable
        Dim dBegin As Single

        If lPageIdx <> 1 Then
            oPDF.AddPage()
        End If

        SubResetConstValue(lPageIdx)
        SubMakeWordFields(oExpWord, lPageIdx)

        For i = 0 To m_Headers.Count - 1
            oGrid = CType(m_Headers(i), CBaseGrid)
            If oGrid.m_bVisible = True Then
                oTable = oGrid.oDataRet
                rcaColWid = oGrid.MakeGetParaWid(oTable.Columns.Count)
                imaColAlign = oGrid.MakeGetParaAlign(oTable.Columns.Count)
                imaRowAlign = oGrid.oArrRowPage
                dBegin = oGrid.m_iHeaderTop / 10
                If lPageIdx > 1 And lPageIdx > oGrid.m_lRelatePage + 1 Then dBegin = m_TempletPaper.m_rcMargin.Top / 10

                ' ReDim with the length as upper bound makes one more element than rcaColWid, and
                ' that last element stays 0.
                ReDim rcaColWid2(rcaColWid.Length)
                For j = 0 To rcaColWid.Length - 1
                    rcaColWid2(j) = rcaColWid(j)
                Next

                oExpWord.AddGrid(lPageIdx, oGrid.m_iHeaderLeft / 10, dBegin, rcaColWid2, imaColAlign, oGrid.m_lRelatePage, oGrid.oArrRowPage, oTable, oGrid.m_bPrintGridLine, oGrid.m_DataFont.lfHeight / 10, oGrid.m_bPrintHeader, oGrid.m_HeaderFont.lfHeight / 10)

            End If
        Next
    End Sub


    ''' <summary>
    ''' 像素转化为0.1毫米
    ''' </summary>
    ''' <param name="lPix">像素</param>
    Private Function SubCvtPix2MM(ByVal lPix As Integer) As Single
        ' Converts pixels to tenths of a millimetre as pixels * 25.4 * 10 / pixels-per-inch,
        ' reading the density from System.Drawing (a new bitmap has the screen's). For example, 96 pixels at
        ' 96 per inch give 254, which is 25.4 mm.
        Dim iRatex As Integer = CInt(System.Drawing.Graphics.FromImage(New System.Drawing.Bitmap(1, 1)).DpiX)
        SubCvtPix2MM = lPix * 25.4 * 10 / iRatex
    End Function

    ''' <summary>
    ''' 转换文件名中的自定义变量
    ''' </summary>
    Public Function MakeCvtFileName(ByVal strFileName As String) As String
        ' Replaces each <@appfield(n)@> marker in a file name with the value of application row n.
        ' Matching is case-insensitive for detection only, as in PrcExcelApp.
        Dim strFindStr As String = "<@appfield("
        Dim lWk As Integer
        Dim lCount As Integer
        Dim i As Integer

        lWk = InStr(strFileName.ToLower, strFindStr)
        If lWk > 0 Then
            ' The occurrence count only sets how many times PrcExcelApp runs. Each run substitutes
            ' all copies of the first marker it finds.
            lCount = G_objService.SB_SeperateGetCount(strFileName.ToLower, strFindStr)
            For i = 0 To lCount - 1
                strFileName = PrcExcelApp(strFileName)
            Next
        End If

        Return strFileName
    End Function

    ''' <summary>
    ''' 输出Excel
    ''' </summary>
    Public Function MakeToExcel(ByVal oStream As System.IO.Stream, ByVal strFileName As String, ByVal strXMLData As String) As Boolean
        ' Fills an .xls template read from strFileName and writes the workbook to oStream.
        ' Application markers are substituted in every cell, grid marker rows are expanded
        ' bottom-up, and the marker rows are then removed. Any exception is logged and the
        ' function returns False.
        Dim oFstream As System.IO.FileStream
        Dim i, j As Integer
        Dim oSheet As NPOI.HSSF.UserModel.HSSFSheet
        Dim strValue As String
        Dim oWB As NPOI.HSSF.UserModel.HSSFWorkbook
        Dim oRow As NPOI.SS.UserModel.IRow
        Dim oCell As NPOI.SS.UserModel.ICell
        Dim strCvt As String
        Dim oRow2 As NPOI.SS.UserModel.IRow
        Dim oCell2 As NPOI.SS.UserModel.ICell
        Dim strCvt2 As String

        Dim lExRows As Integer
        Dim lDelRow As Integer

        Try

            ' Same data preparation as the PDF path, without CaculateAllField. Excel output needs
            ' no layout or page count.
            If SubLoadData(strXMLData) = False Then
                Return False
            End If

            SubPrcAfterLoadTemplet()

            SubResetConstValue(1)
            ' The template opens read-only. HSSFWorkbook reads it fully in its constructor, so the
            ' stream can be closed right after.
            oFstream = New System.IO.FileStream(strFileName, FileMode.Open, FileAccess.Read)
            '创建HSSFWorkbook对象
            oWB = New HSSFWorkbook(oFstream)
            oFstream.Close()
            ' Only the first sheet is processed.
            oSheet = CType(oWB.GetSheetAt(0), HSSFSheet)
            '转换所有
            strValue = ""
            ' Rows run one past LastRowNum and cells one past LastCellNum. The extra indexes
            ' return Nothing and are skipped by the null checks.
            For i = 0 To oSheet.LastRowNum + 1
                oRow = oSheet.GetRow(i)
                If Not oRow Is Nothing Then
                    For j = 0 To oRow.LastCellNum + 1
                        oCell = oRow.GetCell(j)
                        If Not oCell Is Nothing Then
                            strCvt = oCell.ToString.Trim
                            If strCvt.Length > 0 Then
                                ' Every non-blank cell is rewritten as text through
                                ' SetCellValue(String), whether or not it held a marker.
                                oCell.SetCellValue(PrcExcelApp(strCvt))
                            End If
                        End If
                    Next
                End If
            Next

            ' Scans from the last row upward, so the rows PrcExcelGrid fills below a marker lie in
            ' rows already scanned.
            For i = oSheet.LastRowNum + 1 To 0 Step -1
                oRow2 = oSheet.GetRow(i)
                If Not oRow2 Is Nothing Then
                    For j = 0 To oRow2.LastCellNum + 1
                        oCell2 = oRow2.GetCell(j)
                        If Not oCell2 Is Nothing Then
                            strCvt2 = oCell2.ToString.Trim
                            If strCvt2.Length > 0 Then
                                PrcExcelGrid(oSheet, oCell2.RowIndex, oCell2.ColumnIndex, strCvt2)
                            End If
                        End If
                    Next
                End If
            Next

            lExRows = 0

            ' m_strExcelRow lists each expanded marker row in the order processed, which is
            ' bottom-up. m_strExcelRowCount lists the matching data row counts. Both end with a
            ' comma.
            If m_strExcelRow.Length > 0 Then
                ' Drops the trailing comma. For example, 12,4, becomes 12,4.
                m_strExcelRow = Left(m_strExcelRow, m_strExcelRow.Length - 1)
                m_strExcelRowCount = Left(m_strExcelRowCount, m_strExcelRowCount.Length - 1)

                ' Walks the recorded marker rows from the last recorded to the first. lExRows adds
                ' an offset derived from m_strExcelRowCount to the start row, as computed in the
                ' next lines.
                For i = G_objService.SB_SeperateGetCount(m_strExcelRow, ",") To 1 Step -1
                    lDelRow = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(m_strExcelRow, i, ","))
                    If i <> G_objService.SB_SeperateGetCount(m_strExcelRow, ",") Then
                        lExRows = lExRows + G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(m_strExcelRowCount, i - 1, ",")) - 1 - 1
                    End If
                    ' Shifts every row below the marker up by one, overwriting the marker row so
                    ' that only the data copies remain.
                    oSheet.ShiftRows(lDelRow + 1 + lExRows, oSheet.LastRowNum, -1)
                Next
            End If


            '保存Excel文件
            oWB.Write(oStream)
            Return True

        Catch ex As Exception
            ' After logging, the function falls through and returns False. Nothing is written to
            ' oStream if the failure came before Write.
            G_objService.Sys_WriteDebug("MakeToExcel", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' 处理用户自定义变量
    ''' </summary>
    Private Function PrcExcelApp(ByVal strValue As String) As String
        ' Substitutes one application marker in strValue. It finds the first <@appfield(
        ' case-insensitively, reads the index n up to the next ), and replaces every
        ' <@appfield(n)@> with column 1 of row n-1 of m_ArrApp. Otherwise the input is returned
        ' unchanged.
        Dim strResult As String
        Dim lWk As Integer
        Dim strFind As String
        Dim strFieldIdx As String
        Dim lApp As Integer = -1
        Dim strFindStr As String
        Dim strReplace As String
        PrcExcelApp = strValue

        strFindStr = "<@appfield("
        lWk = InStr(strValue.ToLower, strFindStr)
        If lWk > 0 Then
            ' Takes the text after the marker. For x<@appfield(2)@> (length 16, marker at 2,
            ' marker length 11): 16-2-11+1 = 4, giving 2)@>.
            strResult = Right(strValue, strValue.Length - lWk - strFindStr.Length + 1)
            lWk = InStr(strResult, ")")
            If lWk > 0 Then
                ' The index text includes the closing parenthesis, for example 2), and is handed
                ' to SB_MyVal.
                strFieldIdx = Left(strResult, lWk)
                lApp = G_objService.SB_MyVal(strFieldIdx)
                ' n must be between 1 and the number of rows in m_ArrApp.
                If lApp >= 1 And lApp <= m_ArrApp.Length / 2 Then

                    ' Rebuilds the full marker as <@appfield(n)@>. Replace uses the default binary
                    ' comparison, so only this lowercase spelling is substituted.
                    strFind = (strFindStr + CStr(lApp) + ")" + "@>")

                    lApp = lApp - 1

                    strReplace = m_ArrApp(lApp, 1)

                    strResult = Replace(strValue, strFind, strReplace)

                    PrcExcelApp = strResult
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Bookkeeping for MakeToExcel. m_strExcelGrid lists 0-based grid numbers already expanded, and
    ''' the other two strings list marker rows and data row counts, all comma-terminated. They are
    ''' instance fields and are not reset between calls.
    ''' </summary>
    Friend m_strExcelGrid As String = ""
    Friend m_strExcelRow As String = ""
    Friend m_strExcelRowCount As String = ""
    Friend m_DataGrid As New ArrayList
    ''' <summary>
    ''' Application caption/value rows. Declared with two rows and two columns, and replaced by
    ''' SubLoadDataApp whenever a DTApps node is loaded.
    ''' </summary>
    Friend m_ArrApp(1, 1) As String

    ''' <summary>
    ''' 处理Excel表格
    ''' </summary>
    Private Sub PrcExcelGrid(ByVal oSheet As NPOI.HSSF.UserModel.HSSFSheet, ByVal lRowIdx As Integer, ByVal lColIdx As Integer, ByVal strValue As String)
        ' Handles an Excel cell holding <@grid(g,c). On the first marker for grid g it inserts one
        ' styled blank copy of the marker row per data row. Each marker then fills the cells below
        ' it in its own column with data column c.
        Dim strResult As String
        Dim lWk As Integer
        Dim strFindStr As String

        Dim lTotalGrid As Integer = -1
        Dim lTotalCol As Integer = -1
        Dim i, j As Integer
        Dim oGrid As CBaseGrid
        Dim oRow As NPOI.SS.UserModel.IRow
        Dim oRow2 As NPOI.SS.UserModel.IRow

        strFindStr = "<@grid("
        lWk = InStr(strValue.ToLower, strFindStr)
        If lWk > 0 Then
            ' Same offset arithmetic as in PrcExcelApp. For a cell <@grid(2,3), strResult starts
            ' at 2,3) and is cut after the first ), giving 2,3).
            strResult = Right(strValue, strValue.Length - lWk - strFindStr.Length + 1)
            lWk = InStr(strResult, ")")
            If lWk > 0 Then
                strResult = Left(strResult, lWk)
                ' g and c are 1-based in the marker. The second item still carries the closing
                ' parenthesis when passed to SB_MyVal.
                lTotalGrid = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strResult, 1, ","))
                lTotalCol = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strResult, 2, ","))
                If lTotalGrid > 0 And lTotalGrid <= m_Headers.Count Then

                    oGrid = CType(m_Headers(lTotalGrid - 1), CBaseGrid)
                    ' c is checked against the DataTable column count, which matches the template
                    ' column count set up in SubLoadTempletGrid.
                    If lTotalCol > 0 And lTotalCol <= oGrid.m_oDataTable.Columns.Count Then
                        lTotalGrid = lTotalGrid - 1
                        lTotalCol = lTotalCol - 1
                        G_objService.Sys_WriteDebug("Grid Rows=", CStr(oGrid.m_oDataTable.Rows.Count))
                        ' Rows are copied only for the first marker of a grid. Later markers of
                        ' the same grid, in other columns of that row, reuse the rows already
                        ' made.
                        If InStr(m_strExcelGrid, CStr(lTotalGrid) + ",") <= 0 Then

                            '取第一行
                            oRow2 = oSheet.GetRow(lRowIdx)
                            '复制N行
                            For i = 0 To oGrid.m_oDataTable.Rows.Count - 1
                                ' With 3 data rows and the marker at row 4, rows 5, 6 and 7
                                ' receive copies of row 4.
                                oSheet.CopyRow(lRowIdx, lRowIdx + i + 1)
                            Next

                            For i = 0 To oGrid.m_oDataTable.Rows.Count - 1
                                oRow = oSheet.GetRow(lRowIdx + i + 1)
                                oRow.Height = oRow2.Height
                                For j = 0 To oRow2.LastCellNum - 1
                                    If Not oRow2.GetCell(j) Is Nothing Then

                                        ' Each copied cell takes the marker row's style and cell
                                        ' type and is emptied, so no marker text survives in the
                                        ' data rows.
                                        oRow.GetCell(j).CellStyle = oRow2.GetCell(j).CellStyle
                                        oRow.GetCell(j).SetCellType(oRow2.GetCell(j).CellType)
                                        oRow.GetCell(j).SetCellValue("")
                                    End If
                                Next
                            Next

                            ' Records the grid, marker row and row count. MakeToExcel later reads
                            ' the last two to remove marker rows.
                            m_strExcelGrid = m_strExcelGrid + CStr(lTotalGrid) + ","
                            m_strExcelRow = m_strExcelRow + CStr(lRowIdx) + ","
                            m_strExcelRowCount = m_strExcelRowCount + CStr(oGrid.m_oDataTable.Rows.Count) + ","

                        End If

                        ' Writes data column c of each row as text into this marker's column. Row
                        ' i of the DataTable goes to sheet row lRowIdx+i+1.
                        For i = 0 To oGrid.m_oDataTable.Rows.Count - 1
                            oRow = oSheet.GetRow(lRowIdx + i + 1)
                            oRow.GetCell(lColIdx).SetCellValue(oGrid.m_oDataTable.Rows(i).Item(lTotalCol).ToString)
                        Next

                    End If

                End If
            End If
        End If

    End Sub

End Class
