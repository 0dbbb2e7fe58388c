Option Strict On
Option Explicit On


Partial Public Class SvcOrderSubPic

    '''<summary>
    '''txtPicNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前请将其声明从设计器文件
    '''移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtPicNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''SelectFile 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前请将其声明从设计器文件
    '''移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents SelectFile As Global.System.Web.UI.HtmlControls.HtmlInputFile

    '''<summary>
    '''dtMakingDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前请将其声明从设计器文件
    '''移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtMakingDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtMakingPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前请将其声明从设计器文件
    '''移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtPicFileName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前请将其声明从设计器文件
    '''移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtPicFileName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtPicSize 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前请将其声明从设计器文件
    '''移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtPicSize As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前请将其声明从设计器文件
    '''移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnNew 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前请将其声明从设计器文件
    '''移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnNew As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''mtPicDocumentNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前请将其声明从设计器文件
    '''移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtPicDocumentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctPicFromType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前请将其声明从设计器文件
    '''移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctPicFromType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''CtlPicShowType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前请将其声明从设计器文件
    '''移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlPicShowType As Global.WelraVio.CustomControls.CtlConst
End Class
