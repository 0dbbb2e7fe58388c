' Defines the fixed strings used as element and attribute names in the XML for print templates,
' their data, stored print files and server checks. It also defines the system field codes and a
' font structure. These strings are the wire format: once a value changes, documents that use the
' old text stop matching. A constant can be renamed, but its string must stay the same. Several
' constants share the same text, so they are told apart only by the element they appear on.
Option Strict On
Option Explicit On
Module modTempletConst

#Region "模板相关(用于客户端数据传输,下载模板等)"
    ''' <summary>
    ''' These are the top-level element names of the template exchange format. XML names are
    ''' case-sensitive, so changing even the letter case of one of these strings stops documents
    ''' written with the old text from matching.
    ''' </summary>
    Public Const conXMLTemplet As String = "XMLPrint"
    Public Const conXMLTempletFrame As String = "Templet"
    Public Const conXMLTempletDatas As String = "RealDatas"
    '定义模板类型
    Public Const conXMLTypeFDApps As String = "FDApps"                               '项目
    Public Const conXMLTypeFDConsts As String = "FDCons"                             '常量
    Public Const conXMLTypeFDTotals As String = "FDTals"                             'SUM结构表
    Public Const conXMLTypeFDCols As String = "FDCols"                               'COUNT结构表
    Public Const conXMLTypeFDSyss As String = "FDSyss"                               '系统定义的变量
    Public Const conXMLTypeFDCopys As String = "FDCpys"                              '图章

    ''' <summary>
    ''' These are collection tags for drawing and layout items. Unlike the field tags above, they
    ''' are plain words such as Lines and Pictures.
    ''' </summary>
    Public Const conXMLTypeLines As String = "Lines"
    Public Const conXMLTypeRects As String = "Rects"

    Public Const conXMLTypePics As String = "Pictures"
    Public Const conXMLTypeGrids As String = "Grids"
    Public Const conXMLTypeColumns As String = "Columns"

    Public Const conXMLTypePaper As String = "TempletInfo"
    Public Const conXMLStandarFont As String = "StdFont"                             '标准字体定义
    Public Const conXMLStandarRect As String = "StdRect"                             '标准矩型定义
    Public Const conXMLStandarCount As String = "StdCnt"                             '标准总数
    Public Const conXMLStandarEveryPage As String = "StdIsEpg"                       '是否是每页都打印
    Public Const conXMLStandarVisible As String = "StdIsVis"                         '是否可用
    Public Const conXMLStandarCaption As String = "StdCap"                           '标题
    Public Const conXMLStandarValue As String = "StdVal"                             '值
    Public Const conXMLStandarPosRelateFalg As String = "StdPosFlg"                  '定位的相对标记
    ''' <summary>
    ''' StdPosIdx and StdPosOdr are separate attributes, so one item can carry a position reference
    ''' and an ordering index with different values.
    ''' </summary>
    Public Const conXMLStandarPosRelateIdx As String = "StdPosIdx"                  '定位的相对Index
    Public Const conXMLStandarPosRelateTop As String = "StdPosTop"                   '定位的距离顶部的间距
    Public Const conXMLStandarPosRelateOrderIdx As String = "StdPosOdr"              '定位的相对Index (排列顺序)

    Public Const conXMLTempletMain As String = "XMLMain"                             '模板主定义
    Public Const conXMLTempletID As String = "XMLID"                                 '模板名称
    ''' <summary>
    ''' conXMLTempletVersion is MainVer, while conXMLPaperVersion below is Version. The header
    ''' version and the paper version are therefore separate keys that can hold different values.
    ''' </summary>
    Public Const conXMLTempletVersion As String = "MainVer"                          '模板版本
    Public Const conXMLTempletFileName As String = "FileName"                        'XML文件名(带路径)
    Public Const conXMLTempletDescription As String = "Description"                  '模板描述
    Public Const conXMLTempletActionType As String = "ActionType"                    '处理方式(1取消发布 2 发布)
    Public Const conXMLTempletShowType As String = "ShowType"                        '显示类型(0=XML形式方式显示)
    Public Const conXMLTempletIsWithData As String = "IsWithData"                    '是否包含数据(0:否 Else:是 1为标准数据集 其余为根据(DataID,DataType)取数据)
    Public Const conXMLTempletIsWithTemplet As String = "IsWithTemplet"              '是否包含模板
    Public Const conXMLTempletIsWithPic As String = "IsWithPic"                      '是否包含图片
    Public Const conXMLTempletFromComputer As String = "FromComputer"                '来源机器
    Public Const conXMLTempletFromDate As String = "FromDate"                        '发送时间
    Public Const conXMLTempletFromPerson As String = "FromPerson"                    '来源人员
    Public Const conXMLTempletToComputer As String = "ToComputer"                    '去向机器
    Public Const conXMLTempletToDate As String = "ToDate"                            '接收日期
    Public Const conXMLTempletToPerson As String = "ToPerson"                        '接收人员

    ''' <summary>
    ''' conXMLPaperInnerName has the same text, InnerName, as conXMLFileInner further down.
    ''' conXMLTempletFileName shares FileName with conXMLPicFileName and conXMLFileName. Code that
    ''' looks up these names must take the owning element into account.
    ''' </summary>
    Public Const conXMLPaperFileName As String = "TempletFileName"                   '模板名称(文件名)
    Public Const conXMLPaperInnerName As String = "InnerName"                        '模板名称(XML模板名称)
    Public Const conXMLPaperTypeIndex As String = "TypeIndex"                        '模板类型
    Public Const conXMLPaperVersion As String = "Version"                            '模板版本
    Public Const conXMLPaperOrient As String = "Orient"                              '模板横向或者纵向
    Public Const conXMLPaperSize As String = "PaperSize"                             '模板大小
    Public Const conXMLPaperLength As String = "PaperLen"                            '模板长度
    Public Const conXMLPaperWidth As String = "PaperWid"                             '模板宽度
    Public Const conXMLPaperMarginRect As String = "MarginRect"                      '模板边距
    Public Const conXMLPaperTitleID As String = "TitleID"                            '打印套打ID(关联纸张定义的位置)
    Public Const conXMLPaperTitleName As String = "TitleName"                        '抬头的描述
    Public Const conXMLPaperReadOnly As String = "ReadOnly"                          '是否是只读的
    Public Const conXMLPaperMinPages As String = "MinPages"

    ''' <summary>
    ''' conXMLFieldPara and conXMLLineRectPara are both Para, and conXMLFieldDTFormat and
    ''' conXMLColumnDTFormat are both DTFormat. The same attribute name is reused on field,
    ''' line-rectangle and column items.
    ''' </summary>
    Public Const conXMLFieldItem As String = "Field"                                 '字段项
    Public Const conXMLFieldAutoHeight As String = "AutoHeight"                 '自动适应高度
    Public Const conXMLFieldAutoWidth As String = "AutoWidth"                   '自动适应宽度
    Public Const conXMLFieldConType As String = "ConType"                            '约束类型
    Public Const conXMLFieldDTFormat As String = "DTFormat"
    Public Const conXMLFieldValue As String = "Value"                                '以逗号分隔的代码串存贮
    Public Const conXMLFieldGridIndex As String = "GridIndex"                        '布号(唯一)
    Public Const conXMLFieldColIndex As String = "ColIndex"
    Public Const conXMLFieldPara As String = "Para"
    Public Const conXMLFieldBar As String = "Bar"
    Public Const conXMLFieldFDPara As String = "FD"
    Public Const conXMLFieldFDAttPara As String = "AttFD"                            '附加的前缀分隔字段
    Public Const conXMLLineRectItem As String = "LineRect"
    Public Const conXMLLineRectBorderWidth As String = "BorderWidth"
    Public Const conXMLLineRectPara As String = "Para"
    Public Const conXMLLineRectLRPara As String = "LR"
    Public Const conXMLPictureItem As String = "Picture"
    Public Const conXMLPicFileName As String = "FileName"
    Public Const conXMLPicLeft As String = "PicLeft"
    Public Const conXMLPicTop As String = "PicTop"
    Public Const conXMLPicZoom As String = "PicZoom"
    Public Const conXMLPicCvtDep As String = "CvtDep"
    Public Const conXMLGridItem As String = "Grid"
    Public Const conXMLGridPrintHeader As String = "IsPrintHeader"
    Public Const conXMLGridSameHeader As String = "IsSame"
    Public Const conXMLGridPrintGridLine As String = "IsPrintGridLine"
    Public Const conXMLGridLeft As String = "GridLeft"
    Public Const conXMLGridTop As String = "GridTop"
    Public Const conXMLGridDataFont As String = "DataFont"
    Public Const conXMLGridHeaderFont As String = "HeaderFont"
    Public Const conXMLGridOutside As String = "IsOutside"
    Public Const conXMLGridRowCount As String = "RowCount"
    Public Const conXMLGridColCount As String = "ColCount"
    Public Const conXMLGridRowHeight As String = "RowHeight"
    Public Const conXMLGridDataLineType As String = "LineType"                       '明细数据行分隔线的类型
    Public Const conXMLGridColsOrderBy As String = "ColsOB"                          '*标题的排序方式
    Public Const conXMLGridColsGroupBy As String = "ColsGB"                          '*标题字段值的使用次数
    Public Const conXMLGridColsSubTotal As String = "ColsST"                         '标题占用的小计列数
    Public Const conXMLGridParaSubTotal As String = "ParaST"
    Public Const conXMLGridGDPara As String = "GD"
    Public Const conXMLColumnItem As String = "Column"
    Public Const conXMLColumnPrintCaption As String = "PrintCaption"                 '是否打印标题
    Public Const conXMLColumnSameCaption As String = "IsSameAsCaption"
    Public Const conXMLColumnWidth As String = "Width"
    Public Const conXMLColumnDTFormat As String = "DTFormat"
    Public Const conXMLColumnBlank As String = "IsBlank"                             '对于内容中出现的"__"用下划线替代
    Public Const conXMLColumnDataIndex As String = "DataIndex"                       'SQL语句中Select的序号
    Public Const conXMLColumnTotal As String = "IsTot"
    Public Const conXMLColumnSameRemove As String = "IsSR"                           '去重
    Public Const conXMLColumnCOLPara As String = "COL"
    Public Const conXMLColumnTotalRowCaption As String = "TRow"

    ''' <summary>
    ''' The data-part names follow a container-plus-item pattern. DTApps and DTGrds pair with the
    ''' item names DataApp and DataGrd, and DTCols and DTRows pair with DataCol and DataRow.
    ''' </summary>
    Public Const conXMLDataApps As String = "DTApps"
    Public Const conXMLDataGrds As String = "DTGrds"
    Public Const conXMLDataAppItem As String = "DataApp"
    Public Const conXMLDataGrdItem As String = "DataGrd"
    Public Const conXMLDataGrdCols As String = "DTCols"
    Public Const conXMLDataGrdRows As String = "DTRows"
    Public Const conXMLDataGrdColItem As String = "DataCol"
    Public Const conXMLDataGrdRowItem As String = "DataRow"

    ''' <summary>
    ''' XMLSendResult builds its reply from four of these: SysPrtFile as the element, with SysRet,
    ''' SysPrtFileID and SysErrMSG as its attributes. Changing any of them changes the reply that
    ''' PrtMsgSave sends to its clients.
    ''' </summary>
    Public Const conXMLFilePrt As String = "SysPrtFile"
    Public Const conXMLFileBase As String = "PrtFile"
    Public Const conXMLFileID As String = "SysPrtFileID"
    Public Const conXMLFileInner As String = "InnerName"
    Public Const conXMLFileName As String = "FileName"
    Public Const conXMLFileMKDate As String = "MKDate"
    Public Const conXMLFileMKPSN As String = "MKPSN"
    Public Const conXMLFileLastDate As String = "LTDate"
    Public Const conXMLFileLastPSN As String = "LTPSN"
    Public Const conXMLFileDep As String = "DEP"
    Public Const conXMLFileTempletType As String = "TypeIdx"
    Public Const conXMLFileErrMSG As String = "SysErrMSG"
    Public Const conXMLFileEditFlag As String = "EditFlag"
    Public Const conXMLFileRet As String = "SysRet"

