Option Strict On
Option Explicit On


Partial Public Class GPSMapLinerAnalysis

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改此处需将“ProjectName.designer.vb”中的声明移到代码隐藏文件中—按
    '''F2 或右键单击“解决方案资源管理器”中的节点并单击“查看代码”以手动修改此处。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''dtTrkBeginDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改此处需将“ProjectName.designer.vb”中的声明移到代码隐藏文件中—按
    '''F2 或右键单击“解决方案资源管理器”中的节点并单击“查看代码”以手动修改此处。
    '''</remarks>
    Protected WithEvents dtTrkBeginDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtTrkBeginDate1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改此处需将“ProjectName.designer.vb”中的声明移到代码隐藏文件中—按
    '''F2 或右键单击“解决方案资源管理器”中的节点并单击“查看代码”以手动修改此处。
    '''</remarks>
    Protected WithEvents dtTrkBeginDate1 As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''BtnSearch 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改此处需将“ProjectName.designer.vb”中的声明移到代码隐藏文件中—按
    '''F2 或右键单击“解决方案资源管理器”中的节点并单击“查看代码”以手动修改此处。
    '''</remarks>
    Protected WithEvents BtnSearch As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
