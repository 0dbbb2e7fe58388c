Option Strict On
Option Explicit On


Partial Public Class TMSFreightRecord
    
    '''<summary>
    '''Form1控件
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改前，请将字段从设计器文件移至后面的代码文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    
    '''<summary>
    '''txtGoodsTrafficRecordCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改前，请将字段从设计器文件移至后面的代码文件。
    '''</remarks>
    Protected WithEvents txtGoodsTrafficRecordCode As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtGoodsTrafficRecordUnit 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改前，请将字段从设计器文件移至后面的代码文件。
    '''</remarks>
    Protected WithEvents txtGoodsTrafficRecordUnit As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''mtGoodsTrafficRecordPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改前，请将字段从设计器文件移至后面的代码文件。
    '''</remarks>
    Protected WithEvents mtGoodsTrafficRecordPersonNo As Global.WelraVio.CustomControls.CtlMT
    
    '''<summary>
    '''dtGoodsTrafficRecordDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改前，请将字段从设计器文件移至后面的代码文件。
    '''</remarks>
    Protected WithEvents dtGoodsTrafficRecordDate As Global.WelraVio.CustomControls.CtlDate
    
    '''<summary>
    '''BtnSave1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改前，请将字段从设计器文件移至后面的代码文件。
    '''</remarks>
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton
    
    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改前，请将字段从设计器文件移至后面的代码文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