#End Region

#Region "证书加密相关"
    ''' <summary>
    ''' These are names for the server check XML, with conCertRoot giving SvrCheck. The CustomerNo
    ''' and HWCode values are the same text as the SysAppCert column names used in modAppCert.
    ''' </summary>
    Public Const conCertRoot As String = "SvrCheck"
    Public Const conCertCustomer As String = "CustomerNo"
    Public Const conCertHWCode As String = "HWCode"
    Public Const conCertValido As String = "ValidFlag"
    Public Const conCertSvrTime As String = "SvrTime"
#End Region

#Region "系统常量"
    ''' <summary>
    ''' These are system field codes from 0 to 9. RGConstDefault shares 0 with RGConstCurrentDate,
    ''' so wherever these values are compared, such as in a Select Case, a default code cannot be
    ''' told apart from the current-date code.
    ''' </summary>
    Public Const RGConstDefault As Integer = 0
    Public Const RGConstCurrentDate As Integer = 0
    Public Const RGConstCurrentPage As Integer = 1
    Public Const RGConstTotalPage As Integer = 2
    Public Const RGConstTotalRecord As Integer = 3
    Public Const RGConstCurrentTime As Integer = 4
    Public Const RGConstCurrentWeek As Integer = 5
    Public Const RGConstCurrentUserNo As Integer = 6
    Public Const RGConstCurrentUserNameC As Integer = 7
    Public Const RGConstCurrentUserNameE As Integer = 8
    Public Const RGConstCurrentUserTel As Integer = 9

#End Region
#Region "内部使用类型定义"
    ''' <summary>
    ''' This is a managed copy of the Win32 LOGFONT layout: five Integer fields, eight Byte fields
    ''' and then the face name, in that order. Visual Basic structures are laid out sequentially
    ''' when marshalled, so reordering a field or changing its type breaks the match with LOGFONT.
    ''' </summary>
    Public Structure LogFont
        Public lfHeight As Integer
        Public lfWidth As Integer
        Public lfEscapement As Integer
        Public lfOrientation As Integer
        Public lfWeight As Integer
        Public lfItalic As Byte
        Public lfUnderline As Byte
        Public lfStrikeOut As Byte
        Public lfCharSet As Byte
        Public lfOutPrecision As Byte
        Public lfClipPrecision As Byte
        Public lfQuality As Byte
        Public lfPitchAndFamily As Byte
        ''' <summary>
        ''' ByValTStr with SizeConst 32 marshals the name as a fixed inline buffer of 32 characters
        ''' that includes the terminating null. At most 31 characters of a longer name survive.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=32)> _
        Public lfFaceName As String
    End Structure

#End Region
End Module
