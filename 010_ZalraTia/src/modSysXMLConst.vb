''' <summary>
''' Names the elements and attributes of the XML print document, so the code that writes it and the
''' code that reads it agree on them. The standard attributes StdCnt, StdCap and StdVal carry
''' counts, captions and values on the data nodes. The DT and Data names lay out the data part: a
''' DTGrds container holds grid elements, and each grid holds a DTCols column list and a DTRows row
''' list whose items get a numeric suffix. DataApp items hold the single-value fields. The template,
''' paper, field, line, picture, grid and column names describe the template layout.
''' </summary>
Module modSysXMLConst

    ''' <summary>
    ''' This is the local separator wrapped in double-quote characters, so its text is "|!|" with
    ''' the quotes included.
    ''' </summary>
    Public Const conSeperator As String = """|!|"""
    ''' <summary>
    ''' Joins several values inside one StdVal attribute, such as caption and value in a DataApp
    ''' item or all field values of a DataRow item.
    ''' </summary>
    Public Const conLocalSeperator As String = "|!|"
    Public Const conXMLTemplet As String = "XMLPrint"
    Public Const conXMLTempletFrame As String = "Templet"
    Public Const conXMLTempletDatas As String = "RealDatas"
    ''TempletFrame Type definition 
    Public Const conXMLTypeFDApps As String = "FDApps"
    Public Const conXMLTypeFDConsts As String = "FDCons"
    Public Const conXMLTypeFDTotals As String = "FDTals"
    Public Const conXMLTypeFDCols As String = "FDCols"
    Public Const conXMLTypeFDSyss As String = "FDSyss"
    Public Const conXMLTypeLines As String = "Lines"
    Public Const conXMLTypeRects As String = "Rects"
    Public Const conXMLTypePics As String = "Pictures"
    Public Const conXMLTypeGrids As String = "Grids"
    Public Const conXMLTypeColumns As String = "Columns"
    Public Const conXMLTypePaper As String = "TempletInfo"
    'Standard property

    Public Const conXMLStandarFont As String = "StdFont"
    Public Const conXMLStandarRect As String = "StdRect"
    ''' <summary>
    ''' StdCnt holds child counts: the grid count on DTGrds, the field count on DTCols and the
    ''' record count on DTRows.
    ''' </summary>
    Public Const conXMLStandarCount As String = "StdCnt"
    Public Const conXMLStandarEveryPage As String = "StdIsEpg"
    Public Const conXMLStandarVisible As String = "StdIsVis"
    ''' <summary>
    ''' StdCap carries the caption given to a DataGrd element.
    ''' </summary>
    Public Const conXMLStandarCaption As String = "StdCap"
    ''' <summary>
    ''' StdVal is the one attribute in which each data item keeps its text, including the
    ''' separator-joined row and caption strings.
    ''' </summary>
    Public Const conXMLStandarValue As String = "StdVal"
    Public Const conXMLStandarFieldName As String = "StdFN"
    'Templet File Property
    Public Const conXMLTempletMain As String = "XMLMain"
    Public Const conXMLTempletID As String = "XMLID"
    Public Const conXMLTempletVersion As String = "MainVer"
    Public Const conXMLTempletFileName As String = "FileName"
    Public Const conXMLTempletDescription As String = "Description"
    Public Const conXMLTempletActionType As String = "ActionType"
    Public Const conXMLTempletShowType As String = "ShowType"
    Public Const conXMLTempletIsWithData As String = "IsWithData"
    Public Const conXMLTempletIsWithTemplet As String = "IsWithTemplet"
    Public Const conXMLTempletIsWithPic As String = "IsWithPic"
    Public Const conXMLTempletFromComputer As String = "FromComputer"
    Public Const conXMLTempletFromDate As String = "FromDate"
    Public Const conXMLTempletFromPerson As String = "FromPerson"
    Public Const conXMLTempletToComputer As String = "ToComputer"
    Public Const conXMLTempletToDate As String = "ToDate"
    Public Const conXMLTempletToPerson As String = "ToPerson"

    Public Const conXMLPaperFileName As String = "TempletFileName"
    Public Const conXMLPaperInnerName As String = "InnerName"
    Public Const conXMLPaperTypeIndex As String = "TypeIndex"
    Public Const conXMLPaperVersion As String = "Version"
    Public Const conXMLPaperOrient As String = "Orient"
    Public Const conXMLPaperSize As String = "PaperSize"
    Public Const conXMLPaperLength As String = "PaperLen"
    Public Const conXMLPaperWidth As String = "PaperWid"
    Public Const conXMLPaperMarginRect As String = "MarginRect"
    Public Const conXMLFieldItem As String = "Field"
    Public Const conXMLFieldAutoHeight As String = "AutoHeight"
    Public Const conXMLFieldAutoWidth As String = "AutoWidth"
    Public Const conXMLFieldConType As String = "ConType"
    Public Const conXMLFieldDTFormat As String = "DTFormat"
    Public Const conXMLFieldValue As String = "Value"
    Public Const conXMLFieldGridIndex As String = "GridIndex"
    Public Const conXMLFieldColIndex As String = "ColIndex"
    Public Const conXMLLineRectItem As String = "LineRect"
    'Line property
    Public Const conXMLLineRectBorderWidth As String = "BorderWidth"
    'Picture Property

    Public Const conXMLPictureItem As String = "Picture"
    ''' <summary>
    ''' This has the same value as conXMLTempletFileName, so both constants produce the same
    ''' attribute name.
    ''' </summary>
    Public Const conXMLPicFileName As String = "FileName"
    Public Const conXMLPicLeft As String = "PicLeft"
    Public Const conXMLPicTop As String = "PicTop"
    Public Const conXMLPicZoom As String = "PicZoom"

    'Grid Property
    Public Const conXMLGridItem As String = "Grid"
    Public Const conXMLGridPrintHeader As String = "IsPrintHeader"
    Public Const conXMLGridPrintGridLine As String = "IsPrintGridLine"
    Public Const conXMLGridLeft As String = "GridLeft"
    Public Const conXMLGridTop As String = "GridTop"
    Public Const conXMLGridDataFont As String = "DataFont"
    Public Const conXMLGridHeaderFont As String = "HeaderFont"
    Public Const conXMLGridOutside As String = "IsOutside"
    Public Const conXMLGridRowCount As String = "RowCount"
    Public Const conXMLGridColCount As String = "ColCount"
    Public Const conXMLGridRowHeight As String = "RowHeight"

    'Column Property

    Public Const conXMLColumnItem As String = "Column"
    Public Const conXMLColumnPrintCaption As String = "PrintCaption"
    Public Const conXMLColumnSameCaption As String = "IsSameAsCaption"
    Public Const conXMLColumnWidth As String = "Width"
    ''' <summary>
    ''' This matches conXMLFieldDTFormat, so field and column date formats share one attribute name.
    ''' </summary>
    Public Const conXMLColumnDTFormat As String = "DTFormat"
    Public Const conXMLColumnBlank As String = "IsBlank"
    Public Const conXMLColumnDataIndex As String = "DataIndex"
    Public Const conXMLColumnFormatText As String = "FormatText"

    'Data Property
    Public Const conXMLDataApps As String = "DTApps"
    ''' <summary>
    ''' DTGrds is the container GetXMLDataFormList creates, holding the grids written into it.
    ''' </summary>
    Public Const conXMLDataGrds As String = "DTGrds"
    ''' <summary>
    ''' DataApp items come from GetXMLOneField, each named DataApp plus its index, with caption and
    ''' value joined in StdVal.
    ''' </summary>
    Public Const conXMLDataAppItem As String = "DataApp"
    Public Const conXMLDataGrdItem As String = "DataGrd"  '在后面加ArrayIndex
    Public Const conXMLDataGrdCols As String = "DTCols"
    Public Const conXMLDataGrdRows As String = "DTRows"
    Public Const conXMLDataGrdColItem As String = "DataCol" '在后面加索引
    ''' <summary>
    ''' Rows are still numbered by GetXMLOneFormList, as DataRow0, DataRow1 and upward.
    ''' </summary>
    Public Const conXMLDataGrdRowItem As String = "DataRow"  '行不需要

End Module
