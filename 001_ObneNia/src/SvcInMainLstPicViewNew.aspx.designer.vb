Option Strict On
Option Explicit On


Partial Public Class SvcInMainLstPicViewNew
    
    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前请将其声明从设计器文件
    '''移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    
    '''<summary>
    '''DataList1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前请将其声明从设计器文件
    '''移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DataList1 As Global.System.Web.UI.WebControls.DataList
    
    '''<summary>
    '''BtnBack 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前请将其声明从设计器文件
    '''移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton
    
    '''<summary>
    '''Ctllistview1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前请将其声明从设计器文件
    '''移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Ctllistview1 As Global.WelraVio.CustomControls.CtlListView
End Class
