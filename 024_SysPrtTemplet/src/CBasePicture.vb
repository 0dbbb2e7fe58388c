''' <summary>
''' 模板中的一张图片(文件在PicPath下)。位置和尺寸以0.1毫米为单位。
''' </summary>
Public Class CBasePicture
    Public m_strFileName As String = ""
    Public m_bVisible As Boolean
    Public m_iPageType As Integer
    Public m_iPicLeft As Integer
    Public m_iPicTop As Integer
    ''' <summary>
    ''' The zoom starts at 1, while the other numeric fields start at 0.
    ''' </summary>
    Public m_fPicZoom As Single = 1
    Public m_bCvtDep As Boolean
    Public m_lPicWid As Integer
    Public m_lPicHei As Integer
    '相对表格定位
    Public m_bRelateTable As Boolean
    Public m_lRelateIdx As Integer
    Public m_lRelateTop As Integer
    ''' <summary>
    ''' In CBaseGrid, the field of the same name is a start page counted from 0.
    ''' </summary>
    Public m_lRelatePage As Integer
End Class
